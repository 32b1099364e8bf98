' Creates, imports and deletes My Notes rich-text files kept under sAppPath's My Notes folder,
' keeping the g_asBook list and the fDRAVIRIO tree view in step, and sets how RCRemedy items
' order. Books are .rtf files directly in My Notes, and chapters are .rtf files in a subfolder
' named after the selected book node. Creating or deleting a note writes or removes the file and
' updates g_asBook. It then calls LoadMyNotes to rebuild the tree, selects a node and raises
' Treeview2_ItemClick so the form reacts as if that node were clicked. Option Compare Text makes
' the string = tests here case-insensitive.
Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic

Public Class MyNotesFunctions

    Public Shared Sub NewChapter()

        Dim s As String, s1 As String, tv As TreeNode
        s1 = InputBox(GetLocalString("Type your new chapter name"), GetLocalString("New chapter"))
        If s1.Length > 0 Then
            Dim aInvChars As Char()
            aInvChars = (",?<>:""*'").ToCharArray
            ' The check for , ? < > : " * ' repeats until the name contains none of them, and each
            ' re-prompt offers the rejected text as its default.
            While s1.IndexOfAny(aInvChars) > -1
                MsgBox(GetLocalString("You cannot use any of the characters: ") + ",?<>:""*'")
                s1 = InputBox(LocGetStr(ELocGuruStringID.Hardcode81_str), LocGetStr(ELocGuruStringID.Hardcode80_str), s1)
                ' The text before the first dot is empty when the reply is empty or starts with a
                ' dot, such as ".rtf". In that case the method returns without touching disk, list
                ' or tree.
                If s1.Substring(0, s1.Split(".")(0).Length).Length = 0 Then Exit Sub
            End While

            ' A node must be selected, because its text names the book folder. The folder is
            ' created when it does not exist yet.
            s = fDRAVIRIO.TreeView2.SelectedNode.Text
            If IO.Directory.Exists(sAppPath + "My Notes\" + s) = False Then
                IO.Directory.CreateDirectory(sAppPath + "My Notes\" + s)
            End If
            Dim RTB As New RichTextBoxEx
            Dim a1 As MyNoteBook
            With RTB
                .Clear()
                ' Saving the cleared box writes an empty RTF document as the chapter, for example
                ' My Notes\Book A\Intro.rtf.
                .SaveFile(sAppPath + "My Notes\" + s & "\" & s1 & ".rtf", RichTextBoxStreamType.RichText)
            End With

            a1.SFile = s1
            a1.SFolder = s
            g_asBook.Add(a1)
        End If
        ' This is also reached when the first reply was empty. The tree is reloaded either way,
        ' and the chapter is selected only if a node with that name and the mmbook tag is found.
        fDRAVIRIO.LoadMyNotes()
        tv = TVFindvalue(fDRAVIRIO.TreeView2, s1, "mmbook")
        If IsNothing(tv) = False Then
            fDRAVIRIO.TreeView2.SelectedNode = tv
            fDRAVIRIO.Treeview2_ItemClick(fDRAVIRIO.TreeView2, New TreeViewEventArgs(fDRAVIRIO.TreeView2.SelectedNode))
        End If

    End Sub

    Public Shared Sub NewBook()
        Dim f1 As String
        Dim i As Integer

        f1 = ""
        ' The first Dir call looks for any file starting with the localized base name. Each later
        ' call tests the next numbered name, "base 1.*", then "base 2.*", stopping at the first
        ' number with no file.
        f1 = Dir(sAppPath & LocGetStr(ELocGuruStringID.Hardcode128_str) & "*.*")
        i = 0
        Do Until Len(f1) = 0
            i = i + 1

            f1 = Dir(sAppPath & LocGetStr(ELocGuruStringID.Hardcode128_str) & " " & i & ".*")

        Loop
        ' test to see a book doesnt already exist
        If i > 0 And Len(f1) = 0 Then
            ' For example, if base.rtf and "base 1.rtf" exist, the scan stops at i = 2, giving the
            ' default "base 2". If nothing matched at all, i stays 0 and the default stays empty.
            f1 = LocGetStr(ELocGuruStringID.Hardcode128_str) & " " & i
        End If

        f1 = InputBox(LocGetStr(ELocGuruStringID.Hardcode81_str), LocGetStr(ELocGuruStringID.Hardcode80_str), f1)
        If f1.Length > 0 Then
            ' The same dot rule as chapters applies. A name with nothing before its first dot
            ' creates nothing.
            If f1.Substring(0, f1.Split(".")(0).Length).Length > 0 Then
                Dim aInvChars As Char()
                aInvChars = (",?<>:""*'").ToCharArray
                While f1.IndexOfAny(aInvChars) > -1
                    MsgBox(GetLocalString("You cannot use any of the characters: ") + ",?<>:""*'")
                    f1 = InputBox(LocGetStr(ELocGuruStringID.Hardcode81_str), LocGetStr(ELocGuruStringID.Hardcode80_str), f1)
                    If f1.Substring(0, f1.Split(".")(0).Length).Length = 0 Then Exit Sub
                End While
                Dim a1 As MyNoteBook

                a1 = New MyNoteBook

                a1.SFile = f1
                a1.SFolder = ""
                ' An empty SFolder marks the entry as a top-level book rather than a chapter.
                g_asBook.Add(a1)

                Dim RTB As New RichTextBoxEx
                Dim tv1 As TreeNode
                With RTB
                    .Clear()
                    .SaveFile(sAppPath & "My Notes\" & f1 & ".rtf", RichTextBoxStreamType.RichText)
                End With

                'Loading the MMbooks in the treeview
                fDRAVIRIO.LoadMyNotes()
                tv1 = TVFindvalue(fDRAVIRIO.TreeView2, f1, "mmbook")
                If IsNothing(tv1) = False Then
                    fDRAVIRIO.TreeView2.SelectedNode = tv1
                    fDRAVIRIO.Treeview2_ItemClick(fDRAVIRIO.TreeView2, New TreeViewEventArgs(fDRAVIRIO.TreeView2.SelectedNode))
                End If

            End If
        End If

    End Sub

    'THIS FUNCTION IS CALLED IF USER CHOOSES TO IMPORT A FILE
    Friend Shared Sub ImportMyNotes(ByVal rtb As RichTextBoxEx)
        Dim filedialog As New OpenFileDialog With {.Title = GetLocalString("Select file to import into My Notes")}
        With filedialog
            .Filter = "Documents|*.rtf;*.txt"
            If .ShowDialog() = DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor
                Try
                    ' The file is tried as RTF first, and then as plain text. Only when both loads
                    ' fail is the user told.
                    rtb.LoadFile(.FileName, RichTextBoxStreamType.RichText)
                Catch ex As Exception
                    Try
                        rtb.LoadFile(.FileName, RichTextBoxStreamType.PlainText)
                    Catch ex2 As Exception
                        MessageBox.Show(GetLocalString("Unable to import file") + vbCrLf + .FileName)
                    End Try
                End Try
                ' Windows' rich text box counts a loaded text as changed, so Save keeps the import;
                ' Mono's doesn't.
                rtb.Modified = True
                ' The caret is moved to the start and scrolled into view, so the top of the
                ' imported text is shown.
                rtb.Select(0, 0)
                rtb.ScrollToCaret()
                Cursor.Current = Cursors.Default
            End If
        End With

    End Sub
    Public Shared Sub Deletefile()
        Dim p As String
        Dim MyNotebookname As String
        Dim tv As TreeNode = fDRAVIRIO.TreeView2.SelectedNode

        Dim s As String = ""
        ' The parent's text is kept so the parent can be reselected after the child's node is
        ' rebuilt away.
        If IsNothing(tv) = False AndAlso IsNothing(tv.Parent) = False Then s = tv.Parent.Text

        If IsNothing(tv) = False Then
            Dim noteFile As MyNoteBook
            Dim data As MMData = tv.Tag
            ' Only nodes whose MMData has a Bookcode of -1 are offered for deletion. Other nodes
            ' go straight to the reselect step.
            If data.Bookcode = -1 Then
                p = data.FullText

                ' A node with no parent, or one under the My Notes root, is a top-level book with
                ' no subfolder.
                If IsNothing(tv.Parent) OrElse tv.Parent.Text = GetLocalString("My Notes") Then
                    MyNotebookname = ""
                Else
                    MyNotebookname = tv.Parent.Text ' loads full text with parent to find file location in the sub folders

                End If

                If MsgBox(LocGetStr(ELocGuruStringID.Hardcode77_str) & " " & p & " " & LocGetStr(ELocGuruStringID.Hardcode78_str) & "?", vbQuestion + vbYesNo + vbDefaultButton2) = vbYes Then

                    'code here to delete file from data base
                    noteFile = New MyNoteBook With {.SFile = p, .SFolder = MyNotebookname}
                    ' A new record with the same file and folder is passed in, so what Remove
                    ' finds depends on how MyNoteBook compares for equality.
                    g_asBook.Remove(noteFile)


                    If MyNotebookname.Length = 0 Then
                        p = sAppPath & "My Notes\" & p & ".rtf"
                    Else
                        ' For example, chapter Intro under Book A resolves to sAppPath & "My
                        ' Notes\Book A\Intro.rtf".
                        p = sAppPath & "My Notes\" + MyNotebookname + "\" + p + ".rtf"
                    End If


                    If IO.File.Exists(p) = True Then
                        IO.File.Delete(p)
                    End If

                    'Loading the MMbooks in the treeview
                    fDRAVIRIO.LoadMyNotes()
                    MyFile = ""
                End If
            End If

            ' For a node without a parent, s is empty, and the search uses that empty name.
            tv = TVFindvalue(fDRAVIRIO.TreeView2, s, "mmBook")
            fDRAVIRIO.TreeView2.SelectedNode = tv
            fDRAVIRIO.Treeview2_ItemClick(fDRAVIRIO.TreeView2, New TreeViewEventArgs(fDRAVIRIO.TreeView2.SelectedNode))
        End If
    End Sub
End Class

''' <summary>
''' RCRemedy has two orderings: CompareTo, used by default sorts, and Compare, which is called
''' directly.
''' </summary>
Public Class RCRemedy : Implements IComparable
    Public Property SRem As String
    Public Property Count As Integer
    Public Property Size As Double
    Public Property Colour As Color
    ''' <summary>
    ''' Larger Size sorts first, and equal sizes fall back to SRem order. For example, sizes 3 and 5
    ''' give -(3.CompareTo(5)) = 1, so 3 sorts after 5. An argument that is not an RCRemedy fails
    ''' the implicit cast.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim other As RCRemedy = obj
        'equality
        If Me.Size = other.Size Then
            Return Me.SRem.CompareTo(other.SRem)
        Else
            Return -Me.Size.CompareTo(other.Size)
        End If
    End Function

    ''' <summary>
    ''' Unlike CompareTo, this orders by ascending Size, while ties still go by SRem.
    ''' </summary>
    Friend Function Compare(x As RCRemedy, y As RCRemedy) As Integer
        If x.Size = y.Size Then
            Return x.SRem.CompareTo(y.SRem)
        Else
            Return x.Size.CompareTo(y.Size)
        End If
    End Function

End Class
