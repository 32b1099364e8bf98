' Lets the user choose which Materia Medica book types to search and up to five words taken from a
' search phrase. Load fills List1 with the distinct MMType values of the Books table, fills List2
' with the cleaned words of sSearch, and checks the first five. Picture1 previews the checked
' words, and the OK/Cancel handler writes sMMFilter, sSearch, fullsSearch and bMMCancel, then
' hides the form so the caller can read them. The synonym checkbox is mirrored in bSynMM, which is
' read from settings on load and saved on close. Option Compare Text makes the "Others" comparison
' and the Like patterns case-insensitive.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Friend Class FrmMMBooks
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' When non-empty, it is placed inside the preview header drawn by Picture1_Paint.
	''' </summary>
	Friend sAbb As String
	
	''' <summary>
	''' Holds the caller's phrase when the form loads; OK replaces it with the checked words joined
	''' by single spaces.
	''' </summary>
	Friend sSearch As String
    Friend fullsSearch As String
    ''' <summary>
    ''' True after Cancel or after a failure during Load.
    ''' </summary>
    Friend bMMCancel As Boolean

    ''' <summary>
    ''' Set during Load so that setting ChkSynonym from the settings file is not handled as a user
    ''' change.
    ''' </summary>
    Private loading As Boolean
	
    Private Sub ChkSynonym_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSynonym.CheckStateChanged
        If Loading Then Exit Sub
        bSynMM = ChkSynonym.Checked
	End Sub
	
    Private Sub FrmMMBooks_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sText As String
        Dim sSrch() As String
        Dim i, j As Integer
        Dim oarr As System.Collections.ArrayList

        Try
            loading = True
            SetLocalText(Me)

            List1.Items.Clear()
            List2.Items.Clear()


            'load list1 with BOOK TYPE values
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT DISTINCT MMType FROM Books WHERE [Book Type]='Materia Medica';", OledbConnection1)
            Dim DTable As New DataTable
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(DTable)
            Dim DView As DataView
            DView = New DataView(DTable)
            If DView.Count > 0 Then
                With DView
                    For i = 0 To .Count - 1
                        sText = NulltoBlank(.Item(i).Item(0))
                        ' A null or empty MMType is listed as "Others"; the OK handler turns
                        ' "Others" back into an empty-or-null test.
                        If VB.Len(sText) = 0 Then sText = "Others"
                        List1.Items.Add(sText)
                    Next
                End With
            End If

            If Not IsNothing(DView) Then DView.Dispose()
            If Not IsNothing(DTable) Then DTable.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

            oarr = New System.Collections.ArrayList
            LoadNoise(oarr)
            ' Consecutive spaces give empty entries, which the trimming below leaves empty and the
            ' loop skips.
            sSrch = sSearch.Split(CChar(" "))
            For i = 0 To sSrch.GetUpperBound(0)
                sText = sSrch(i)

                'remove non alphabetical chars from the front
                Do While Mid(sText, 1, 1) Like "[!a-zA-Z]"
                    sText = Mid(sText, 2)
                    If sText.Length = 0 Then Exit Do
                Loop
                If sText.Length > 0 Then
                    'remove non alphabetical chars from the back
                    Do While Mid(sText, VB.Len(sText), 1) Like "[!a-zA-Z]"
                        sText = Mid(sText, 1, VB.Len(sText) - 1)
                        If sText.Length = 0 Then Exit Do
                    Loop
                End If

                If sText.Length > 0 Then

                    ' ArrayList.IndexOf uses Equals, so the match against the noise list is exact
                    ' and case-sensitive. A word repeated in the phrase is listed again.
                    j = oarr.IndexOf(sText)
                    If j <= -1 Then
                        'sText should now only contain one valid word to search in materia medica
                        j = List2.Items.Add(sText)
                        ' Only the first five kept words start out checked; any later words are
                        ' listed unchecked.
                        If List2.CheckedItems.Count < 5 Then
                            List2.SetItemChecked(j, True)
                        End If
                    End If
                End If
            Next

            oarr.Clear()

            lpReturnstring = Space(128)
            nSize = 128
            bSynMM = GetBoolValue("Search", "Synonym MM", True)
            ChkSynonym.Checked = bSynMM
        Catch ex As Exception
            ' A failed load is reported to the caller as a cancel.
            bMMCancel = True
            VB.MsgBox(ex.Message)
            Me.Close()
        Finally
            loading = False
        End Try

	End Sub
	
    Private Sub FrmMMBooks_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        WriteSettingsFile("Search", "Synonym MM", bSynMM.ToString())
	End Sub

    Private Sub List2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles List2.ItemCheck
        ' ItemCheck fires before the change takes effect, so CheckedItems does not yet include
        ' this item. A sixth check is therefore reverted here.
        If List2.CheckedItems.Count = 5 And e.CurrentValue = System.Windows.Forms.CheckState.Unchecked Then
            e.NewValue = CheckState.Unchecked
            VB.MsgBox(GetLocalString("You can only select a maximum of 5 words to search materia medica"))
        End If
    End Sub
	
    Private Sub List2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List2.SelectedIndexChanged
        ' Repaints the preview so it shows the current checked words.
        Picture1.Refresh()
	End Sub
	
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' List1 can be used only while Option2, filtering by book type, is selected. Both radio
        ' handlers apply the same rule.
        If eventSender.Checked Then List1.Enabled = Option2.Checked
	End Sub
	
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then List1.Enabled = Option2.Checked
	End Sub
	
    Private Sub Picture1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim sText As String
        Dim oRect As System.Drawing.RectangleF
        Dim i As Short

        Try
            oRect.X = 0
            oRect.Y = 0
            oRect.Width = Picture1.Width
            oRect.Height = Picture1.Height

            ' Both branches list the checked words in list order, each followed by a space. They
            ' differ only in the header text.
            If sAbb.Length > 0 Then
                sText = LocGetStr(ELocGuruStringID.Hardcode180_str) & " " & sAbb & " " & LocGetStr(ELocGuruStringID.Hardcode181_str) & vbCrLf
                For i = 0 To List2.Items.Count - 1
                    If List2.GetItemChecked(CInt(i)) Then
                        sText = sText & List2.Items(CInt(i)) & " "
                    End If
                Next
            Else
                sText = LocGetStr(ELocGuruStringID.Hardcode180_str) & " "
                For i = 0 To List2.Items.Count - 1
                    If List2.GetItemChecked(CInt(i)) Then
                        sText = sText & List2.Items(CInt(i)) & " "
                    End If
                Next
            End If
            eventArgs.Graphics.DrawString(sText, fFont, bBr, oRect)
        Catch ex As Exception
        End Try
	End Sub
	
    Private Sub Command0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click, Command0.Click
        Dim i As Short
        Dim sTemp As String

        ' A Tag of 0 is OK and a Tag of 1 is Cancel.
        Select Case CShort(sender.tag)

            Case 0
                'compute sMMFilter
                If Option1.Checked Then
                    ' An empty filter means all book types.
                    sMMFilter = ""
                Else
                    sMMFilter = ""
                    For i = 0 To List1.Items.Count - 1
                        If List1.GetItemChecked(CInt(i)) Then
                            If VB.Len(sMMFilter) > 0 Then sMMFilter = sMMFilter & " OR "
                            ' Checking "Others" and "Acute" gives: MMType="" OR IsNull(MMType) OR
                            ' MMType="Acute".
                            If VB.Len(List1.Items(CInt(i))) = 0 Or List1.Items(CInt(i)) = "Others" Then
                                sMMFilter = sMMFilter & "MMType="""" OR IsNull(MMType)"
                            Else
                                ' Embedded double quotes are doubled so that the value stays
                                ' inside its quoted literal.
                                sMMFilter = sMMFilter & "MMType=""" & CStr(List1.Items(CInt(i))).Replace("""", """""") & """"
                            End If
                        End If
                    Next
                End If


                'get the list of words to search for
                sSearch = ""
                fullsSearch = ""
                For i = 0 To List2.Items.Count - 1
                    If List2.GetItemChecked(CInt(i)) Then
                        If VB.Len(sSearch) > 0 Then sSearch = sSearch & " "
                        sTemp = CStr(List2.Items(CInt(i)))
                        sSearch = sSearch & sTemp
                    End If
                Next i


                'make sure it is not back on line
                fullsSearch = sSearch
                ' For a hyphenated phrase, a second line with the hyphens removed is added.
                ' "self-help" becomes "self-help" CRLF "selfhelp".
                If fullsSearch.IndexOf("-") > -1 Then
                    fullsSearch = fullsSearch & vbCrLf & fullsSearch.Replace("-", "")
                End If

                bMMCancel = False

                ' The form is hidden, not closed, so the caller can still read sSearch, sMMFilter
                ' and bMMCancel. The synonym setting is written only when the form is closed.
                ' Ends ShowDialog as Windows does: under Mono a dialog that only hides leaves the other windows disabled.
                DialogResult = DialogResult.OK
                Me.Hide()

            Case 1
                ' Cancel clears the filter but leaves sSearch unchanged.
                sMMFilter = ""
                bMMCancel = True
                DialogResult = DialogResult.Cancel
                Me.Hide()

        End Select

    End Sub
End Class
