''' <summary>
''' The program brought up behind the licence check on its sample data, and its word searches over
''' that data through the program's own search code and the index stand-ins.
''' </summary>
Public Class DataTests

    ''' <summary>Brings the program up and fails on any message it shows meanwhile.</summary>
    Private Shared Function Load() As MDIForm
        Dim mdi As MDIForm = Nothing
        Dim shown As List(Of String) = DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Assert.Empty(shown)
        Return mdi
    End Function

    ''' <summary>The (book, chapter, place...) of every hit in srchLookup, as text.</summary>
    Private Shared Function Hits(ByVal nFields As Integer) As SortedSet(Of String)
        Dim res As New SortedSet(Of String)
        For Each o As Object In srchLookup
            Dim h As SLU = DirectCast(o, SLU)
            res.Add(String.Join(" ", {h.nBk, h.nCh, h.nSc}.Take(nFields)))
        Next
        Return res
    End Function

    <Fact>
    Public Sub LoadConfiguration_LoadsTheSampleDataWithoutAMessage()
        Dim mdi As MDIForm = Load()
        Try
            Assert.NotNull(fDRAVIRIO)
            Assert.Equal(7, dsRem.Tables(0).Rows.Count)           ' materia medica chapters by remedy
            Assert.Equal({"Combined", "Practical", "Sherr Qrep"}, asRepBook.Cast(Of String)().Where(Function(s) s <> "My Repertory").ToArray())
            Assert.Equal({"Sample Materia Medica", "Sample Provings"}, asMMBook.Cast(Of String)().ToArray())
            Assert.Equal(3, aCross.Count)                         ' XRef.dat
            Assert.Equal(3, aConnWords.Count)                     ' Connections.dat
            Assert.Equal(2, MyColourThemes.Count)                 ' Themes.ini
            Dim nLang As Integer = nLangNum
            nLangNum = 2
            Assert.Equal("Alle", GetLocalString("All"))          ' LocData.dat
            nLangNum = nLang
            Assert.Equal(2 * 286, New FileInfo(sAppPath.TrimEnd("\"c) & "/Data/SYM00038.bin").Length) ' My Repertory kept
            Dim anxiety As Symptom = GetRepertory(3, 901, False)
            Assert.Equal("Anxiety; evening; in bed", anxiety.strRubric)
            Dim d As Drug = GetRemedies(anxiety.iNumRem, 0, 901)
            Assert.Equal(10001, d.iCodeRem)                        ' Calx viridis, grade 1
        Finally
            mdi.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub RubricSearch_FindsTheWordInBothRepertoriesThroughBothIndexSets()
        Dim mdi As MDIForm = Load()
        Try
            fSrch = New FrmSearch
            Dim hit As Boolean
            Dim shown As List(Of String) = DialogAnswers.During(Sub() SearchRep("pain", hit))
            Assert.Empty(shown)
            Assert.True(hit)
            ' Head (902) in the base index of Combined, Extremities (1002) in the second index set.
            Assert.Equal(New SortedSet(Of String)({"9 902 0", "9 902 1", "9 902 2", "9 902 3", "10 1002 0", "10 1002 1", "10 1002 2"}), Hits(3))
        Finally
            mdi.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MateriaMedicaSearch_FindsTheChaptersOfBothBooks()
        Dim mdi As MDIForm = Load()
        Try
            fSrch = New FrmSearch
            Dim sSearch As String = "fear"
            Dim hit As Boolean
            Dim shown As List(Of String) = DialogAnswers.During(Sub() SearchMM(sSearch, hit, False, False, False, Nothing, 0S, 0, 0, True, "", False))
            Assert.Empty(shown)
            Assert.True(hit)
            ' Calx viridis and Lilium nocturnum in the materia medica, Apis and Lac in the provings.
            Assert.Equal(New SortedSet(Of String)({"51 1", "51 3", "52 2", "52 3"}), Hits(2))
        Finally
            mdi.Dispose()
        End Try
    End Sub
End Class
