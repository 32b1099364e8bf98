Option Compare Text

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Collections.Generic
Imports System.Data.Odbc
Imports System.Runtime.Serialization.Formatters.Binary
Imports OxyPlot
Imports OxyPlot.Series
Imports OxyPlot.Axes
Imports System.IO.Compression
Imports System.Windows

Partial Module modMain

    'Search TreeView for a particular node
    Public Function TVFindvalue(ByVal tv As TreeView, ByVal nValue As String, ByVal sField As String) As TreeNode
        'Variables
        Dim parentindex As Integer
        Dim nodeindex As Integer
        Dim subindex As Integer
        Dim sCompare As String

        ' Searches only three levels, roots, children and grandchildren, each parent before its
        ' own children, and returns the first match. An sField not listed below returns Nothing.
        sCompare = sField.ToLower

        'Adjust what part of the node tag to retrieving
        Select Case sCompare
            ' This field uses the tag's own CompareTo, so unlike the others the match is not
            ' forced to ignore case. A node without a tag at these depths throws.
            Case "key"
                For parentindex = 0 To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If tv.Nodes(parentindex).Tag.CompareTo(nValue) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    For nodeindex = 0 To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        If tv.Nodes(parentindex).Nodes(nodeindex).Tag.CompareTo(nValue) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If

                        For subindex = 0 To tv.Nodes(parentindex).Nodes(nodeindex).GetNodeCount(False) - 1
                            'Check to see if any subnodes have a value
                            If tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex).Tag.CompareTo(nValue) = 0 Then
                                Return tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex)
                            End If
                        Next
                    Next
                Next

            ' Every node within three levels must carry a RemData tag; a tag of another type stops
            ' the search with a cast error.
            Case "abbrev"
                For parentindex = 0 To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If String.Compare(CType(tv.Nodes(parentindex).Tag, RemData).Abbrev, nValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    For nodeindex = 0 To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Tag, RemData).Abbrev, nValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If

                        For subindex = 0 To tv.Nodes(parentindex).Nodes(nodeindex).GetNodeCount(False) - 1
                            'Check to see if any subnodes have a value
                            If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex).Tag, RemData).Abbrev, nValue, True) = 0 Then
                                Return tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex)
                            End If
                        Next
                    Next
                Next

            ' Every node within three levels must carry an MMData tag; a tag of another type stops
            ' the search with a cast error.
            Case "book"
                For parentindex = 0 To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If String.Compare(CType(tv.Nodes(parentindex).Tag, MMData).Book, nValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    For nodeindex = 0 To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Tag, MMData).Book, nValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If

                        For subindex = 0 To tv.Nodes(parentindex).Nodes(nodeindex).GetNodeCount(False) - 1
                            'Check to see if any subnodes have a value
                            If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex).Tag, MMData).Book, nValue, True) = 0 Then
                                Return tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex)
                            End If
                        Next
                    Next
                Next

            ' A node matches only when its Book equals the localized string fetched here and its
            ' FullText equals nValue, both ignoring case.
            Case "mmbook"
                Dim sToDo As String = LocGetStr(ELocGuruStringID.Hardcode80_str)

                For parentindex = 0 To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If String.Compare(CType(tv.Nodes(parentindex).Tag, MMData).Book, sToDo, True) = 0 AndAlso String.Compare(CType(tv.Nodes(parentindex).Tag, MMData).FullText, nValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    For nodeindex = 0 To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Tag, MMData).Book, sToDo, True) = 0 AndAlso String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Tag, MMData).FullText, nValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If

                        For subindex = 0 To tv.Nodes(parentindex).Nodes(nodeindex).GetNodeCount(False) - 1
                            'Check to see if any subnodes have a value
                            If String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex).Tag, MMData).Book, sToDo, True) = 0 AndAlso String.Compare(CType(tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex).Tag, MMData).FullText, nValue, True) = 0 Then
                                Return tv.Nodes(parentindex).Nodes(nodeindex).Nodes(subindex)
                            End If
                        Next
                    Next
                Next

            ' Only root node text is checked; children are never visited.
            Case "bookname"
                For parentindex = 0 To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If String.Compare(tv.Nodes(parentindex).Text, nValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If
                Next

        End Select

        'No value was found
        Return (Nothing)

    End Function

    ''' <summary>
    ''' Only root nodes are checked, ignoring case.
    ''' </summary>
    Public Function TVHasNode(ByVal tv As TreeView, ByVal sNode As String) As Boolean
        'Return True if the sNode's text matches any of the treeview's root nodes
        For Each nd As TreeNode In tv.Nodes
            If String.Compare(nd.Text, sNode, True) = 0 Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Searches two levels, roots and their children, starting at nParent/nNode with the start node
    ''' itself included. nDir -1 walks up, 1 walks down, and any other value returns Nothing.
    ''' </summary>
    Public Function TVFindNode(ByVal tv As TreeView, ByVal sValue As String, ByVal nParent As Integer, ByVal nNode As Integer, ByVal nDir As Integer) As TreeNode
        'Variables
        Dim parentindex As Integer
        Dim nodeindex As Integer

        'Which direction to search
        Select Case nDir
            ' Each parent is tested before its children in both directions. Example going up from
            ' parent 3, child 2: parent 3, its children 2, 1, 0, then parent 2 and its children
            ' from last to first.
            Case -1
                'Look towards the top
                For parentindex = nParent To 0 Step -1
                    'Check to see if the parent has a value
                    If String.Compare(tv.Nodes(parentindex).Text, sValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    'Adjust node index
                    If parentindex < nParent Then nNode = tv.Nodes(parentindex).GetNodeCount(False) - 1

                    ' Only the starting parent begins at nNode; earlier parents restart from their
                    ' last child. nNode must be below the starting parent's child count or the
                    ' indexing throws.
                    For nodeindex = nNode To 0 Step -1
                        'Check to see if the first sub-node has a value
                        If String.Compare(tv.Nodes(parentindex).Nodes(nodeindex).Text, sValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If
                    Next
                Next

            Case 1
                For parentindex = nParent To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    If String.Compare(tv.Nodes(parentindex).Text, sValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    'Adjust node index
                    If parentindex > nParent Then nNode = 0

                    ' Only the starting parent begins at nNode; later parents restart from child
                    ' 0. An nNode past the end just skips that parent's children.
                    For nodeindex = nNode To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        If String.Compare(tv.Nodes(parentindex).Nodes(nodeindex).Text, sValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If
                    Next
                Next
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Same walk and start rules as TVFindNode, but matching on a prefix.
    ''' </summary>
    Public Function TVFindPartNode(ByVal tv As TreeView, ByVal sValue As String, ByVal nParent As Integer, ByVal nNode As Integer, ByVal nDir As Integer) As TreeNode
        'Variables
        Dim parentindex As Integer
        Dim nodeindex As Integer
        Dim value As String

        'Which direction to search
        Select Case nDir
            Case -1
                'Look towards the top
                For parentindex = nParent To 0 Step -1
                    'Check to see if the parent has a value
                    value = tv.Nodes(parentindex).Text
                    ' Node text is cut to sValue's length, so "Gen" matches "Genesis". Text
                    ' shorter than sValue matches only if equal, and an empty sValue matches the
                    ' first node tested.
                    If value.Length > sValue.Length Then
                        value = value.Substring(0, sValue.Length)
                    End If
                    If String.Compare(value, sValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    'Adjust node index
                    If parentindex < nParent Then nNode = tv.Nodes(parentindex).GetNodeCount(False) - 1

                    For nodeindex = nNode To 0 Step -1
                        'Check to see if the first sub-node has a value
                        value = tv.Nodes(parentindex).Nodes(nodeindex).Text
                        If value.Length > sValue.Length Then
                            value = value.Substring(0, sValue.Length)
                        End If
                        If String.Compare(value, sValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If
                    Next
                Next

            Case 1
                For parentindex = nParent To tv.GetNodeCount(False) - 1
                    'Check to see if the parent has a value
                    value = tv.Nodes(parentindex).Text
                    If value.Length > sValue.Length Then
                        value = value.Substring(0, sValue.Length)
                    End If
                    If String.Compare(value, sValue, True) = 0 Then
                        Return tv.Nodes(parentindex)
                    End If

                    'Adjust node index
                    If parentindex > nParent Then nNode = 0

                    For nodeindex = nNode To tv.Nodes(parentindex).GetNodeCount(False) - 1
                        'Check to see if the first sub-node has a value
                        value = tv.Nodes(parentindex).Nodes(nodeindex).Text
                        If value.Length > sValue.Length Then
                            value = value.Substring(0, sValue.Length)
                        End If

                        If String.Compare(value, sValue, True) = 0 Then
                            Return tv.Nodes(parentindex).Nodes(nodeindex)
                        End If
                    Next
                Next
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Searches only the children of nParent from nFirst to nLast inclusive, using the same prefix
    ''' rule as TVFindPartNode. Both bounds must be valid child indexes.
    ''' </summary>
    Public Function TVFindPartSubNode(ByVal tv As TreeView, ByVal sValue As String, ByVal nParent As Integer, ByVal nFirst As Integer, ByVal nLast As Integer, ByVal nDir As Integer) As TreeNode
        'Variables
        Dim nodeindex As Integer
        Dim value As String

        'Which direction to search
        Select Case nDir
            Case -1
                'Look towards the top
                For nodeindex = nLast To nFirst Step -1
                    'Check to see if the first sub-node has a value
                    value = tv.Nodes(nParent).Nodes(nodeindex).Text
                    If value.Length > sValue.Length Then
                        value = value.Substring(0, sValue.Length)
                    End If
                    If String.Compare(value, sValue, True) = 0 Then
                        Return tv.Nodes(nParent).Nodes(nodeindex)
                    End If
                Next

            Case 1
                For nodeindex = nFirst To nLast
                    'Check to see if the first sub-node has a value
                    value = tv.Nodes(nParent).Nodes(nodeindex).Text
                    If value.Length > sValue.Length Then
                        value = value.Substring(0, sValue.Length)
                    End If
                    If String.Compare(value, sValue, True) = 0 Then
                        Return tv.Nodes(nParent).Nodes(nodeindex)
                    End If
                Next
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Scrolling first to the last node at nd's level means the next EnsureVisible must scroll back
    ''' up, which leaves nd at the top of the view unless it is already showing.
    ''' </summary>
    Public Sub SetTopNode(ByVal nd As TreeNode)
        ' A root node has no parent, so the tree's last root node is used instead.
        If IsNothing(nd.Parent) Then
            nd.TreeView.Nodes(nd.TreeView.GetNodeCount(False) - 1).EnsureVisible()
        Else
            nd.Parent.LastNode.EnsureVisible()
        End If

        nd.EnsureVisible()

    End Sub


    ''' <summary>
    ''' Is mouse pointer within bounds of rectangle
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="mseX"></param>
    ''' <param name="mseY"></param>
    ''' <returns></returns>
    Public Function IsHit(ByVal r As RectangleF, ByVal mseX As Single, ByVal mseY As Single) As Boolean
        ' The comparisons are strict, so a point exactly on an edge is not a hit.
        Return mseX > r.Left And mseX < r.Right And mseY > r.Top And mseY < r.Bottom

    End Function

    Public Function IsHit(ByVal l As Single, ByVal r As Single, ByVal t As Single, ByVal b As Single, ByVal mseX As Single, ByVal mseY As Single) As Boolean
        Return mseX > l And mseX < r And mseY > t And mseY < b

    End Function

    ''' <summary>
    ''' Handles .rtf notes in My Notes and one level of subfolders only. Names starting with "~" are
    ''' deleted. Otherwise ? &lt; &gt; : " * ' are replaced by a space at the top level and removed
    ''' in subfolders.
    ''' </summary>
    Public Sub CleanMyNotes()

        'Variables
        Dim sFiles As String()
        Dim sFile As String
        Dim sFileName As String
        Dim sInvalids As Char() = "?<>:""*'".ToCharArray

        Dim mNote As MyNoteBook
        Dim nPos As Integer

        sFiles = Directory.GetFiles(sAppPath & "My Notes", "*.rtf")

        'Check for any invalid characters in the file names
        For Each sFile In sFiles
            sFileName = Path.GetFileNameWithoutExtension(sFile)

            'Check for a filename starting with "~"
            If sFileName.StartsWith("~") Then
                File.Delete(sFile)

                'Check file for invalid characters
            ElseIf sFileName.IndexOfAny(sInvalids) > -1 Then
                ' Replace changes every occurrence of the character found, so each pass clears one
                ' distinct invalid character.
                Do Until sFileName.IndexOfAny(sInvalids) = -1
                    'Replace the out of bounds character with a space
                    sFileName = sFileName.Replace(sFileName.Substring(sFileName.IndexOfAny(sInvalids), 1), " ")

                    'Test if the file name is in g_asBook
                    mNote = New MyNoteBook With {.SFile = Path.GetFileNameWithoutExtension(sFile), .SFolder = ""}
                    nPos = g_asBook.IndexOf(mNote)

                    'Store the note again if found
                    If nPos > -1 Then
                        mNote.SFile = sFileName
                        g_asBook(nPos) = mNote
                    End If

                    File.Move(sFile, sAppPath & "My Notes\" & sFileName & Path.GetExtension(sFile))
                    sFile = sAppPath & "My Notes\" & sFileName & Path.GetExtension(sFile)
                Loop
            End If
        Next

        For Each sDir As String In Directory.GetDirectories(sAppPath & "My Notes")
            sFiles = Directory.GetFiles(sDir, "*.rtf")

            'Check for any invalid characters in the file names
            For Each sFile In sFiles
                sFileName = Path.GetFileNameWithoutExtension(sFile)

                'Check for a filename starting with "~"
                If sFileName.StartsWith("~") Then
                    File.Delete(sFile)

                    'Check file for invalid characters
                ElseIf sFileName.IndexOfAny(sInvalids) > -1 Then
                    Do Until sFileName.IndexOfAny(sInvalids) = -1
                        'Replace the out of bounds character with nothing
                        sFileName = sFileName.Replace(sFileName.Substring(sFileName.IndexOfAny(sInvalids), 1), "")

                        'Find my note's index
                        mNote = New MyNoteBook With {.SFile = Path.GetFileNameWithoutExtension(sFile)}
                        ' The entry is looked up by the old name. When found, it is replaced by a
                        ' new MyNoteBook whose SFile is the cleaned name, in the same folder.
                        nPos = GetMyNotesIndex(mNote.SFile)

                        'Assign the valid file name if found
                        If nPos > -1 Then
                            mNote.SFile = sFileName
                            mNote.SFolder = g_asBook(nPos).SFolder
                            g_asBook(nPos) = mNote
                        End If

                        File.Move(sFile, sDir & "\" & sFileName & Path.GetExtension(sFile))
                        sFile = sDir & "\" & sFileName & Path.GetExtension(sFile)
                    Loop
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' UpgradeWCX runs before the check. Both files are created empty only when sym00038.bin is
    ''' missing, and FileMode.Create truncates an existing sdl00038.bin.
    ''' </summary>
    Public Sub LoadChapter38()

        UpgradeWCX(38)

        'Make chapter empty files if they do not exist
        If Directory.GetFiles(sAppPath & "Data\", "sym00038.bin").Length = 0 Then

            Dim fs As New FileStream(sAppPath & "Data\sym00038.bin", FileMode.Create)
            fs.Close()

            fs = New FileStream(sAppPath & "Data\sdl00038.bin", FileMode.Create)
            fs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Merges keywords from the *.IX1 files in Index, then in Index32, into aMMIndex and keeps it
    ''' sorted. Any file or read error ends the whole merge, and its message is shown.
    ''' </summary>
    Public Sub LoadPrimaryMMInd(ByRef aMMIndex As ArrayList)
        'Variables
        Dim aFiles As String()
        Dim sKeyword As String
        Dim fs As FileStream = Nothing
        Dim br As BinaryReader = Nothing
        Dim cnt As Integer
        Dim rec As Integer
        Dim fsPos As Long
        Dim aTempMMInd As ArrayList
        Dim aNewInd As ArrayList

        'Get the index files
        aFiles = Directory.GetFiles(sAppPath & "\Index\", "*.ix1")

        Try
            ' With no files in Index, Index32 is not read either.
            If aFiles.Length = 0 Then
                Exit Sub
            End If

            For cnt = 0 To aFiles.GetUpperBound(0)
                'Initialize arrays and read file
                aTempMMInd = New ArrayList
                fs = New FileStream(aFiles(cnt), FileMode.Open)
                br = New BinaryReader(fs, fEnc)
                br.BaseStream.Seek(0, SeekOrigin.Begin)
                fsPos = br.BaseStream.Length
                ' Each record is a length-prefixed string followed by two Int32 values that are
                ' skipped. The loop ends when the position reaches the file length.
                Do Until br.BaseStream.Position >= fsPos
                    sKeyword = br.ReadString
                    br.ReadInt32()
                    br.ReadInt32()

                    'Add keyword to temporary array if present
                    If sKeyword.Length > 0 Then
                        ' Only one leading and one trailing character outside ValidChars is
                        ' dropped, then the text is cut at the first NUL.
                        If ValidChars.IndexOf(sKeyword.Substring(0, 1)) = -1 Then
                            sKeyword = sKeyword.Substring(1)
                        End If
                        If sKeyword.Length > 0 AndAlso ValidChars.IndexOf(sKeyword.Substring(sKeyword.Length - 1, 1)) = -1 Then
                            sKeyword = sKeyword.Substring(0, sKeyword.Length - 1)
                        End If
                        If sKeyword.IndexOf(ControlChars.NullChar) > -1 Then
                            aTempMMInd.Add(sKeyword.Substring(0, sKeyword.IndexOf(ControlChars.NullChar)))
                        ElseIf sKeyword.Length > 0 Then
                            aTempMMInd.Add(sKeyword)
                        End If
                    End If
                Loop

                'Assign keywords to primary array
                If cnt = 0 Then
                    'First file only sorts the index
                    aMMIndex.Sort()
                Else
                    ' Lookups run against the index as it stood before this file, so a keyword
                    ' repeated within one file is added once per repeat. ArrayList Sort and
                    ' BinarySearch both use the default comparer, not Option Compare Text, and
                    ' must keep agreeing.
                    aNewInd = New ArrayList
                    For rec = 0 To aTempMMInd.Count - 1
                        If aMMIndex.BinarySearch(aTempMMInd(rec)) < 0 Then
                            aNewInd.Add(aTempMMInd(rec))
                        End If
                    Next

                    'Add new tokens if present
                    If aNewInd.Count > 0 Then
                        aMMIndex.AddRange(aNewInd)
                        ' Re-sorting after AddRange keeps BinarySearch valid for the next file.
                        aMMIndex.Sort()
                    End If
                End If

                br.Close()
                fs.Close()
            Next

            'Get the Index32 MM index files
            aFiles = Directory.GetFiles(sAppPath & "\Index32\", "*.ix1")

            ' Same rules for Index32, and its first file again only sorts the index.
            For cnt = 0 To aFiles.GetUpperBound(0)
                'Initialize arrays and read file
                aTempMMInd = New ArrayList
                fs = New FileStream(aFiles(cnt), FileMode.Open)
                br = New BinaryReader(fs, fEnc)
                br.BaseStream.Seek(0, SeekOrigin.Begin)
                fsPos = br.BaseStream.Length
                Do Until br.BaseStream.Position >= fsPos
                    sKeyword = br.ReadString
                    br.ReadInt32()
                    br.ReadInt32()

                    'Add keyword to temporary array if present
                    If sKeyword.Length > 0 Then
                        If ValidChars.IndexOf(sKeyword.Substring(0, 1)) = -1 Then
                            sKeyword = sKeyword.Substring(1)
                        End If
                        If sKeyword.Length > 0 AndAlso ValidChars.IndexOf(sKeyword.Substring(sKeyword.Length - 1, 1)) = -1 Then
                            sKeyword = sKeyword.Substring(0, sKeyword.Length - 1)
                        End If
                        If sKeyword.IndexOf(ControlChars.NullChar) > -1 Then
                            aTempMMInd.Add(sKeyword.Substring(0, sKeyword.IndexOf(ControlChars.NullChar)))
                        ElseIf sKeyword.Length > 0 Then
                            aTempMMInd.Add(sKeyword)
                        End If
                    End If
                Loop

                'Assign keywords to primary array
                If cnt = 0 Then
                    'First file only sorts the index
                    aMMIndex.Sort()
                Else
                    aNewInd = New ArrayList
                    For rec = 0 To aTempMMInd.Count - 1
                        If aMMIndex.BinarySearch(aTempMMInd(rec)) < 0 Then
                            aNewInd.Add(aTempMMInd(rec))
                        End If
                    Next

                    'Add new tokens if present
                    If aNewInd.Count > 0 Then
                        aMMIndex.AddRange(aNewInd)
                        aMMIndex.Sort()
                    End If
                End If

                br.Close()
                fs.Close()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            If br IsNot Nothing Then br.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    '*****************************************************************************
    '*****************************************************************************
    '                       Edited Pulse Subroutines
    '*****************************************************************************
    '*****************************************************************************

    Friend Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)
        ' AddArc takes the arc's bounding box, so radius acts as the corner's diameter: a radius
        ' of 8 gives corners that curve over roughly 4 pixels. The arcs run top-right,
        ' bottom-right, bottom-left, top-left, and CloseFigure joins them into one outline.
        Dim rr As New GraphicsPath()

        ' Keep these four arcs identical to FillRoundRect so the outline sits on the filled shape.
        rr.AddArc(x + width - radius, y, radius, radius + 2, 270, 90)
        rr.AddArc(x + width - radius - 2, y + height - radius - 2, radius + 2, radius + 2, 0, 90)
        rr.AddArc(x, y + height - radius, radius + 2, radius, 90, 90)
        rr.AddArc(x, y, radius, radius, 180, 90)
        rr.CloseFigure()

        g.DrawPath(p, rr)
        rr.Dispose()

    End Sub

    Friend Sub FillRoundRect(ByVal g As Graphics, ByVal br As Brush, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)
        Dim rr As New GraphicsPath()

        ' Same path as DrawRoundRect; change both together.
        rr.AddArc(x + width - radius, y, radius, radius + 2, 270, 90)
        rr.AddArc(x + width - radius - 2, y + height - radius - 2, radius + 2, radius + 2, 0, 90)
        rr.AddArc(x, y + height - radius, radius + 2, radius, 90, 90)
        rr.AddArc(x, y, radius, radius, 180, 90)
        rr.CloseFigure()

        g.FillPath(br, rr)
        rr.Dispose()

    End Sub

    Friend Sub DrawBlocks(ByVal g As Graphics, ByVal br As Brush, ByVal r As RectangleF, ByVal nSource As Integer)
        Try
            'Variables
            Dim nHeight As Single
            Dim nVert As Single

            ' The block keeps its fixed size and is centered in r: r.Left 10, r.Width 100 and a
            ' block 20 wide give x = 50. A block larger than r spills evenly past both sides.
            ' Other nSource values draw nothing, and errors are swallowed.
            If nSource = enumBlockType.Vision2Capped Then
                'Copy size
                nHeight = szCaraBlock.Height

                'Copy vertices
                nVert = r.Top + (r.Height - szCaraBlock.Height) / 2

                ' The circle gets no outline; the rounded shape is filled, then outlined with a
                ' 1-pixel black pen.
                If nCaraBlock = enumCapType.Circle Then
                    g.FillEllipse(br, r.Left + (r.Width - szCaraBlock.Width) / 2, nVert, _
                        szCaraBlock.Width, nHeight)

                Else
                    ' The corner value is a quarter of the mean side: 20 by 12 gives 32 / 8 = 4.
                    ' CInt rounds halves to even, so 2.5 becomes 2.
                    FillRoundRect(g, br, CInt(r.Left + (r.Width - szCaraBlock.Width) / 2), CInt(nVert), _
                        CInt(szCaraBlock.Width), CInt(nHeight), _
                        CInt((szCaraBlock.Width + szCaraBlock.Height) / 8))

                    Using pBlack As New Pen(Color.Black, 1)
                        DrawRoundRect(g, pBlack, CInt(r.Left + (r.Width - szCaraBlock.Width) / 2), CInt(nVert), _
                            CInt(szCaraBlock.Width), CInt(nHeight), _
                            CInt((szCaraBlock.Width + szCaraBlock.Height) / 8))
                    End Using

                End If

            ElseIf nSource = enumBlockType.ReX Then
                'Copy size
                nHeight = szRxCaraBlock.Height

                'Copy vertices
                nVert = r.Top + (r.Height - szRxCaraBlock.Height) / 2

                ' Same rules using the Rx block size and cap type.
                If nRxCaraBlock = enumCapType.Circle Then
                    g.FillEllipse(br, r.Left + (r.Width - szRxCaraBlock.Width) / 2, nVert, _
                        szRxCaraBlock.Width, nHeight)

                Else
                    FillRoundRect(g, br, CInt(r.Left + (r.Width - szRxCaraBlock.Width) / 2), CInt(nVert), _
                            CInt(szRxCaraBlock.Width), CInt(nHeight), _
                            CInt((szRxCaraBlock.Width + szRxCaraBlock.Height) / 8))

                    Using pBlack As New Pen(Color.Black, 1)
                        DrawRoundRect(g, pBlack, CInt(r.Left + (r.Width - szRxCaraBlock.Width) / 2), CInt(nVert), _
                                CInt(szRxCaraBlock.Width), CInt(nHeight), _
                                CInt((szRxCaraBlock.Width + szRxCaraBlock.Height) / 8))
                    End Using

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Reads Database Path from the Settings section of the ini file. Falls back to sAppPath when
    ''' the section, key or value is missing or empty. The result always ends with a backslash.
    ''' </summary>
    Public Function LoadXMLValues(ByVal sXMLFile As String) As String
        Dim iniIniFile As IniFileReader
        Dim sDbPath As String = ""

        Try
            iniIniFile = New IniFileReader(sXMLFile)

            'Check for existence of database path in application ini file
            If iniIniFile.AllSections.Count > 0 AndAlso iniIniFile.AllSections.Contains("settings") _
            AndAlso iniIniFile.AllKeysInSection("settings").Contains("database path") _
            AndAlso iniIniFile.GetIniValue("Settings", "Database Path").Length > 0 Then
                'Assign database path if present and has a value
                sDbPath = iniIniFile.GetIniValue("Settings", "Database Path")
            Else
                'Assign application path to database path
                sDbPath = sAppPath
            End If

            'Verify that the path ends with a backslash character

            If Not sDbPath.EndsWith("\") Then
                sDbPath &= "\"
            End If

        Catch ex As Exception
            ' If the file cannot be read, the message is shown and an empty string is returned,
            ' not sAppPath.
            MessageBox.Show(ex.Message)
        Finally


        End Try

        Return sDbPath
    End Function

    ''' <summary>
    ''' nchCode is padded to five digits: 38 reads Data\SDA00038.bnu, or the .bin file when no .bnu
    ''' exists, each with its own encoding. The file is opened outside the Try, so a missing .bin
    ''' throws to the caller.
    ''' </summary>
    Public Function AuthorReader(ByVal nchCode As Integer, ByRef aAuth() As Integer, Optional ByVal bUser As Boolean = True) As Integer
        'Variables
        Dim fsAuth As FileStream
        Dim brAuth As BinaryReader
        Dim cnt As Integer

        If File.Exists(sAppPath & "Data\SDA" & Format(nchCode, "00000") & ".bnu") Then
            fsAuth = New FileStream(sAppPath & "Data\SDA" & Format(nchCode, "00000") & ".bnu", FileMode.Open, FileAccess.Read)
            brAuth = New BinaryReader(fsAuth, fEncU)
        Else
            fsAuth = New FileStream(sAppPath & "Data\SDA" & Format(nchCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
            brAuth = New BinaryReader(fsAuth, fEncA)
        End If
        Try
            'Initialize records and read
            brAuth.BaseStream.Seek(0, SeekOrigin.Current)
            ' The file is a headerless run of 4-byte Int32 values: 40 bytes gives aAuth(9), ten
            ' entries. An empty file gives ReDim aAuth(-1), an empty array, and nothing is read.
            ReDim aAuth(CInt(brAuth.BaseStream.Length / 4 - 1))
            For cnt = 0 To aAuth.GetUpperBound(0)
                'Set the author order to the authors which are Not in this verse
                aAuth(cnt) = brAuth.ReadInt32
            Next

        Catch ex As Exception
            MsgBox(ex.Message, , "Author Reader")
        Finally
            ' Closing in Finally releases the file even when a read fails.
            brAuth.Close()
            fsAuth.Close()
        End Try
    End Function

    Public Function GetAuthor(ByVal index As Integer) As Integer
        Try
            ' Returns -1 for an index past the end. A negative index or an unset aAuth also
            ' returns -1 through the Catch.
            If index > aAuth.GetUpperBound(0) Then
                Return -1
            Else
                Return aAuth(index)
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The author at index in the author list of chapter nChapter (Data\SDAnnnnn), whichever chapter
    ''' is loaded; -1 when there is none.
    ''' </summary>
    Public Function GetAuthor(ByVal index As Integer, ByVal nChapter As Integer, ByVal nRemCode As Integer) As Integer
        Dim aChapAuth() As Integer = Nothing
        Try
            AuthorReader(nChapter, aChapAuth)
            If index > aChapAuth.GetUpperBound(0) Then Return -1
            Return aChapAuth(index)
        Catch ex As Exception
            Return -1
        End Try
    End Function

End Module
