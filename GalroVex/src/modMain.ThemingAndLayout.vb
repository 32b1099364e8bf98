' Colours from the chosen colour theme are applied to controls. The user's note files are indexed
' by an external parser, family information files open in a viewer window, and tool strip item
' order is saved to and restored from settings. SetColours walks a control tree recursively.
' ReIndexMyNotes copies subfolder files into the root, runs the parser to completion, registers
' the index and then removes those copies. OpenFamliyInfo turns a remedy into a family file name
' and hands it to ShowFamKingInfo, which makes the final existence check. SaveToolStripLayout
' writes the comma-separated item names that LoadToolStripLayout reads back.
Option Compare Text
Imports System
Imports System.IO
Partial Module modMain

    Public Sub SetForeColour(o As RichTextBoxEx, col As Color)
        ' The colour comes from slot 9 of the chosen theme; if that lookup throws, black is used
        ' instead.
        Try
            o.ForeColor = CTChosenColourTheme.Colors(9)
        Catch
            o.ForeColor = Color.Black
        End Try
    End Sub
    Friend Sub ReIndexMyNotes()
        Dim al As New List(Of String)
        For Each d In IO.Directory.GetDirectories(sAppPath & "My Notes\")
            For Each f In IO.Directory.GetFiles(d)
                ' Maps a subfolder file to the same name in the root. For example, My
                ' Notes\Sub\a.rtf becomes My Notes\a.rtf. A root file that already has that name
                ' is kept, not overwritten. Only the names of copies made are collected, and each
                ' one is deleted from the root once indexing ends.
                If Not IO.File.Exists(f.Replace(d, sAppPath & "My Notes")) Then
                    FileIO.FileSystem.CopyFile(f, f.Replace(d, sAppPath & "My Notes"))
                    al.Add(Path.GetFileName(f))
                End If
            Next
        Next
        ' The parser runs synchronously, and WaitForExit keeps the copied files in place until the
        ' index is built. The index files are complete before AddIndex loads them and the copies
        ' are deleted.
        Dim p1 = New Process
        p1.StartInfo.Arguments = "addpath -p " & Chr(34) & sAppPath & "My Notes" & Chr(34) & " -i MyIndex -o " & Chr(34) & sAppPath & "Index" & Chr(34) & " -a " & Chr(34) & sAppPath & "Index\MyIndex.txt" & Chr(34)
        p1.StartInfo.FileName = sAppPath & "BookParserLocal.exe"
        p1.Start()
        p1.WaitForExit()
        bRTBEdit = False
        WriteSettingsFile("Settings", "Index My Notes", bRTBEdit.ToString)
        AddIndex(sAppPath & "Index\", "MyIndex")
        For Each fn In al
            File.Delete(sAppPath & "My Notes\" & fn)
        Next
    End Sub

    Friend Sub SetColours(f As Object)
        For Each c As Control In f.Controls
            Try
                ' Matching uses the full type name, compared case-insensitively under Option
                ' Compare Text, so a derived control type falls to Case Else and only gets the
                ' default fore colour. An exception for one control is swallowed, so the remaining
                ' controls are still themed.
                Select Case c.GetType.ToString
                    Case "System.Windows.Forms.SplitContainer", "System.Windows.Forms.ToolStrip", "System.Windows.Forms.SplitterPanel"
                        c.BackColor = CTChosenColourTheme.Colors(0)
                        c.ForeColor = CTChosenColourTheme.Colors(1)

                    Case "System.Windows.Forms.TabControl", "System.Windows.Forms.TabPage"
                        c.BackColor = CTChosenColourTheme.Colors(0)
                        c.ForeColor = CTChosenColourTheme.Colors(10)
                    Case "System.Windows.Forms.Button"
                        c.ForeColor = CTChosenColourTheme.Colors(1)
                    Case "System.Windows.Forms.TreeView"
                        c.ForeColor = CTChosenColourTheme.Colors(1)
                        c.BackColor = CTChosenColourTheme.Colors(3)
                        ' Standard font entry 15 takes the tree's fore colour only when the fore
                        ' and back colours differ by ARGB value.
                        If c.ForeColor.ToArgb <> c.BackColor.ToArgb Then
                            fntStd(15).Colour = c.ForeColor
                        End If
                    Case "System.Windows.Forms.StatusStrip"
                        c.ForeColor = CTChosenColourTheme.Colors(11)
                        c.BackColor = CTChosenColourTheme.Colors(0)
                    Case Else
                        c.ForeColor = CTChosenColourTheme.Colors(1)
                End Select
            Catch ex As Exception

            End Try
        Next
        ' A second pass recurses into each child, so every control on one level is themed before
        ' any of its children.
        For Each c As Control In f.Controls
            SetColours(c)
        Next
    End Sub

    ''' <summary>
    ''' Shows information about the family of the selected Remedy
    ''' </summary>
    ''' <param name="sRem">The remedy for which to show the information.</param>
    Friend Sub OpenFamliyInfo(sRem As String)
        ' The column name is built from sFamilyText, while the abbreviation goes through the
        ' positional ? placeholder; OleDb matches parameters by order, not by name.
        OledbCommand1 = New OleDb.OleDbCommand("Select Families.[" & sFamilyText & "] from [Remedies] Inner join Families On Remedies.Family_1 = Families.[Family Code] where Abbreviation=?;", OledbConnection1)
        ' A Nothing remedy is sent as an empty string.
        OledbCommand1.Parameters.AddWithValue("@Abbreviation", If(sRem, ""))
        Dim dt As New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        Dim dv As New DataView(dt)
        If dv.Count > 0 Then
            ' Only the first matching row is used. If no file has the localised family name, the
            ' English name is tried, and ShowFamKingInfo then checks that this file exists.
            Dim sFilename = sAppPath & "Families\" & dv(0)(0).ToString & ".rtf"
            If Not IO.File.Exists(sFilename) Then sFilename = sAppPath & "Families\" & GetEnglishString(dv(0)(0).ToString, "Families") & ".rtf"
            ShowFamKingInfo(sFilename)

        Else
            Dim e As New FrmFadeMsg
            e.Label1.Text = GetLocalString("No further information is available for your selection")
            e.Show()
        End If
    End Sub

    ''' <summary>
    ''' Displays a file containing family or material or manufacture information in a new window
    ''' </summary>
    ''' <param name="sFilename">The file to be opened.</param>
    Friend Sub ShowFamKingInfo(sFilename As String)
        ' A .docx name is mapped to the .rtf file with the same base name.
        sFilename = sFilename.Replace(".docx", ".rtf")
        If File.Exists(sFilename) Then
            Try
                Dim FamInfoBox As New FrmTxtView With {.sFilename = sFilename}
                FamInfoBox.sFilename = sFilename
                Dim ss = Screen.PrimaryScreen.WorkingArea
                ' The window is centred horizontally and runs from the top of the working area to
                ' 32 pixels short of its height. For a 1920 by 1040 area and an 800 wide form,
                ' this gives left 560 and height 1008.
                FamInfoBox.SetBounds((ss.Width - FamInfoBox.Width) / 2, 0, FamInfoBox.Width, ss.Height - 32)
                FamInfoBox.Show()
            Catch ex As Exception
                ' The message shown joins the exception text with its inner exception's text when
                ' there is one.
                Dim sMsg = ex.Message
                If Not IsNothing(ex.InnerException) Then sMsg &= ": " & ex.InnerException.Message
                MessageBox.Show(sMsg)
            End Try
        Else
            Dim e As New FrmFadeMsg
            e.Label1.Text = GetLocalString("No further information is available for your selection")
            e.Show()
        End If

    End Sub

    Friend Sub LoadToolStripLayout(ByRef ts As ToolStrip)
        Try
            ' The saved value is a comma-separated list of item names, keyed by the tool strip's
            ' name; an empty or blank value leaves the strip unchanged.
            Dim sLayout = GetStringValue("ToolStripOrder", ts.Name, "")
            If String.IsNullOrWhiteSpace(sLayout) OrElse ts Is Nothing OrElse ts.Items.Count = 0 Then Exit Sub

            Dim aNames = sLayout.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim tis As New List(Of ToolStripItem)
            For Each i As ToolStripItem In ts.Items
                tis.Add(i)
            Next
            ' Items are re-added in saved order. For example, a saved btnB,btnA over items btnA,
            ' btnB, btnC leaves btnB then btnA, and btnC is not added back because the list does
            ' not name it.
            ts.Items.Clear()
            For Each sKey As String In aNames
                For Each i In tis
                    If i.Name = sKey Then
                        ts.Items.Add(i)
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SaveToolStripLayout(ByRef ts As ToolStrip)
        Try
            If ts Is Nothing Then Exit Sub
            ' Items with blank names are left out of the saved list, so LoadToolStripLayout cannot
            ' put them back.
            Dim aNames = ts.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Name).Where(Function(n) Not String.IsNullOrWhiteSpace(n)).ToArray()
            Dim s As String = ""
            For Each n In aNames
                If s.Length > 0 Then s &= ","
                s &= n
            Next
            WriteSettingsFile("ToolStripOrder", ts.Name, s)
        Catch ex As Exception

        End Try
    End Sub

End Module
