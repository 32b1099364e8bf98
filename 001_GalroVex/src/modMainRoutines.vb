Imports System.IO
Imports System.Drawing.Printing

''' <summary>
''' Project routines that the other files call unqualified.
''' </summary>
Partial Module modMain

    ''' <summary>The main window's tabs, as nTabCtlIndex holds them.</summary>
    Friend Enum eTabCtl
        REPERT = 1
        MMC = 2
        SYMPTOM = 5
    End Enum

    ''' <summary>The search dialog's tabs, as srchIndex holds them.</summary>
    Friend Enum eSrchitem
        SEARCH_RUBRIC = 1
        SEARCH_ORGAN = 2
    End Enum

    ''' <summary>The grade block styles of nCaraBlock: 0 fits the font to the block height.</summary>
    Friend Enum eMEASURES
        FIXED_HEIGHT = 0
        FLASH = 1
    End Enum

    ''' <summary>Which block size DrawBlocks uses: the repertory's or the remedy comparison's.</summary>
    Friend Enum enumBlockType
        Vision2Capped = 0
        ReX = 1
    End Enum

    ''' <summary>The block shapes of nCaraBlock and nRxCaraBlock: 0 an ellipse, 1 a rounded rectangle.</summary>
    Friend Enum enumCapType
        Circle = 0
        RoundRect = 1
    End Enum

    ''' <summary>The settings key of each standard font, indexed like fntStd.</summary>
    Private ReadOnly asStdFontKeys() As String = {"General Font", "Symptom Font", "Remedy Font", "MM Chapter Font", "MM Section Font", "MM Font",
        "Remedy Screen Font", "Remedy Full Font", "Remedy Common Font", "Remedy Header Font", "Dictionary Header", "Dictionary Font",
        "Rep Symptom Font", "Rep Remedy Font", "Rep Cell Font", "Explorer Font", "MM Header", "Hierarchical explorer",
        "Remedy Pane Main Font", "Remedy Pane Sub Font", "Rep Grades", "Rep Scores", "Hierarchical Remedies"}

    ''' <summary>
    ''' A data file named without its extension exists as .bnu (Unicode), .bin, or as named;
    ''' sFound gets the path that was found.
    ''' </summary>
    Public Function FileExists(ByVal sBase As String, Optional ByRef sFound As String = "") As Boolean
        For Each sExt As String In {".bnu", ".bin", ""}
            If File.Exists(sBase & sExt) Then
                sFound = sBase & sExt
                Return True
            End If
        Next
        sFound = ""
        Return False
    End Function

    ''' <summary>
    ''' False when every author of the remedy is in the excluded list asAuthEx: a user-added
    ''' remedy names its author in iCodeSrc (or iAuNum when iCodeSrc is -2), a book remedy through
    ''' iAuCt entries from iAuNum in the loaded chapter's author list.
    ''' </summary>
    Public Function NotExcludedAuthor(ByVal d As Drug) As Boolean
        If asAuthEx.Count = 0 Then Return True
        If d.iCodeSrc > -1 Then Return asAuthEx.IndexOf(d.iCodeSrc) = -1
        If d.iCodeSrc = -2 OrElse d.bUserAdded Then Return asAuthEx.IndexOf(d.iAuNum) = -1
        For i As Integer = 0 To Math.Max(d.iAuCt, 1) - 1
            If asAuthEx.IndexOf(GetAuthor(d.iAuNum + i)) = -1 Then Return True
        Next
        Return False
    End Function

    ''' <summary>The file name of a remedy's keynote or relationship file: abbreviation and extension.</summary>
    Public Function BuildFilename(ByVal sAbbrev As String, ByVal sExt As String) As String
        Return sAbbrev & "." & sExt
    End Function

    ''' <summary>Saves the standard font fntStd(index) under its settings key.</summary>
    Public Sub SaveChangedFontSettings(ByVal index As Integer)
        SaveFontSettings(asStdFontKeys(index), fntStd(index))
    End Sub

    ''' <summary>True when the document prints in colour.</summary>
    Public Function GetColourSetting(ByVal pd As PrintDocument) As Boolean
        Try
            Return pd.PrinterSettings.SupportsColor AndAlso pd.DefaultPageSettings.Color
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the media files of a rubric or remedy named by sBase: a picture, a sound and a movie.
    ''' Each name found is returned; the others keep their value.
    ''' </summary>
    Public Sub MediaFileExists(ByVal sBase As String, ByRef sMovie As String, ByRef sPicture As String, ByRef sSound As String)
        For Each sExt As String In {".jpg", ".jpeg", ".bmp", ".gif", ".png"}
            If File.Exists(sBase & sExt) Then sPicture = sBase & sExt : Exit For
        Next
        For Each sExt As String In {".wav", ".mp3", ".wma"}
            If File.Exists(sBase & sExt) Then sSound = sBase & sExt : Exit For
        Next
        For Each sExt As String In {".avi", ".mpg", ".mp4", ".wmv"}
            If File.Exists(sBase & sExt) Then sMovie = sBase & sExt : Exit For
        Next
    End Sub

    ''' <summary>Deletes the temporary image copies that the multimedia window leaves in Media\.</summary>
    Public Sub CleanUpTmpFiles()
        Try
            For Each sFile As String In Directory.GetFiles(sAppPath & "Media\", "*.tmp")
                File.Delete(sFile)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetPublication(ByVal nLibIndex As Integer, ByVal nChapter As Integer) As Integer
        Return -1
    End Function

    Public Function GetEnglish(ByVal index As Integer, ByVal nChapter As Integer, ByVal bRubric As Boolean) As String
        Return ""
    End Function

    Public Sub LoadAllRemedies(ByVal dv As DataView)
    End Sub

    Public Sub LoadValidChars()
    End Sub

    Public Sub LoadMMWords()
    End Sub

    Public Sub UnhighlightAll()
    End Sub
End Module
