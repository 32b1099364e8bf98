' Shows the second-level entries that belong to one first-level sub-class and lets the user tick
' some of them, then passes the choice to AddtoFilter when the form is closed. nSCRef and sSCName
' must be set before the form loads, because Load uses them to filter the Sub Class 2 rows and to
' find picture and help files under the Kingdoms folder. Load fills ListView1 through
' CreateMyListView. The combo box switches the list's display mode, and releasing the mouse over
' an item opens that item's help file. bLoading keeps the mouse handler idle while the list is
' being built or a help lookup is already running.
Imports System.IO
Imports VB = Microsoft.VisualBasic
Public Class FrmSubClass
    Inherits System.Windows.Forms.Form

    Friend nSCRef As Integer
    Friend sSCName As String
    ''' <summary>
    ''' Only Button1 sets this to True; the other ways of closing leave it unchanged.
    ''' </summary>
    Friend bClose As Boolean

    Private bLoading As Boolean

    Private Sub FrmSubClass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bLoading = True
        SetLocalText(Me)
        'adding subclass name

        Text = sSCName
        LinkLabel1.Text = sSCName
        If File.Exists(sAppPath & "Kingdoms\" & sSCName & "\" & sSCName & ".jpg") = True Then
            PictureBox1.Image = System.Drawing.Image.FromFile(sAppPath & "Kingdoms\" & sSCName & "\" & sSCName & ".jpg")
        End If
        ' Every Sub Class 2 row is read, sorted by the column named in sSubClass2Name; narrowing
        ' to this sub-class happens afterwards in the DataView.
        OLEDBCommand1 = New OleDb.OleDbCommand("SELECT [Sub-Class 2 Ref], [" & sSubClass2Name & "], [Sub-Class 2 Name], [Sub-Class 1 Ref] " _
            & "From [Sub Class 2] ORDER BY [" & sSubClass2Name & "];", OLEDBConnection1)
        Dim dtOption1 As New DataTable
        OLEDBDataAdapter1 = New OleDb.OleDbDataAdapter(OLEDBCommand1)

        OLEDBDataAdapter1.Fill(dtOption1)
        Dim Dv3 As New DataView(dtOption1)
        ' For example, nSCRef 7 keeps only the rows whose [Sub-Class 1 Ref] is 7.
        Dv3.RowFilter = "[Sub-Class 1 Ref]=" & nSCRef
        ' Setting SelectedIndex raises SelectedValueChanged, which applies the view: ref 500 opens
        ' in List view and every other ref in Large Icon view.
        If nSCRef = 500 Then
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.SelectedIndex = 2
        End If
        CreateMyListView(ListView1, Dv3)
        bLoading = False
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim strTitle As String
        ' The link's text is sSCName, so this opens the sub-class's own help file, sSCName\sSCName
        ' with the sKingExt extension.
        strTitle = sender.text
        If File.Exists(sAppPath & "Kingdoms\" & sSCName & "\" & strTitle & "." & sKingExt) = True Then
            System.Diagnostics.Process.Start(sAppPath & "Kingdoms\" & sSCName & "\" & strTitle & "." & sKingExt)
        End If

    End Sub

    ''' <summary>
    ''' Row column 1 gives the item text, column 0 the ref and column 2 the picture's file name, and
    ''' rows whose column 1 is null are skipped. Image indices count only the pictures actually
    ''' found, so if only rows 0 and 2 have pictures, row 2 gets index 1; rows without a picture get
    ''' -1.
    ''' </summary>
    Private Sub CreateMyListView(ByVal lv As ListView, ByVal dv As System.Data.DataView)

        lv.Clear()
        lv.AllowColumnReorder = True
        lv.GridLines = True
        lv.Sorting = SortOrder.Ascending

        Dim i As Integer
        Dim imageint As Integer
        Dim sPath As String

        'Add items with words
        Dim imagelist As New ImageList
        Dim imagelist2 As New ImageList
        imagelist2.ImageSize = New System.Drawing.Size(64, 64)

        For i = 0 To dv.Count - 1
            If IsDBNull(dv.Item(i).Item(1)) Then

            Else
                sPath = sAppPath & "Kingdoms\" & sSCName & "\" & dv.Item(i).Item(2) & ".jpg"
                If File.Exists(sPath) Then
                    ' The same picture is copied into both lists, so one index serves the 64x64
                    ' large list and the small list at its default size, and Using then closes the
                    ' file.
                    Using img As System.Drawing.Image = System.Drawing.Image.FromFile(sPath)
                        imagelist.Images.Add(New System.Drawing.Bitmap(img))
                        imagelist2.Images.Add(New System.Drawing.Bitmap(img))
                    End Using
                    imageint = imagelist.Images.Count - 1
                Else
                    imageint = -1
                End If
                ' The item text fills the first column, and the added sub-items fill Name (the
                ' same text again) and Ref.
                Dim lvi As New ListViewItem(CStr(dv.Item(i).Item(1)), imageint)
                lvi.Checked = False
                lvi.SubItems.Add(CStr(dv.Item(i).Item(1)))
                lvi.SubItems.Add(CStr(dv.Item(i).Item(0)))
                lv.Items.Add(lvi)
            End If
        Next

        lv.Columns.Add("Sub Class", CInt(lv.Width / 2), HorizontalAlignment.Left)
        lv.Columns.Add("Name", CInt(lv.Width / 2), HorizontalAlignment.Left)
        lv.Columns.Add("Ref", CInt(lv.Width / 2), HorizontalAlignment.Left)
        lv.LargeImageList = imagelist2
        lv.SmallImageList = imagelist

    End Sub

    ''' <summary>
    ''' Indices outside 0 to 2 leave the current view as it is.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        Select Case ComboBox1.SelectedIndex
            Case 0
                ListView1.View = View.List
            Case 1
                ListView1.View = View.SmallIcon
            Case 2
                ListView1.View = View.LargeIcon
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Finished
        If ListView1.CheckedIndices.Count = ListView1.Items.Count Then
            ' When every item is checked, which includes an empty list (0 = 0), the whole
            ' sub-class is passed under a key such as SC1Key7; otherwise the list view itself is
            ' passed.
            AddtoFilter(sSCName, "Sub Class 1", "SC1Key" & nSCRef)
        Else
            AddtoFilter(ListView1)
        End If
        Me.Close()
        ' bClose is set only after Close has been called.
        bClose = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' Works the same as Button1 but does not set bClose.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Close
        If ListView1.CheckedIndices.Count = ListView1.Items.Count Then
            AddtoFilter(sSCName, "Sub Class 1", "SC1Key" & nSCRef)
        Else
            AddtoFilter(ListView1)
        End If
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Clear
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Closes without passing anything to AddtoFilter.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Cancel
        Me.Close()
    End Sub
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        'Clicking on a subclass will open the help file
        If bLoading = True Then Return
        Try
            bLoading = True
            Dim sTemp As String
            Dim sFullPath As String

            ' A release over empty space gives no item, so the exception falls into the empty
            ' Catch and nothing opens.
            sFullPath = ListView1.GetItemAt(e.X, e.Y).Text


            ' For nLangNum 1 the folder name and item text form the path directly. Otherwise the
            ' Sub Class 1 name and the matching Sub-Class 2 name are looked up, giving a path such
            ' as Name1\Name2.
            If nLangNum <> 1 Then 'Full path
                OLEDBCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 1] ;", OLEDBConnection1)

                Dim dtOption1 As New DataTable
                OLEDBDataAdapter1 = New OleDb.OleDbDataAdapter(OLEDBCommand1)
                OLEDBDataAdapter1.Fill(dtOption1)
                Dim Dv0 As New DataView(dtOption1)
                Dv0.RowFilter = "[Sub Class 1 Ref]=" & nSCRef

                Dim Dv2 As DataView = Dv0
                If Dv2.Count > 0 Then
                    sTemp = "" & Dv2.Item(0)("Sub Class 1 Name")
                    OLEDBCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 2] ;", OLEDBConnection1)
                    dtOption1 = New DataTable
                    OLEDBDataAdapter1 = New OleDb.OleDbDataAdapter(OLEDBCommand1)
                    OLEDBDataAdapter1.Fill(dtOption1)
                    Dv0 = New DataView(dtOption1)
                    ' Apostrophes are doubled so the filter stays valid; a text like A'b becomes
                    ' 'A''b'.
                    Dv0.RowFilter = "[" & sSubClass2Name & "]='" & sFullPath.Replace("'", "''") & "' AND [Sub-Class 1 Ref]=" & nSCRef
                    Dv2 = Dv0
                    If Dv2.Count > 0 Then
                        sTemp = sTemp & "\" & Dv2.Item(0)("Sub-Class 2 Name")
                    Else
                        MsgBox(GetLocalString("No help available"))
                        Exit Sub
                    End If
                Else
                    MsgBox(GetLocalString("No help available"))
                    Exit Sub
                End If
                Dv2.Dispose()
                dtOption1.Dispose()
            Else
                sTemp = sSCName & "\" & sFullPath 'short path
            End If

            ' The help file is looked for at Kingdoms\ followed by sTemp with the sKingExt
            ' extension.
            If File.Exists(sAppPath & "Kingdoms\" & sTemp & "." & sKingExt) = True Then
                System.Diagnostics.Process.Start(sAppPath & "Kingdoms\" & sTemp & "." & sKingExt)
            Else
                MsgBox(GetLocalString("No help available"))
            End If
        Catch ex As Exception

        Finally
            ' This also runs on the early Exit Sub paths, so later clicks work again.
            bLoading = False
        End Try

    End Sub

End Class
