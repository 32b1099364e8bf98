' Shows, for the remedy abbreviation in sAbb, one checkbox per potency flagged in a local Access
' database, and starts an external player with up to four ticked potencies. Load decrypts a marker
' file to pick the library name held in sLoadPar. That name then selects the database file and the
' player executable used later, so sAbb must be set before the form loads. Checkbox_CheckedChanged
' stops a fifth box from being ticked, and Button1_Click turns the ticked boxes into the player's
' argument string. Paint draws usage text under the group box while it is visible.
Option Compare Text
Imports System.Data.OleDb
Public Class FrmSynergy
    ''' <summary>
    ''' Set by the caller before the form loads. It is the value in the Remedies query, the prefix
    ''' of every player argument slot and the suffix of the group box caption.
    ''' </summary>
    Friend sAbb As String
    ''' <summary>
    ''' Stays Nothing unless the decrypted marker reads FULL or ACUTE. It then adds nothing to the
    ''' paths, which become "Synergy.exe" and "Rx.mdb".
    ''' </summary>
    Dim sLoadPar As String
    ''' <summary>
    ''' Button1_Click writes and joins exactly indices 0 to 3, so the arrays it sizes from this
    ''' value must hold at least four entries.
    ''' </summary>
    Dim nMaxRem As Integer = 4
    ''' <summary>
    ''' Load replaces both addresses with the DigiLinkUK and DigiLinkGe entries of DRAVIRIOWeb.ini,
    ''' passing the current value as the fallback.
    ''' </summary>
    Dim sLinkUK As String = "http://www.draleza.example/digitalrx"
    Dim sLinkGe As String = "http://www.digitalrx-de.example"

    ''' <summary>
    ''' Does nothing but warn when the player for the current library is absent.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim asCmd() As String
        Dim s As String
        If System.IO.File.Exists(modDeclare.sAppPath & "SynergyDRAVIRIO\Synergy" & Me.sLoadPar & ".exe") = True Then
            ' abRem marks which slots are filled, so each ticked box takes the first free slot in
            ' GroupBox1.Controls order. Boxes past the fourth are dropped, and unfilled slots stay
            ' Nothing, joining as empty text.
            Dim abRem(Me.nMaxRem - 1) As Boolean
            ReDim asCmd(Me.nMaxRem - 1)
            For Each oControl As Windows.Forms.Control In Me.GroupBox1.Controls
                With oControl
                    Try
                        ' DirectCast throws for any control that is not a CheckBox, and the Catch
                        ' below skips it.
                        If DirectCast(oControl, Windows.Forms.CheckBox).Checked = True Then
                            If abRem(0) = False Then
                                ' No leading space here, because the "<name> " prefix built at the
                                ' Start call already ends with one.
                                asCmd(0) = "\1" & Me.sAbb & oControl.Text
                                abRem(0) = True
                            ElseIf abRem(1) = False Then
                                ' Slots 2 to 4 carry a leading space so the slots join with single
                                ' spaces. With sAbb "Arn" and ticks "30C" and "200C", the argument
                                ' is "<DRAVIRIO> \1Arn30C \2Arn200C".
                                asCmd(1) = " \2" & Me.sAbb & oControl.Text
                                abRem(1) = True
                            ElseIf abRem(2) = False Then
                                asCmd(2) = " \3" & Me.sAbb & oControl.Text
                                abRem(2) = True
                            ElseIf abRem(3) = False Then
                                asCmd(3) = " \4" & Me.sAbb & oControl.Text
                                abRem(3) = True
                            End If
                        End If
                    Catch ex As Exception
                        'Never mind
                    End Try
                End With
            Next

            ' The executable path is quoted so spaces in sAppPath survive. All slots go in one
            ' quoted argument, so with sLoadPar "Akiva", sAbb "Arn" and one tick "6C" the argument
            ' is "<Akiva> \1Arn6C".
            Process.Start("""" & modDeclare.sAppPath & "SynergyDRAVIRIO\Synergy" & Me.sLoadPar & ".exe""", """<" & Me.sLoadPar & "> " & asCmd(0) & asCmd(1) & asCmd(2) & asCmd(3) & """")
        Else
            s = GetLocalString("This feature is not enabled on your system.") & vbCrLf & vbCrLf & GetLocalString("Please contact Draleza or your Draleza agent to purchase a copy of the Vision Digital Remedy system.")
            MessageBox.Show(s)
        End If
    End Sub

    Private Sub FrmSynergy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form without launching anything.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub FrmSynergy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modMain.SetLocalText(Me)
        Me.LinkLabel1.Text = GetLocalString(Me.LinkLabel1.Text)

        Me.sLinkUK = GetStringValue("Settings", "DigiLinkUK", Me.sLinkUK, modDeclare.sAppPath & "DRAVIRIOWeb.ini")
        Me.sLinkGe = GetStringValue("Settings", "DigiLinkGe", Me.sLinkGe, modDeclare.sAppPath & "DRAVIRIOWeb.ini")

        ' Created outside the Try so the Finally can close it on every path, including a failed
        ' query.
        Dim oCon As New OleDbConnection

        Try
            ' A True result means the temporary output file now holds the library marker. A False
            ' result shows the not-installed message in the outer Else.
            If modDeclare.Decrypt(modDeclare.sAppPath & "SynergyDRAVIRIO\Syn.dll", modDeclare.sAppPath & "SynergyDRAVIRIO\Output.tmp", -1, -1, -1) = True Then
                Dim rt As New RichTextBox
                Try
                    ' Plain text loading is tried only when the file is not valid RTF, which
                    ' raises ArgumentException. Any other error is shown, leaving rt.Text empty
                    ' and sLoadPar unset.
                    rt.LoadFile(modDeclare.sAppPath & "SynergyDRAVIRIO\Output.tmp", RichTextBoxStreamType.RichText)
                Catch ex As ArgumentException
                    rt.LoadFile(modDeclare.sAppPath & "SynergyDRAVIRIO\Output.tmp", RichTextBoxStreamType.PlainText)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                ' Option Compare Text makes these matches case-insensitive, so "full" also selects
                ' the full library.
                If rt.Text = "FULL" Then
                    Me.Text = GetLocalString("Vision Digital Remedy Player - Full Library")
                    Me.sLoadPar = "DRAVIRIO"
                ElseIf rt.Text = "ACUTE" Then
                    Me.Text = GetLocalString("Vision Digital Remedy Player - Acute Library")
                    Me.sLoadPar = "Akiva"
                End If
                ' The decrypted marker is deleted as soon as it has been read, before any database
                ' work can throw.
                System.IO.File.Delete(modDeclare.sAppPath & "SynergyDRAVIRIO\Output.tmp")
                If System.IO.File.Exists(modDeclare.sAppPath & "SynergyDRAVIRIO\" & Me.sLoadPar & "Rx.mdb") = True Then
                    oCon.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password='';Data Source=""" & modDeclare.sAppPath & "\SynergyDRAVIRIO\" & Me.sLoadPar & "Rx.mdb"";Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"
                    oCon.Open()

                    ' Uses a positional OleDb parameter. A Nothing sAbb is bound as an empty
                    ' string, which simply matches no row.
                    OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies WHERE Abbreviation=?;", oCon)
                    OledbCommand1.Parameters.AddWithValue("?", If(Me.sAbb, ""))
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    Dim tblRem As New DataTable
                    OledbDataAdapter1.Fill(tblRem)
                    Dim ovwCur As New DataView(tblRem)
                    ' Only the first matching row is used.
                    If ovwCur.Count > 0 Then
                        ' Y starts at -8 because each box adds its height before being placed.
                        ' With a box height of 24, boxes sit at Y 16, 40, 64 and so on.
                        Dim p1 As New Point(5, -8)
                        Dim tdc As DataColumn
                        For Each tdc In tblRem.Columns
                            ' Every Boolean column set to True in the row becomes one box. The
                            ' column name is the box text, and thus the potency token sent to the
                            ' player.
                            If tdc.DataType Is Type.GetType("System.Boolean") Then
                                If ovwCur(0)(tdc.ColumnName) = True Then
                                    Dim chk As New CheckBox
                                    chk.BackColor = Color.Transparent
                                    Me.GroupBox1.Controls.Add(chk)
                                    p1.Y += chk.Height
                                    ' When the next box would reach the group box's bottom edge,
                                    ' placement moves one third of the width to the right and
                                    ' restarts at the first row's Y.
                                    If p1.Y + 4 > Me.GroupBox1.Height - chk.Height Then
                                        p1.X += Me.GroupBox1.Width / 3
                                        p1.Y = chk.Height - 8
                                    End If
                                    chk.SetBounds(p1.X, p1.Y, 80, chk.Height)
                                    chk.Text = tdc.ColumnName
                                    chk.Visible = True
                                    ' Wired to every generated box so the four-tick limit holds
                                    ' whichever box changes.
                                    AddHandler chk.CheckedChanged, AddressOf Checkbox_CheckedChanged
                                End If
                            End If
                        Next
                    End If

                    ' No row, or a row with no True flag, leaves the group box empty, and a
                    ' centred message replaces it.
                    If Me.GroupBox1.Controls.Count = 0 Then
                        Dim lblNoRem As New Label
                        Select Case Me.sLoadPar
                            Case "DRAVIRIO"
                                lblNoRem.Text = GetLocalString("There are no potencies available for this remedy.")
                            Case "Akiva"
                                lblNoRem.Text = GetLocalString("There are no potencies available for this remedy in your Digital Remedies Acute Library.")
                                Me.Label1.Text = GetLocalString("Click the following link to check for availability in the Full Digital Remedies Library and to download a 7 day trial.")
                                ' Label1 grows upward by one line of its font so its longer text
                                ' fits while the bottom edge stays put.
                                Me.Label1.SetBounds(Me.Label1.Left, Me.Label1.Top - Me.Label1.Font.Height, Me.Label1.Width, Me.Label1.Height + Me.Label1.Font.Height)
                            Case Else
                        End Select
                        Me.Controls.Add(lblNoRem)
                        lblNoRem.Font = New Font(Me.Font.Name, Me.Font.Size + 2)
                        lblNoRem.SetBounds(Me.GroupBox1.Left, Me.GroupBox1.Top, Me.GroupBox1.Width, Me.GroupBox1.Height)
                        lblNoRem.TextAlign = ContentAlignment.MiddleCenter
                        lblNoRem.Visible = True
                        Me.Button1.Visible = False
                        ' BoundsSpecified.Location applies only X and Y. The box stays Visible but
                        ' moves to the form's bottom edge, so the Paint text placed under it lands
                        ' outside the visible area.
                        Me.GroupBox1.SetBounds(0, Me.Height, 0, 0, BoundsSpecified.Location)
                    Else
                        ' Appends the abbreviation to the caption, e.g. "Potencies" becomes
                        ' "Potencies: Arn".
                        Me.GroupBox1.Text += ": " & Me.sAbb
                    End If
                Else
                    ' Reached when the library's database file is missing. The group box is
                    ' hidden, so Paint takes its empty-text branch.
                    Me.GroupBox1.Visible = False
                    Dim lblNoSyn As New Label
                    Me.Controls.Add(lblNoSyn)
                    lblNoSyn.Font = New Font(Me.Font.Name, Me.Font.Size + 2)
                    lblNoSyn.SetBounds(Me.GroupBox1.Left, Me.GroupBox1.Top, Me.GroupBox1.Width, Me.GroupBox1.Height)
                    lblNoSyn.Text = GetLocalString("Your Vision system does not have either the Full or Acute Vision Digital Remedy Library installed.")
                    lblNoSyn.TextAlign = ContentAlignment.MiddleCenter
                    lblNoSyn.Visible = True

                    ' BoundsSpecified.Y applies only the new top and ignores the zero X, width and
                    ' height.
                    Me.LinkLabel2.SetBounds(0, Me.GroupBox1.Top + Me.GroupBox1.Height + 40, 0, 0, BoundsSpecified.Y)
                    Me.LinkLabel2.Visible = False
                    Me.Button1.Visible = False
                    Me.Label1.Visible = False
                    Me.LinkLabel1.Visible = False
                    ' Shrinks the form to fit the message alone and raises both pictures to match.
                    Me.Height = 280
                    Me.PictureBox1.Top = 135
                    Me.PictureBox2.Top = 135
                End If
            Else
                ' Reached when decryption fails, and builds the same message layout as the
                ' missing-database case.
                GroupBox1.Visible = False
                Dim lblNoSyn As New Label
                Me.Controls.Add(lblNoSyn)
                lblNoSyn.Font = New Font(Me.Font.Name, Me.Font.Size + 2)
                lblNoSyn.SetBounds(Me.GroupBox1.Left, Me.GroupBox1.Top, Me.GroupBox1.Width, Me.GroupBox1.Height)
                lblNoSyn.Text = GetLocalString("Your Vision system does not have either the Full or Acute Vision Digital Remedy Library installed.")
                lblNoSyn.TextAlign = ContentAlignment.MiddleCenter
                lblNoSyn.Visible = True

                Me.LinkLabel2.SetBounds(0, Me.GroupBox1.Top + Me.GroupBox1.Height + 40, 0, 0, BoundsSpecified.Y)
                Me.LinkLabel2.Visible = True
                Me.Button1.Visible = False
                Me.Label1.Visible = False
                Me.LinkLabel1.Visible = False
                Me.LinkLabel2.Visible = False
                Me.Height = 280
                Me.PictureBox1.Top = 135
                Me.PictureBox2.Top = 135
            End If
        Catch ex As Exception
        Finally
            If Not IsNothing(oCon) Then
                If oCon.State = ConnectionState.Open Then
                    oCon.Close()
                End If
            End If
        End Try
    End Sub

    Private Sub FrmSynergy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim sComment As String
        Dim oFont As System.Drawing.Font = Me.Font
        Dim oBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim sfComment As New StringFormat
        sfComment.Alignment = StringAlignment.Center
        If Me.GroupBox1.Visible = True Then
            sComment = GetLocalString("If you are using a remedy imprinter machine please ensure it is connected to your computer's Line Out. Otherwise we suggest the use of headphones if you wish the patient to receive the remedy now.")
            sComment &= vbCrLf & vbCrLf & GetLocalString("Click the Play button to begin (5 minutes play time is recommended).")
            ' Text is centred across the group box width, in a band starting 5 pixels below it and
            ' half the form's height tall.
            e.Graphics.DrawString(sComment, oFont, oBrush, New RectangleF(8, Me.GroupBox1.Top + Me.GroupBox1.Height + 5, Me.GroupBox1.Width, (Me.Height / 2)), sfComment)
        Else
            ' A larger font is created here, so it must be disposed below.
            oFont = New Font(Me.Font.Name, Me.Font.Size + 2)
            sComment = ""
            e.Graphics.DrawString(sComment, oFont, oBrush, New RectangleF(8, Me.GroupBox1.Top + Me.GroupBox1.Height + 5, Me.GroupBox1.Width, (Me.Height / 2)), sfComment)
        End If
        oBrush.Dispose()
        sfComment.Dispose()
        ' Disposes only the font made in this handler, never the form's own Font.
        If oFont IsNot Me.Font Then
            oFont.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Counts ticked boxes, skipping non-CheckBox controls through the caught cast. At nMaxRem or
    ''' more, every unticked box is disabled. With four ticked, unticking one drops the count to
    ''' three and re-enables all boxes.
    ''' </summary>
    Private Sub Checkbox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer

        For Each oControl As Windows.Forms.Control In Me.GroupBox1.Controls
            Try
                If DirectCast(oControl, Windows.Forms.CheckBox).Checked = True Then
                    i += 1
                End If
            Catch ex As Exception
                'Just Ignore
            End Try
        Next
        If i >= Me.nMaxRem Then
            For Each oControl As Windows.Forms.Control In Me.GroupBox1.Controls
                Try
                    Dim oCheckBox As Windows.Forms.CheckBox = DirectCast(oControl, Windows.Forms.CheckBox)
                    oCheckBox.Enabled = oCheckBox.Checked
                Catch ex As Exception
                    'Ignore
                End Try
            Next
        Else
            For Each oControl As Windows.Forms.Control In Me.GroupBox1.Controls
                Try
                    Dim oCheckBox As Windows.Forms.CheckBox = DirectCast(oControl, Windows.Forms.CheckBox)
                    oCheckBox.Enabled = True
                Catch ex As Exception
                    'Ignore
                End Try
            Next
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim sLink As String
        ' An nLangNum of 2 opens sLinkGe and any other value opens sLinkUK. Process.Start passes
        ' the address to the shell, which opens the default handler.
        If modDeclare.nLangNum = 2 Then
            sLink = Me.sLinkGe
        Else
            sLink = Me.sLinkUK
        End If

        System.Diagnostics.Process.Start(sLink)
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' This download address is fixed in code rather than read from the ini file.
        System.Diagnostics.Process.Start("http://www.draleza.example/digitalrx/setup.acutedigirx.1.00.exe")
    End Sub

End Class
