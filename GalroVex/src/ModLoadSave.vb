' Stores window, font and colour preferences as semicolon-delimited strings in the [Vision]
' section/key/value table of a Jet database. Load routines build a default string and pass it to
' GetStringValue, split the result, and fall back to the default whenever the stored text is
' malformed. Save routines rebuild the same layout and hand it to WriteSettingsFile, which updates
' or inserts the row. OpenSettingsFile must run first to create the shared oledbSettings
' connection, which the read and write routines only reopen when it is closed. Option Compare Text
' makes every string comparison here case-insensitive, including the field-name and colour-name
' checks.
Option Compare Text

Module ModLoadSave
    Friend sBob As String = "+XSTxrIRdbkuTeG+RhRmfqhIRi5pD5EXTu5NpNmn3Lt/Jg5v4EtsUL25Heptz/mTbY/D16mVVC1dZaN46U28sreWnw6TLETO9xYrOwxlGhgey/DXrHNiJV5tw=="
    ''' <summary>
    ''' Fills sA with 14 fields: index 1 name, 3/4 client width/height, 6/7 location, 9
    ''' hide-remedies flag, 11 window state, 13 show-authors flag, with labels at the even
    ''' positions. On a 1920x1080 screen the default size is 1497.6x432 at 211.2,324.
    ''' </summary>
    Public Sub LoadClipboardSettings(ByRef sA() As String, ByVal CIndex As Integer)
        Dim sValue As String
        Dim sDefault As New System.Text.StringBuilder
        With sDefault
            .Append("Name;Clipboard " & CIndex & ";")
            .Append("Client Size;" & Screen.PrimaryScreen.Bounds.Width * 0.78 & ";" & Screen.PrimaryScreen.Bounds.Height * 0.4 & ";")
            .Append("Location;" & Screen.PrimaryScreen.Bounds.Width * 0.11 & ";" & Screen.PrimaryScreen.Bounds.Height * 0.3 & ";")
            .Append("Hide Remedies;False;")
            .Append("Windowstate;" & FormWindowState.Normal.ToString)
            .Append(";Show Authors;True")
        End With
        sValue = GetStringValue("Clipboard Settings", "Clipboard " & CIndex, sDefault.ToString)
        sA = sValue.Split(";")
        Try
            ' The stored string is rejected if any label is out of place or fewer than 10 fields
            ' exist; only this reset path and the Catch pass the default name through
            ' GetLocalString, so a saved name is used as stored.
            If sA(0) <> "Name" Or sA(2) <> "Client Size" Or sA(5) <> "Location" Or sA.GetUpperBound(0) < 9 Then
                sA = sDefault.ToString.Split(";")
                sA(1) = GetLocalString(sA(1))
            End If
            'check location is on screen
            If sA(3) < (Screen.PrimaryScreen.Bounds.Width * 0.2) Then sA(3) = Screen.PrimaryScreen.Bounds.Width * 0.78
            If sA(4) < (Screen.PrimaryScreen.Bounds.Height * 0.2) Then sA(4) = Screen.PrimaryScreen.Bounds.Height * 0.4
            If sA(6) < 0 Or sA(6) > Screen.PrimaryScreen.Bounds.Width Then sA(6) = Screen.PrimaryScreen.Bounds.Width * 0.11
            If sA(7) < 0 Or sA(7) > Screen.PrimaryScreen.Bounds.Height Then sA(7) = Screen.PrimaryScreen.Bounds.Height * 0.3
        Catch
            sA = sDefault.ToString.Split(";")
            sA(1) = GetLocalString(sA(1))
        End Try
    End Sub
    ''' <summary>
    ''' The key "Clipboard " &amp; clipindex must match the key LoadClipboardSettings builds from
    ''' CIndex, and the field order must keep the labels at the indexes that load checks.
    ''' </summary>
    Public Sub SaveClipboardSettings(ByVal f As FrmClip)
        Dim sStr As New Text.StringBuilder
        With sStr
            .Append("Name;" & f.Username & ";")
            .Append("Client Size;" & f.ClientSize.Width & ";" & f.ClientSize.Height & ";")
            .Append("Location;" & f.Location.X & ";" & f.Location.Y & ";Hide Remedies;" & f.bShowClipNoRem & ";Windowstate;" & f.WindowState.ToString & ";Show Authors;" & f.bShowAuthorsClip)
        End With
        WriteSettingsFile("Clipboard Settings", "Clipboard " & f.clipindex, sStr.ToString)
    End Sub
    ''' <summary>
    ''' The record layout is "Name;face;size;bold;ARGB;italic;underline", exactly 7 fields; the
    ''' default colour is black's ARGB, -16777216.
    ''' </summary>
    Public Sub LoadFontSettings(ByVal sKeyName As String, ByRef fnt As MyFont)
        Dim sDefault As New System.Text.StringBuilder
        Dim s As String
        With sDefault
            .Append("Name;Arial;")
            .Append("10;False;" & Color.Black.ToArgb & ";")
            .Append("False;False")
        End With
        s = GetStringValue("Font Settings", sKeyName, sDefault.ToString)
        Dim sA() As String
        sA = s.Split(";")
        Try
            If sA(0) <> "Name" Or sA.GetUpperBound(0) <> 6 Then sA = sDefault.ToString.Split(";")
            fnt.Name = sA(1)
            Dim t As String
            Dim tt As String
            ' Formats 0.5 in the current culture to find its decimal separator, then rewrites the
            ' other separator in the stored size, so "10,5" saved under a comma culture reads as
            ' 10.5 under a dot culture.
            t = 0.5.ToString
            If t.IndexOf(".") > -1 Then
                t = ","
                tt = "."
            ElseIf t.IndexOf(",") > -1 Then
                t = "."
                tt = ","
            Else
                t = t.Substring(1, 0)
                tt = t
            End If
            If sA(2).IndexOf(t) > -1 Then
                sA(2) = sA(2).Replace(t, tt)
            End If
            fnt.Size = sA(2)
            fnt.Bold = sA(3)
            Dim str As String
            str = sA(4)
            fnt.Colour = Color.FromArgb(sA(4))
            fnt.Italic = sA(5)
            fnt.Underline = sA(6)
        Catch
            ' Any conversion failure reapplies every default field, overwriting whatever was
            ' assigned to fnt before the error.
            sA = sDefault.ToString.Split(";")
            fnt.Name = sA(1)
            fnt.Size = sA(2)
            fnt.Bold = sA(3)
            fnt.Colour = Color.FromArgb(sA(4))
            fnt.Italic = sA(5)
            fnt.Underline = sA(6)
        End Try
    End Sub
    Public Sub SaveFontSettings(ByVal sKeyName As String, ByVal fnt As MyFont)
        Dim sStr As New Text.StringBuilder
        With sStr
            .Append("Name;" & fnt.Name & ";")
            ' Size is written in the current culture's format, which is why loading swaps the
            ' decimal separator.
            .Append(fnt.Size & ";" & fnt.Bold & ";" & fnt.Colour.ToArgb)
            .Append(";" & fnt.Italic & ";" & fnt.Underline)
        End With
        WriteSettingsFile("Font Settings", sKeyName, sStr.ToString)
    End Sub
    ''' <summary>
    ''' The collection is emptied first because Add throws on a key that already exists; Remove(1)
    ''' works because Collection indexes start at 1.
    ''' </summary>
    Public Sub LoadChartColours()
        While colChartColour.Count > 0
            colChartColour.Remove(1)
        End While
        lpReturnstring = Space(128)
        lpReturnstring = GetStringValue("Charts", "Plants", "Green")
        colChartColour.Add(lpReturnstring, "Plants", Nothing, Nothing)
        ' An unknown name gives a Color whose ToKnownColor is 0, whose text "0" never matches, so
        ' a stored "Grean" is replaced by "Green"; a match differing only in case passes because
        ' of Option Compare Text.
        If Not (Color.FromName(colChartColour("Plants").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Plants")
            colChartColour.Add("Green", "Plants", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Animals", "Red")
        colChartColour.Add(lpReturnstring, "Animals", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Animals").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Animals")
            colChartColour.Add("Red", "Animals", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Minerals", "Blue")
        colChartColour.Add(lpReturnstring, "Minerals", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Minerals").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Minerals")
            colChartColour.Add("Blue", "Minerals", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Other Energies", "White")
        colChartColour.Add(lpReturnstring, "Other Energies", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Other Energies").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Other Energies")
            colChartColour.Add("White", "Other Energies", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Bacteria", "Purple")
        colChartColour.Add(lpReturnstring, "Bacteria", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Bacteria").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Bacteria")
            colChartColour.Add("Purple", "Bacteria", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Fungi", "Brown")
        colChartColour.Add(lpReturnstring, "Fungi", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Fungi").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Fungi")
            colChartColour.Add("Brown", "Fungi", Nothing, Nothing)
        End If

        lpReturnstring = GetStringValue("Charts", "Viruses", "Orange")
        colChartColour.Add(lpReturnstring, "Viruses", Nothing, Nothing)
        If Not (Color.FromName(colChartColour("Viruses").ToString).ToKnownColor.ToString = lpReturnstring) Then
            colChartColour.Remove("Viruses")
            colChartColour.Add("Orange", "Viruses", Nothing, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Each key lookup throws if LoadChartColours has not filled colChartColour.
    ''' </summary>
    Public Sub SaveChartColours()
        WriteSettingsFile("Charts", "Plants", colChartColour("Plants"))
        WriteSettingsFile("Charts", "Animals", colChartColour("Animals"))
        WriteSettingsFile("Charts", "Minerals", colChartColour("Minerals"))
        WriteSettingsFile("Charts", "Other Energies", colChartColour("Other Energies"))
        WriteSettingsFile("Charts", "Bacteria", colChartColour("Bacteria"))
        WriteSettingsFile("Charts", "Fungi", colChartColour("Fungi"))
        WriteSettingsFile("Charts", "Viruses", colChartColour("Viruses"))
    End Sub
    ''' <summary>
    ''' Each of the four colours is parsed in its own Try, so one bad field resets only that colour.
    ''' An ARGB of 0 counts as missing and gets the default.
    ''' </summary>
    Public Sub LoadDNBMColours()
        Dim sA() As String
        sA = GetStringValue("Settings", "Display Colours", Color.CornflowerBlue.ToArgb & ";" & Color.White.ToArgb & ";" & Color.Gold.ToArgb & ";" & Color.White.ToArgb).Split(";")
        Try
            cBackColorLeft = Color.FromArgb(sA(0))
            If cBackColorLeft.ToArgb = 0 Then cBackColorLeft = Color.CornflowerBlue
        Catch
            cBackColorLeft = Color.CornflowerBlue
        End Try
        Try
            ' With fewer stored fields the existing global is kept and is only replaced by the
            ' default if its ARGB is 0.
            If sA.GetUpperBound(0) >= 1 Then cBackColorRight = Color.FromArgb(sA(1))
            If cBackColorRight.ToArgb = 0 Then cBackColorRight = Color.White
        Catch
            cBackColorRight = Color.White
        End Try
        Try
            If sA.GetUpperBound(0) >= 2 Then cForeColorLeft = Color.FromArgb(sA(2))
            If cForeColorLeft.ToArgb = 0 Then cForeColorLeft = Color.Gold
        Catch
            cForeColorLeft = Color.Gold
        End Try
        Try
            ' The fourth colour is read only when exactly four fields were stored.
            If sA.GetUpperBound(0) = 3 Then cForeColorRight = Color.FromArgb(sA(3))
            If cForeColorRight.ToArgb = 0 Then cForeColorRight = Color.White
        Catch
            cForeColorRight = Color.White
        End Try
    End Sub
    Public Sub SaveDNBMColours()
        Dim sSection As String = "Settings"
        Dim sKey As String = "Display Colours"
        Dim sValue As String
        ' The order must match the indexes LoadDNBMColours reads.
        sValue = cBackColorLeft.ToArgb & ";" & cBackColorRight.ToArgb & ";" & cForeColorLeft.ToArgb & ";" & cForeColorRight.ToArgb
        WriteSettingsFile(sSection, sKey, sValue)
    End Sub
    Public Sub OpenSettingsFile()
        Dim sCn As String
        ' sAppPath is joined directly to the file name, so it must end with a path separator.
        sCn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & sAppPath & "VisionSettings.mdb';"
        oledbSettings = New OleDb.OleDbConnection(sCn)
        oledbSettings.Open()
    End Sub
    ''' <summary>
    ''' Returns True with the first matching row's first column, which may be a non-string value, or
    ''' False with sDefault. A Nothing section or key is queried as an empty string.
    ''' </summary>
    Public Function ReadSettingsFile(ByVal sSection As String, ByVal sKey As String, ByRef sValue As Object, ByVal sDefault As String) As Boolean
        If Not (oledbSettings.State = System.Data.ConnectionState.Open) Then oledbSettings.Open()
        ' OleDb binds ? placeholders by position, not by name, so parameters must be added in
        ' placeholder order.
        oledbcmdSettings = New OleDb.OleDbCommand("SELECT [Key Value] FROM [Vision] WHERE [Section Name]= ? AND [Key Name]= ?;", oledbSettings)
        oledbcmdSettings.Parameters.AddWithValue("@Section", If(sSection, ""))
        oledbcmdSettings.Parameters.AddWithValue("@Key", If(sKey, ""))
        Dim dt As New DataTable
        oledbadpSettings = New OleDb.OleDbDataAdapter(oledbcmdSettings)
        oledbadpSettings.Fill(dt)
        Dim dv As New DataView(dt)
        If dv.Count > 0 Then
            sValue = dv(0)(0)
            Return True
        Else
            sValue = sDefault
            Return False
        End If
    End Function
    ''' <summary>
    ''' Updates the row when the section/key pair exists and inserts it otherwise; a Nothing value
    ''' is stored as an empty string.
    ''' </summary>
    Public Sub WriteSettingsFile(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        If Not (oledbSettings.State = System.Data.ConnectionState.Open) Then oledbSettings.Open()
        oledbcmdSettings = New OleDb.OleDbCommand("SELECT [Key Value] FROM [Vision] WHERE [Section Name]= ? AND [Key Name]= ?;", oledbSettings)
        oledbcmdSettings.Parameters.AddWithValue("@Section", If(sSection, ""))
        oledbcmdSettings.Parameters.AddWithValue("@Key", If(sKey, ""))
        Dim dt As New DataTable
        oledbadpSettings = New OleDb.OleDbDataAdapter(oledbcmdSettings)
        oledbadpSettings.Fill(dt)
        Dim dv As New DataView(dt)
        If dv.Count > 0 Then
            strSQL = "UPDATE [Vision] SET [Key Value]= ? WHERE [Section Name]= ? AND [Key Name]= ?;"
            oledbcmdSettings = New OleDb.OleDbCommand(strSQL, oledbSettings)
            ' The value is added first here because it fills the first placeholder in the UPDATE;
            ' in the INSERT below it comes last to match the column list.
            oledbcmdSettings.Parameters.AddWithValue("@Value", If(sValue, ""))
            oledbcmdSettings.Parameters.AddWithValue("@Section", If(sSection, ""))
            oledbcmdSettings.Parameters.AddWithValue("@Key", If(sKey, ""))
            oledbcmdSettings.ExecuteNonQuery()
        Else
            strSQL = "Insert into [Vision] ([Section Name], [Key Name], [Key Value]) Values (?, ?, ?)"
            oledbcmdSettings = New OleDb.OleDbCommand(strSQL, oledbSettings)
            oledbcmdSettings.Parameters.AddWithValue("@Section", If(sSection, ""))
            oledbcmdSettings.Parameters.AddWithValue("@Key", If(sKey, ""))
            oledbcmdSettings.Parameters.AddWithValue("@Value", If(sValue, ""))
            oledbcmdSettings.ExecuteNonQuery()
        End If
    End Sub
End Module
