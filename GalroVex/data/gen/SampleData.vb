' Writes the binary files of the sample data in ../app from the plain sources: rubrics.txt (the
' repertory) and ../app/Books/*.txt (the materia medica books). The repertory chapter files and
' remedy lists are written by the program's own writers (WriteData, Write38Data, Write38Rem) taken
' from the built GalroVex.exe; the files it only reads are written here in the layout its readers
' take. Run under Mono with MONO_IOMAP=all (the program's writers build paths with "\") and on a
' display (loading the program's modules builds forms): MONO_IOMAP=all xvfb-run -a mono bin/SampleData.exe
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions

Module SampleData
    Private asm As Assembly
    Private Const BF As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly cp1252 As Encoding = Encoding.GetEncoding(1252)
    Private app As String

    ''' <summary>The book code of each materia medica book, by file prefix (as in msmc62.sql).</summary>
    Private ReadOnly mmBooks As New Dictionary(Of String, Integer) From {{"SMPLMM", 51}, {"SMPLPR", 52}, {"Diction", 1000}}

    ''' <summary>The notes of My Notes: folder, name and text; their number is their place here.</summary>
    Private ReadOnly notes As String()() = {
        New String() {"", "Observations", "Patients who are worse from cold damp air often need a mineral remedy."},
        New String() {"Clinic", "Ideas", "Compare the rose remedies when knee pain is worse from walking."}}

    ''' <summary>The rubric themes of Themes.dat; a rubric's theme slots hold their places, 0 none.</summary>
    Private ReadOnly themes As String() = {"", "Anticipation", "Control", "Sensitivity"}

    ''' <summary>My Connections: chapter, rubric (from 0) and the connection words given to it.</summary>
    Private ReadOnly connections As String()() = {
        New String() {"901", "1", "followed by"},
        New String() {"901", "8", "alternating with", "accompanied by"},
        New String() {"903", "0", "accompanied by"}}

    Private Class Rubric
        Public Chapter As Integer
        Public Index As Integer
        Public Text As String
        Public Remedies As New List(Of Integer()) ' number, grade, author
        Public Themes As New List(Of Integer)
        Public XRefs As New List(Of Rubric)
    End Class

    Function Main(ByVal args() As String) As Integer
        ' The program and its libraries are loaded from the build folder.
        Dim build As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "build"))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim sName As String = New AssemblyName(e.Name).Name
                For Each sExt As String In {".exe", ".dll"}
                    If File.Exists(Path.Combine(build, sName & sExt)) Then Return Assembly.LoadFrom(Path.Combine(build, sName & sExt))
                Next
                Return Nothing
            End Function
        Return Generate(args)
    End Function

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function Generate(ByVal args() As String) As Integer
        asm = GetType(GalroVex.MDIForm).Assembly
        If Environment.GetEnvironmentVariable("MONO_IOMAP") <> "all" AndAlso Path.DirectorySeparatorChar = "/"c Then
            Console.Error.WriteLine("Run with MONO_IOMAP=all.")
            Return 1
        End If
        Dim genDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        app = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(genDir, "..", "app")))
        For Each d As String In {"Data", "Index", "Index32", "Books", "Media"}
            Directory.CreateDirectory(Path.Combine(app, d))
        Next
        SetGlobal("sAppPath", app & "\")
        SetGlobal("fEnc", cp1252)
        SetGlobal("fEncA", cp1252)
        SetGlobal("fEncU", Encoding.Unicode)

        Dim chapters As SortedDictionary(Of Integer, List(Of Rubric)) = ReadRubrics(Path.Combine(genDir, "rubrics.txt"))
        For Each kv In chapters
            WriteChapter(kv.Key, kv.Value)
        Next
        For Each book As Integer In chapters.Keys.Select(Function(c) c \ 100).Distinct()
            WriteCrossReferences(book, chapters.Where(Function(kv) kv.Key \ 100 = book).SelectMany(Function(kv) kv.Value).ToList())
        Next
        ' the repertory word indexes: book 9 in the base index, book 10 in one file of each set
        WriteRubricIndex(Path.Combine(app, "Index", "ATHIDX1Ordered"), Path.Combine(app, "Index", "ATHIDX2Ordered"), chapters.Where(Function(kv) kv.Key \ 100 = 9).SelectMany(Function(kv) kv.Value))
        WriteRubricIndex(Path.Combine(app, "Index", "Practical.1"), Path.Combine(app, "Index", "Practical.2"), chapters(1001))
        WriteRubricIndex(Path.Combine(app, "Index32", "Practical.1"), Path.Combine(app, "Index32", "Practical.2"), chapters(1002))
        File.WriteAllText(Path.Combine(app, "RepIdx.csv"), "Index\Practical.1" & vbCrLf)
        File.WriteAllText(Path.Combine(app, "RepIdx32.csv"), "Index32\Practical.1" & vbCrLf)

        For Each kv In mmBooks
            WriteBook(kv.Key, kv.Value)
        Next

        WriteNotes()

        ' the themes of the rubrics: 40-character records, their number their place (0 is none)
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Themes.dat")), cp1252)
            For Each s As String In themes
                w.Write(s.PadRight(40, ChrW(0)).ToCharArray())
            Next
        End Using
        WriteConnections(chapters)
        ' connection words: 40-character records; noise words: length-prefixed strings
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Connections.dat")), cp1252)
            For Each s As String In {"accompanied by", "alternating with", "followed by"}
                w.Write(s.PadRight(40).ToCharArray())
            Next
        End Using
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Noisedata.dat")), cp1252)
            For Each s As String In {"the", "and", "with", "from"}
                w.Write(s)
            Next
        End Using
        ' a picture for remedy 3 (Lilium nocturnum)
        Using bmp As New Drawing.Bitmap(16, 16)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                g.Clear(Drawing.Color.White)
                g.FillEllipse(Drawing.Brushes.MediumPurple, 2, 2, 12, 12)
            End Using
            bmp.Save(Path.Combine(app, "Media", "p0000003.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' the media of the rubric Mind, Anxiety (r + its number, 901000000): a picture, a sound and
        ' a caption; and the user's own sound and picture for remedy 4 (Rosa montana). The sounds
        ' are an empty MP3 tag: the player plays nothing here.
        Dim png() As Byte = File.ReadAllBytes(Path.Combine(app, "Media", "p0000003.png"))
        Dim mp3() As Byte = {&H49, &H44, &H33, 3, 0, 0, 0, 0, 0, 0}
        File.WriteAllBytes(Path.Combine(app, "Media", "r901000000.png"), png)
        File.WriteAllBytes(Path.Combine(app, "Media", "r901000000.mp3"), mp3)
        File.WriteAllText(Path.Combine(app, "Media", "r901000000.txt"), "Anxiety: a rubric picture with its sound." & vbCrLf, cp1252)
        File.WriteAllBytes(Path.Combine(app, "Media", "s0000004.user.mp3"), mp3)
        File.WriteAllBytes(Path.Combine(app, "Media", "p0000004.user.png"), png)
        Console.WriteLine("Sample data written to " & app)
        Return 0
    End Function

    Private Sub SetGlobal(ByVal name As String, ByVal value As Object)
        asm.GetType("GalroVex.modDeclare").GetField(name, BF).SetValue(Nothing, value)
    End Sub

    ''' <summary>Calls a routine of the program's modMain (or modSearch).</summary>
    Private Sub Run(ByVal name As String, ParamArray args() As Object)
        Dim m As MethodInfo = {"GalroVex.modMain", "GalroVex.modSearch"}.SelectMany(Function(t) asm.GetType(t).GetMethods(BF)).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        m.Invoke(Nothing, args)
    End Sub

    ''' <summary>
    ''' My Connections: Data\CONnnnnn.bin of each chapter, written by the program's
    ''' StreamWriteConnections from acConnections (rubric number, its text, eleven connection words).
    ''' </summary>
    Private Sub WriteConnections(ByVal chapters As SortedDictionary(Of Integer, List(Of Rubric)))
        Dim t As Type = asm.GetType("GalroVex.modDeclare+Connection")
        For Each g In connections.GroupBy(Function(c) CInt(c(0)))
            Dim arr As Array = Array.CreateInstance(t, g.Count())
            Dim i As Integer = 0
            For Each c As String() In g
                Dim words(10) As String
                For k As Integer = 0 To 10
                    words(k) = If(k + 2 < c.Length, c(k + 2), "")
                Next
                arr.SetValue(NewRecord("Connection", New Dictionary(Of String, Object) From {{"nIndex", CInt(c(1))}, {"strRubric", chapters(g.Key)(CInt(c(1))).Text}, {"sConnection", words}}), i)
                i += 1
            Next
            SetGlobal("acConnections", arr)
            Run("StreamWriteConnections", CShort(g.Key))
        Next
    End Sub

    ''' <summary>
    ''' A program structure (boxed) with the given fields set, its arrays made as its Initialize
    ''' makes them. The fields are set in one call on the box: Visual Basic copies a boxed structure
    ''' wherever it passes as an Object, so setting them one by one would change copies.
    ''' </summary>
    Private Function NewRecord(ByVal typeName As String, ByVal fields As Dictionary(Of String, Object)) As Object
        Dim t As Type = asm.GetType("GalroVex.modDeclare+" & typeName)
        Dim all As New Dictionary(Of String, Object) From {{"lthemes", New Integer(10) {}}, {"lPosn", New Integer(4) {}}, {"sNode", New String() {"", "", "", "", ""}}}
        For Each kv In fields
            all(kv.Key) = kv.Value
        Next
        Dim members As New List(Of MemberInfo)
        Dim values As New List(Of Object)
        For Each kv In all
            Dim f As FieldInfo = t.GetField(kv.Key, BF)
            If f Is Nothing Then Continue For
            members.Add(f)
            values.Add(If(f.FieldType.IsArray, kv.Value, Convert.ChangeType(kv.Value, f.FieldType)))
        Next
        Return Runtime.Serialization.FormatterServices.PopulateObjectMembers(Activator.CreateInstance(t), members.ToArray(), values.ToArray())
    End Function

    Private Function ReadRubrics(ByVal sFile As String) As SortedDictionary(Of Integer, List(Of Rubric))
        Dim chapters As New SortedDictionary(Of Integer, List(Of Rubric))
        Dim remedies As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim current As List(Of Rubric) = Nothing
        Dim nChapter As Integer
        For Each sLine As String In File.ReadAllLines(sFile)
            If sLine.Trim.Length = 0 OrElse sLine.StartsWith("#") Then Continue For
            Dim w() As String = sLine.Split(" "c)
            If w(0) = "remedies" Then
                For Each p As String In w.Skip(1)
                    remedies(p.Split("="c)(0)) = CInt(p.Split("="c)(1))
                Next
            ElseIf w(0) = "chapter" Then
                nChapter = CInt(w(1))
                current = New List(Of Rubric)
                chapters(nChapter) = current
            ElseIf w(0) = "xref" Then
                Dim a As Rubric = chapters(CInt(w(1)))(CInt(w(2))), b As Rubric = chapters(CInt(w(3)))(CInt(w(4)))
                a.XRefs.Add(b)
                b.XRefs.Add(a)
            Else
                Dim parts() As String = sLine.Split(ControlChars.Tab)
                Dim r As New Rubric With {.Chapter = nChapter, .Index = current.Count, .Text = parts(0).Trim}
                For Each sRem As String In parts(1).Split(","c)
                    Dim x() As String = sRem.Trim.Split(" "c)
                    r.Remedies.Add({remedies(x(0)), CInt(x(1)), CInt(x(2))})
                Next
                If parts.Length > 2 AndAlso parts(2).StartsWith("themes ") Then r.Themes.AddRange(parts(2).Split(" "c).Skip(1).Select(Function(t) CInt(t)))
                current.Add(r)
            End If
        Next
        Return chapters
    End Function

    ''' <summary>
    ''' Data\SYMnnnnn.bin (the rubrics) and the remedy list: Data\SDLnnnnn.bin in 8-byte records
    ''' (remedy code = grade * 10000 + remedy number, author), or for book 10 in 20-byte records
    ''' after a header (-1, 2, 0, 0, 0) with the authors in Data\SDAnnnnn.bin.
    ''' </summary>
    Private Sub WriteChapter(ByVal nChapter As Integer, ByVal rubrics As List(Of Rubric))
        Dim bV2 As Boolean = nChapter \ 100 = 10
        Dim drugType As Type = asm.GetType("GalroVex.modDeclare+Drug")
        Dim drugs As New List(Of Object)
        Dim authors As New List(Of Integer)
        Dim symTemps As New ArrayList
        Dim symptoms As Array = Array.CreateInstance(asm.GetType("GalroVex.modDeclare+Symptom"), rubrics.Count)
        Dim nOffset As Integer = If(bV2, 20, 0)
        For Each r As Rubric In rubrics
            Dim themes(10) As Integer
            r.Themes.CopyTo(themes)
            Dim fields As New Dictionary(Of String, Object) From {
                {"lOrdRef", CLng(nChapter) * 1000000 + r.Index}, {"strRubric", r.Text}, {"iNumRem", nOffset}, {"lCrossRef", r.Remedies.Count}, {"lthemes", themes}}
            symTemps.Add(NewRecord("SymTemp", fields))
            symptoms.SetValue(NewRecord("Symptom", fields), r.Index)
            For Each rm As Integer() In r.Remedies
                drugs.Add(NewRecord("Drug", New Dictionary(Of String, Object) From {{"iCodeRem", rm(1) * 10000 + rm(0)}, {"iCodeSrc", rm(2)}}))
                authors.Add(rm(2))
            Next
            nOffset += r.Remedies.Count * If(bV2, 20, 8)
        Next
        If nChapter = 38 Then
            Run("Write38Data", nChapter, symptoms)
        Else
            Run("WriteData", nChapter, symTemps)
        End If
        If bV2 Then
            Using w As New BinaryWriter(File.Create(Path.Combine(app, "Data", "SDL" & nChapter.ToString("00000") & ".bin")))
                For Each n As Integer In {-1, 2, 0, 0, 0}
                    w.Write(n)
                Next
                Dim i As Integer = 0
                For Each r As Rubric In rubrics
                    For Each rm As Integer() In r.Remedies
                        For Each n As Integer In {rm(1) * 10000 + rm(0), i, 1, 0, 0}
                            w.Write(n)
                        Next
                        i += 1
                    Next
                Next
            End Using
            Using w As New BinaryWriter(File.Create(Path.Combine(app, "Data", "SDA" & nChapter.ToString("00000") & ".bin")))
                For Each n As Integer In authors
                    w.Write(n)
                Next
            End Using
        Else
            Dim arr As Array = Array.CreateInstance(drugType, drugs.Count)
            For i As Integer = 0 To drugs.Count - 1
                arr.SetValue(drugs(i), i)
            Next
            Run("Write38Rem", nChapter, arr)
        End If
    End Sub

    ''' <summary>
    ''' Data\sxrBB00.wcx, one 20-byte record per rubric of the book's chapters (chapter, rubric,
    ''' its reference number, the last of its pointers in scd, how many: none for most), sorted by
    ''' chapter and rubric, as RepReadXRef reads them: it looks first at the record numbered as the
    ''' rubric, then searches the chapter, and gives up past the end of the file; Data\scdBB00.wcx,
    ''' the pointers: the reference numbers of the rubrics referred to.
    ''' </summary>
    Private Sub WriteCrossReferences(ByVal nBook As Integer, ByVal rubrics As List(Of Rubric))
        If Not rubrics.Any(Function(r) r.XRefs.Count > 0) Then Return
        Dim linked As List(Of Rubric) = rubrics.OrderBy(Function(r) r.Chapter).ThenBy(Function(r) r.Index).ToList()
        Dim refNo As New Dictionary(Of Rubric, Integer)
        For i As Integer = 0 To linked.Count - 1
            refNo(linked(i)) = i + 1
        Next
        Dim pointers As New List(Of Integer)
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Data", "sxr" & (nBook * 100).ToString("00000") & ".wcx")))
            For Each r As Rubric In linked
                pointers.AddRange(r.XRefs.Select(Function(x) refNo(x)))
                For Each n As Integer In {r.Chapter, r.Index, refNo(r), pointers.Count, r.XRefs.Count}
                    w.Write(n)
                Next
            Next
        End Using
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Data", "scd" & (nBook * 100).ToString("00000") & ".wcx")))
            For Each n As Integer In pointers
                w.Write(n)
            Next
        End Using
    End Sub

    Private Function Words(ByVal s As String) As IEnumerable(Of String)
        Return Regex.Matches(s, "[\p{L}\p{Nd}]+").Cast(Of Match)().Select(Function(m) m.Value.ToLowerInvariant())
    End Function

    ''' <summary>
    ''' A repertory index: the word list (20 characters, hit count, first hit line: as LoadAthInd
    ''' reads it) and the hits as text, "word book chapter rubric" a line, by word.
    ''' </summary>
    Private Sub WriteRubricIndex(ByVal sWords As String, ByVal sHits As String, ByVal rubrics As IEnumerable(Of Rubric))
        Dim hits = rubrics.SelectMany(Function(r) Words(r.Text).Distinct().Select(Function(w) New With {.Word = w, .R = r})).
            OrderBy(Function(h) h.Word, StringComparer.Ordinal).ThenBy(Function(h) h.R.Chapter).ThenBy(Function(h) h.R.Index).ToList()
        File.WriteAllLines(sHits, hits.Select(Function(h) h.Word & vbTab & (h.R.Chapter \ 100) & vbTab & h.R.Chapter & vbTab & h.R.Index), New UTF8Encoding(False))
        Using w As New BinaryWriter(File.Create(sWords), cp1252)
            Dim nLine As Integer = 0
            For Each g In hits.GroupBy(Function(h) h.Word)
                Dim s As String = g.Key.PadRight(20).Substring(0, 20)
                w.Write(s.ToCharArray())
                w.Write(g.Count())
                w.Write(nLine)
                nLine += g.Count()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A materia medica book from Books\PREFIX.txt: Books\PREFIX.nma (its chapter names, as
    ''' ReadChapSearch reads them), Index\PREFIX.ix1 (its words: string, hit count, first hit line,
    ''' as LoadPrimaryMMInd reads them) and Index\PREFIX.ix2 (the hits as text, "word book chapter
    ''' section paragraph sentence word" a line).
    ''' </summary>
    Private Sub WriteBook(ByVal sPrefix As String, ByVal nBook As Integer)
        Dim names As New List(Of String)
        Dim hits As List(Of Tuple(Of String, Integer())) = BookHits(File.ReadAllLines(Path.Combine(app, "Books", sPrefix & ".txt")), nBook, names)
        Using w As New BinaryWriter(File.Create(Path.Combine(app, "Books", sPrefix & ".nma")), cp1252)
            For Each s As String In names
                w.Write(s)
            Next
        End Using
        GalroVex.BookParserLocal.WriteIndex(Path.Combine(app, "Index", sPrefix), hits)
    End Sub

    ''' <summary>
    ''' The words of a plain book, each with its place: book, chapter, section, paragraph, sentence
    ''' and word; names gets the chapter names.
    ''' </summary>
    Private Function BookHits(ByVal lines As IEnumerable(Of String), ByVal nBook As Integer, ByVal names As List(Of String)) As List(Of Tuple(Of String, Integer()))
        Dim hits As New List(Of Tuple(Of String, Integer()))
        Dim chap As Integer = 0, sect As Integer = 0, para As Integer = 0
        For Each sLine As String In lines
            Dim s As String = sLine.Trim
            If s.StartsWith("## ") Then
                sect += 1 : para = 0
            ElseIf s.StartsWith("# ") Then
                chap += 1 : sect = 0 : para = 0
                names.Add(s.Substring(2).Trim)
            ElseIf s.Length > 0 Then
                para += 1
                Dim sent As Integer = 0
                For Each sentence As String In Regex.Split(s, "(?<=[.!?;])\s+")
                    If sentence.Trim.Length = 0 Then Continue For
                    sent += 1
                    Dim n As Integer = 0
                    For Each w As String In Words(sentence)
                        n += 1
                        hits.Add(Tuple.Create(w, {nBook, chap, sect, para, sent, n}))
                    Next
                Next
            End If
        Next
        Return hits
    End Function

    ''' <summary>
    ''' My Notes: My Notes\[folder\]name.rtf, their list MyNotes.dta (written by the program's
    ''' SaveMyNotesFiles), Index\MyIndex.txt ("number,file" a line) and the index Index\MyIndex.ix1
    ''' and .ix2, where the book is the note's number and each note is chapter 1.
    ''' </summary>
    Private Sub WriteNotes()
        Dim bookType As Type = asm.GetType("GalroVex.modDeclare+MyNoteBook")
        Dim list As Object = asm.GetType("GalroVex.modDeclare").GetField("g_asBook", BF).GetValue(Nothing)
        list.Clear()
        Dim hits As New List(Of Tuple(Of String, Integer()))
        Dim index As New List(Of String)
        For i As Integer = 0 To notes.Length - 1
            Dim n() As String = notes(i)
            Dim sDir As String = Path.Combine(app, "My Notes", n(0))
            Directory.CreateDirectory(sDir)
            File.WriteAllText(Path.Combine(sDir, n(1) & ".rtf"), "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 " & n(2) & "\par}" & vbCrLf, cp1252)
            list.Add(Runtime.Serialization.FormatterServices.PopulateObjectMembers(Activator.CreateInstance(bookType), {bookType.GetField("SFolder", BF), bookType.GetField("SFile", BF)}, {n(0), n(1)}))
            index.Add((i + 1) & "," & n(1) & ".rtf")
            hits.AddRange(BookHits({"# " & n(1), n(2)}, i + 1, New List(Of String)))
        Next
        Run("SaveMyNotesFiles")
        File.WriteAllLines(Path.Combine(app, "Index", "MyIndex.txt"), index)
        GalroVex.BookParserLocal.WriteIndex(Path.Combine(app, "Index", "MyIndex"), hits)
    End Sub
End Module
