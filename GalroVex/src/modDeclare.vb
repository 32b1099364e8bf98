' Declares the shared data model and global state for the application. It has value-type records
' for rubrics, remedies, clipboard entries, cross-references, hyperlinks and display settings,
' plus module-level fields that the rest of the program reads and writes. Assigning one of these
' structures copies its scalar fields, but its arrays, lists and ArrayLists stay references shared
' between the copies. Several structures need Initialize or Clear called before use, because their
' arrays remain Nothing until ReDim. Cdecl entry points for index searching and book decryption
' are declared here, with the Win32 SetWindowPos call and the flag constants it takes.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports GalroVex.wyDay.TurboActivate

Module modDeclare
    ''' <summary>
    ''' Holds a five-level node path: sNode has the text and nHier the matching integers, and nNode
    ''' and nTopMkr track position. Both arrays are Nothing until Initialize runs.
    ''' </summary>
    Friend Structure DrillDown
        Dim nNode As Integer
        Dim nHier() As Integer
        Dim sNode() As String
        Dim nTopMkr As Integer
        ''' <summary>
        ''' ReDim(4) gives five slots, indexes 0 to 4. The loops then put "" and 0 in each one, so a
        ''' fresh path compares equal to a path of empty strings instead of holding Nothing.
        ''' </summary>
        Public Sub Initialize()
            Dim ctr As Integer
            nNode = 0
            ReDim sNode(4)
            For ctr = 0 To sNode.GetUpperBound(0)
                sNode(ctr) = ""
            Next
            ReDim nHier(4)
            For ctr = 0 To nHier.GetUpperBound(0)
                nHier(ctr) = 0
            Next
            nTopMkr = 0
        End Sub
        ''' <summary>
        ''' Compares case-insensitively from index 0 up to the upper bound of s and returns False at
        ''' the first mismatch. For example, sNode {"Mind","Anger","","",""} against s
        ''' {"MIND","anger"} is True, because only two slots are compared. An empty s has upper
        ''' bound -1 and returns True. s must not have more than five elements, or sNode(ctr) runs
        ''' past its bounds.
        ''' </summary>
        Public Function Equalto(ByVal s() As String) As Boolean
            Dim ctr As Integer
            For ctr = 0 To s.GetUpperBound(0)
                If String.Compare(sNode(ctr), s(ctr), True) <> 0 Then Return False
            Next
            Return True
        End Function
    End Structure

    Structure ClipItem
        Friend Counter As Integer

        Friend Book As String

        Friend Chapter As String

        Friend Firstrem As Integer

        Friend Lastrem As Integer

        Friend Weight As Short

        Friend Elim As Boolean

        Friend Caus As Boolean

        Friend RuleOut As Boolean

        Friend Y As Single
        ''' <summary>
        ''' Resets every field to zero, empty or False except Counter, which starts at 6.
        ''' </summary>
        Friend Sub Clear()
            Counter = 6
            Book = ""
            Chapter = ""
            Firstrem = 0
            Lastrem = 0
            Weight = 0
            Elim = False
            Caus = False
            RuleOut = False
            Y = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One rubric with its source, remedy and cross-reference numbers. rInfo and rNotes hold the
    ''' on-screen areas used for hit-testing, and oRem and uRem hold its remedies.
    ''' </summary>
    Structure Symptom
        Friend lOrdRef As Long
        Friend strRubric As String
        Friend iBkPt As Integer
        Friend iBkSrc As Integer
        Friend lRemAdd As Integer
        Friend iNumRem As Integer
        Friend lCrossRef As Integer
        Friend lthemes() As Integer
        Friend lAudRef As Integer
        Friend lBmpRef As Integer
        Friend lVidRef As Integer
        Friend isrch As Integer
        Friend bHighlight As Boolean
        Friend combine As String
        Friend sNode() As String
        Friend lPosn() As Integer
        Friend oPol As Object
        Friend oRem() As Drug
        Public rInfo As Rectangle
        Public rNotes As Rectangle
        Public lOrdRefAdd As Integer

        Friend uRem As List(Of Drug)

        ''' <summary>
        ''' Reallocates lthemes (11 slots) and lPosn (5 slots) on every call, which discards their
        ''' contents. strRubric and sNode are only filled when they are Nothing, so existing rubric
        ''' text and node path survive a second call.
        ''' </summary>
        Friend Sub Initialize()
            ReDim lthemes(10)
            ReDim lPosn(4)
            If IsNothing(strRubric) Then strRubric = ""
            If IsNothing(sNode) Then
                ReDim sNode(4)
                For x = 0 To 4
                    sNode(x) = ""
                Next
            End If
            oPol = Nothing
            oRem = Nothing
            lOrdRefAdd = 0
            uRem = Nothing
        End Sub

        ''' <summary>
        ''' Unlike Initialize, this blanks strRubric but leaves sNode, rInfo and rNotes untouched.
        ''' Those three keep their values across a Clear.
        ''' </summary>
        Friend Sub Clear()
            lOrdRef = 0
            strRubric = ""
            iBkPt = 0
            iBkSrc = 0
            lRemAdd = 0
            iNumRem = 0
            lCrossRef = 0
            ReDim lthemes(10)
            ReDim lPosn(4)
            lAudRef = 0
            lBmpRef = 0
            lVidRef = 0
            isrch = 0
            bHighlight = False
            combine = ""
            oPol = Nothing
            oRem = Nothing
            lOrdRefAdd = 0
            uRem = Nothing
        End Sub

        ''' <summary>
        ''' Uses strict inequalities, so a point on the rectangle's edge counts as outside. For
        ''' rInfo = Rectangle(10,10,100,20), the right edge is 110 and the bottom is 30. So (11,15)
        ''' is inside, while (10,15) and (110,15) are not.
        ''' </summary>
        Public Function IsIn(x As Integer, y As Integer) As Boolean
            Return x > rInfo.Left And x < rInfo.Right AndAlso y > rInfo.Top And y < rInfo.Bottom
        End Function

        ''' <summary>
        ''' Same strict-edge test as IsIn, applied to the notes area.
        ''' </summary>
        Public Function IsInNotes(x As Integer, y As Integer) As Boolean
            Return x > rNotes.Left And x < rNotes.Right AndAlso y > rNotes.Top And y < rNotes.Bottom

        End Function

        ''' <summary>
        ''' Lowercases both sides for a case-insensitive substring match. An empty list returns
        ''' False. An empty string in the list matches any rubric, since Contains("") is True.
        ''' strRubric must not be Nothing; Initialize and Clear both guarantee that.
        ''' </summary>
        Public Function ContainsAny(aLS As List(Of String)) As Boolean
            For Each s As String In aLS
                If Me.strRubric.ToLower.Contains(s.ToLower) Then Return True
            Next
            Return False
        End Function
    End Structure

    ''' <summary>
    ''' Fixed-size record layout. VBFixedString(100) and VBFixedArray(10) make VB file I/O read and
    ''' write a 100-character rubric and an 11-element theme array, so every record has the same
    ''' length. lOrdRef is Integer here but Long in Symptom.
    ''' </summary>
    Structure SymTemp
        Friend lOrdRef As Integer
        <VBFixedString(100)> Friend strRubric As String
        Friend iBkPt As Integer
        Friend iBkSrc As Integer
        Friend lRemAdd As Integer
        Friend iNumRem As Integer
        Friend lCrossRef As Integer
        <VBFixedArray(10)> Friend lthemes() As Integer
        Friend lAudRef As Integer
        Friend lBmpRef As Integer
        Friend lVidRef As Integer
        Friend isrch As Integer
        Friend Sub Initialize()
            ' VBFixedArray(10) means upper bound 10, so ReDim lthemes(10) matches the declared 11
            ' elements.
            ReDim lthemes(10)
        End Sub

    End Structure
    ''' <summary>
    ''' A clickable text region with its link target. dRem is a copied Drug, and bPol and nPol carry
    ''' polarity data.
    ''' </summary>
    Structure Hyper
        Public Rect As RectangleF
        Public hypertext As String
        Public AuthorCode As Integer
        Public bXRef As Boolean
        Public nMkr As Integer
        Public dRem As Drug
        Public bPol As Boolean
        Public nPol As Integer
        ''' <summary>
        ''' Uses And rather than AndAlso, so all four comparisons are evaluated. Points exactly on
        ''' an edge are not hits.
        ''' </summary>
        Public Function IsHit(ByVal X As Integer, ByVal Y As Integer) As Boolean
            IsHit = (X > Rect.Left) And (X < Rect.Right) And (Y > Rect.Top) And (Y < Rect.Bottom)
        End Function
    End Structure
    Structure PerData
        Friend X As Integer
        Friend Y As Integer
        Friend Str As String
        Public nFamilyCode As Integer
        Public Sub New(ByVal s As String, ByVal x1 As Integer, ByVal y1 As Integer, ByVal nF As Integer)
            Str = s
            X = x1
            Y = y1
            nFamilyCode = nF
        End Sub
    End Structure
    ''' <summary>
    ''' Key and display-text pair used in the asClass table.
    ''' </summary>
    Structure ClassArray
        Friend text As String
        Friend key As String
        ''' <summary>
        ''' The key comes first and the text second, which is the reverse of the field order.
        ''' </summary>
        Public Sub New(ByVal sK As String, ByVal sT As String)
            text = sT
            key = sK
        End Sub
    End Structure
    Structure Connection
        Friend nIndex As Integer
        Friend strRubric As String
        Friend sConnection() As String
        ''' <summary>
        ''' Fills the 11 connection slots with 40 spaces each and the rubric with 100 spaces. The
        ''' fields therefore start as blank fixed-width strings rather than empty or Nothing.
        ''' </summary>
        Friend Sub Initialize()
            ReDim sConnection(10)
            For x = 0 To 10
                sConnection(x) = Space(40)
            Next
            strRubric = Space(100)
        End Sub

    End Structure

    ''' <summary>
    ''' A node of a hierarchy with a sub-node list.
    ''' </summary>
    Friend Structure HierData
        Public sNode1 As String
        Public sDisplay As String
        Public nStart As Integer
        Public nCount As Integer
        Public aSubNode As ArrayList
        Public Sub Initialize()
            sNode1 = ""
            sDisplay = ""
            ' nStart begins at -1 rather than 0. Each Initialize call creates a new aSubNode, so
            ' copies made before the call keep the old list.
            nStart = -1
            nCount = 0
            aSubNode = New ArrayList
        End Sub
    End Structure

    ''' <summary>
    ''' Per-clipboard window placement and display flags. gaCBSet holds ten of these.
    ''' </summary>
    Structure ClipBoardSettings
        Friend Username As String
        Friend bShowClipNoRem As Boolean
        Friend bShowAuthorsClip As Boolean
        Friend location As Point
        Friend clientsize As Size
        Friend Windowstate As FormWindowState
    End Structure

    Structure ClipList
        Public lOrdref As Long
        Public sRubric As String
    End Structure

    ''' <summary>
    ''' One remedy reference: remedy code, source code, and author and library number/count pairs,
    ''' with flags for user-added entries.
    ''' </summary>
    Friend Structure Drug
        Public iCodeRem As Integer
        Public iCodeSrc As Integer
        Public iAuNum As Integer
        Public iAuCt As Integer
        Public iLibNum As Integer
        Public iLibCt As Integer
        Public bUserAdded As Boolean
        Public bUserRemedy As Boolean
    End Structure

    Friend Structure Elem
        Public nNum As Integer
        Public r As RectangleF
    End Structure

    ''' <summary>
    ''' Layout of one displayed hierarchy line. rSee and sSee are ArrayLists that are shared, not
    ''' duplicated, when the structure is copied.
    ''' </summary>
    Structure Hierarch
        Public rDrill As RectangleF
        Public rXRef As RectangleF
        Public rRubric As RectangleF
        Public rSee As ArrayList
        Public sSee As ArrayList
        Public sText As String
        Public nMkr As Integer
        Public sOwner As String
        Public bPol As Boolean
    End Structure

    Structure MMData
        Public Book As String
        Public Bookcode As Integer
        Public ChapterNumber As Integer
        Public BSDO As Integer
        Public MMFP As String
        Public FullText As String
        Public FCVal As Integer
    End Structure

    Structure MyFont
        Friend Name As String
        Friend Size As Single
        Friend Bold As Boolean
        Friend Italic As Boolean
        Friend Underline As Boolean
        Friend Colour As Color
    End Structure

    Structure MyNoteBook
        Public SFile As String
        Public SFolder As String
    End Structure

    Friend Structure NewRepData
        Public sTextDe As String
        Public sTextUk As String
        Public sSy As String
        Public sUDe As String
        Public sUUk As String
        Public sBI As String
        Public sP As String
    End Structure

    ''' <summary>
    ''' A range given by nFrom and nTo, stored as Long.
    ''' </summary>
    Friend Structure Polarities
        Public nFrom As Long
        Public nTo As Long
    End Structure

    Structure RemData
        Public RxNo As Integer
        Public Abbrev As String
    End Structure

    Structure RemSrchRemedy
        Friend Abbr As String
        Friend iRemNo As Integer
    End Structure

    Structure RemedyList
        Public ID As Integer
        Public sRem As String
    End Structure

    Structure RepData
        Public Bookcode As Integer
        Public ChapterCode As Integer
        Public BSDO As Integer
    End Structure

    Structure RepNotes
        Public nRubNumber As Long
        Public sNotes As String
    End Structure

    ''' <summary>
    ''' A remedy hyperlink with its vertical position and height.
    ''' </summary>
    Structure RxHyperLink
        Friend Y As Integer
        Public H As Integer
        Friend sLongname As String
        Friend sCommonname As String
        Friend nCodeNo As Integer
        Friend sAbb As String
        Friend nClassType As Integer
    End Structure

    ''' <summary>
    ''' A word location given as book, chapter, and further numeric coordinates, plus the word
    ''' itself.
    ''' </summary>
    Friend Structure SLU
        Public nBk As Integer
        Public nCh As Integer
        Public nSc As Integer
        Public nPar As Integer
        Public nSn As Integer
        Public nW As Integer
        Public sWord As String
        Public nUserAdd As Integer
    End Structure

    ''' <summary>
    ''' Remembers a list selection and its scroll position so both can be restored together.
    ''' </summary>
    Structure ScrollMarker
        Friend Listindex As Integer
        Friend ScrollPosn As Integer
    End Structure

    Friend Structure VElem
        Public s As String
        Public r As RectangleF
    End Structure

    Structure XRefData
        Friend nChapter As Integer
        Friend nSymRef As Long
        Friend nRefNo As Integer
        Friend nRecNo As Integer
        Friend nEntries As Integer
    End Structure

    Structure XRefList
        Public sName As String
        Public rPosn As RectangleF
        Public nIndex As Integer
        Public nCount As Integer
        Public lOrdref As Long
    End Structure

    ''' <summary>
    ''' Form references without New stay Nothing until assigned elsewhere. Those declared with New
    ''' are constructed when the module is first touched.
    ''' </summary>
    Friend fDRAVIRIO As FrmDRAVIRIOMain
    Friend fClip As FrmClip
    Friend fSrch As FrmSearch
    Friend fRmSrch As FrmRemSrch
    Friend fPr As FrmProgress
    Friend frsd As FrmRSDisp
    Friend fStrSrch As New FrmStrSrch
    Friend fSpl As New frmSplash
    Friend fFind As New FrmFind
    ''' <summary>
    ''' VB Collection objects, which are 1-based and keyed, holding open form instances by kind.
    ''' </summary>
    Friend cClipForm As New Collection
    Friend cRepertForm As New Collection
    Friend cRepAnForm As New Collection
    Friend cChartForm As New Collection
    Friend fFont As New System.Drawing.Font("Tahoma", 10)
    Friend aBookCovers As New ArrayList
    ''' <summary>
    ''' Index 0 to 9, ten clipboards, matching the first dimension of fntClipCol and fntClipStd.
    ''' </summary>
    Friend gaCBSet(9) As ClipBoardSettings
    Friend sTempFile As String = "VisionSave.tmp"
    Friend fntClipCol(9) As System.Drawing.Color
    Friend fntCol(14) As System.Drawing.Color
    Friend fntPane(6) As System.Drawing.Color
    Friend fntStd(22) As MyFont
    ''' <summary>
    ''' Ten clipboards by four font slots each.
    ''' </summary>
    Friend fntClipStd(9, 3) As MyFont
    Friend sHarry As String = "PLACEHOLDER_KEY"
    Friend bBr As SolidBrush
    Friend nStyle As FontStyle
    Friend cBackColorLeft As System.Drawing.Color
    Friend cBackColorRight As System.Drawing.Color
    Friend cForeColorLeft As System.Drawing.Color
    Friend cForeColorRight As System.Drawing.Color
    Friend colWiz(3) As System.Drawing.Color
    ''' <summary>
    ''' Win32 call declared with Declare, which marshals strings as ANSI by default. It is used with
    ''' Flags and HWND_TOPMOST below.
    ''' </summary>
    Friend Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' The empty body is never run; the runtime binds the call to the Cdecl export in the native
    ''' library. Booleans marshal as 4-byte Win32 BOOL and strings as ANSI by default.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="SearchIndex", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SearchIndex(ByVal path As String, ByVal searchstring As String, ByVal bSameSect As Boolean, ByVal bSamePara As Boolean, ByVal bSameSent As Boolean, ByVal nWordDist As Integer) As Integer
    End Function

    ''' <summary>
    ''' Same signature as SearchIndex, bound to a separate export.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="SearchIndexRemoveDuplicates", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SearchIndexRemoveDuplicates(ByVal path As String, ByVal searchstring As String, ByVal bSameSect As Boolean, ByVal bSamePara As Boolean, ByVal bSameSent As Boolean, ByVal nWordDist As Integer) As Integer
    End Function

    ''' <summary>
    ''' Reads the native library's own error value after a search call.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="GetLastSearchError", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetLastSearchError() As Integer
    End Function

    ''' <summary>
    ''' Takes no path, so it searches whatever index the native side already holds in memory.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="SearchIndexMem", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SearchIndexMem(ByVal searchstring As String, ByVal bSameSect As Boolean, ByVal bSamePara As Boolean, ByVal bSameSent As Boolean, ByVal nWordDist As Integer) As Integer
    End Function

    ''' <summary>
    ''' Takes a search string and returns an integer from the native side.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="GetIndexFiles", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetIndexFiles(ByVal sSearchstring As String) As Integer
    End Function

    ''' <summary>
    ''' Selects an index by number on the native side and reports success as a Boolean.
    ''' </summary>
    <DllImport("IndexSearch.dll", EntryPoint:="SetCurrentIndexFile", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SetCurrentIndexFile(ByVal nIndex As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Source path, destination path and a hits string are passed as ANSI strings. A False return
    ''' is paired with GetLastErrorCode for details.
    ''' </summary>
    <DllImport("BookDecrypt.dll", EntryPoint:="DecryptMulti", CallingConvention:=CallingConvention.Cdecl)>
    Public Function DecryptMulti(ByVal sSource As String, ByVal sDest As String, ByVal sHits As String) As Boolean
    End Function

    ''' <summary>
    ''' Error value from the decryption library, separate from the search libraries' error
    ''' functions.
    ''' </summary>
    <DllImport("BookDecrypt.dll", EntryPoint:="GetLastErrorCode", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetLastErrorCode() As Integer
    End Function

    ''' <summary>
    ''' Each of these two error readers binds to a different native library, so each reports only
    ''' that library's errors.
    ''' </summary>
    <DllImport("IndexSearch2DLL.dll", EntryPoint:="AthGetLastSearchError", CallingConvention:=CallingConvention.Cdecl)>
    Public Function AthGetLastSearchError() As Integer
    End Function

    <DllImport("IndexSearch32DLL.dll", EntryPoint:="AthGetLastSearchError32", CallingConvention:=CallingConvention.Cdecl)>
    Public Function AthGetLastSearchError32() As Integer
    End Function

    ''' <summary>
    ''' SWP_NOMOVE (2) and SWP_NOSIZE (1) are the Win32 SetWindowPos flags. Flags combines them to
    ''' 3, so only the window's Z-order changes.
    ''' </summary>
    Friend Const SWP_NOMOVE As Integer = 2
    Friend Const SWP_NOSIZE As Integer = 1
    Friend Const Flags As Integer = SWP_NOMOVE Or SWP_NOSIZE
    ''' <summary>
    ''' Win32 HWND_TOPMOST: passed as hWndInsertAfter, it keeps the window above non-topmost
    ''' windows.
    ''' </summary>
    Friend Const HWND_TOPMOST As Integer = -1
    Friend MyFile As String = ""
    Friend bVersion2 As Boolean
    Friend nWeight As Integer
    Friend nTxtHt As Single
    Friend asAuthEx As New ArrayList
    Friend fntInsight As MyFont
    Friend bnRubNum As Boolean
    Friend ClipRem() As Drug 'list of remedies for clipboard display
    Friend lngPos() As RxHyperLink
    Friend lngPosMM As Integer
    Friend lngPosMMSrch As Integer
    Friend sToolTips(19) As String
    Friend nPosMM As Integer
    Friend g_asBook As New List(Of MyNoteBook)
    Friend arrRLink As New ArrayList
    Friend arrHyp As New ArrayList
    Friend picLines As Integer
    Friend asRepBook As New ArrayList
    Friend asMMBook As New ArrayList
    Friend asMMSrchBook As New ArrayList
    Friend asRepExcl As New ArrayList
    Friend asMMExcl As New ArrayList
    Friend asMMSrchExcl As New ArrayList
    Friend nodeloading As Boolean = False
    Friend sOpenFileList As ArrayList = New ArrayList
    Friend gnMMClassType As New ArrayList
    Friend gnMMModernType As New ArrayList
    Friend gnMMExtra As New ArrayList
    Friend gsM As New ArrayList
    Friend gsRUG As New ArrayList
    Friend gsRUE As New ArrayList
    Friend gsRepType As New ArrayList
    Friend gsMMType As New ArrayList
    ''' <summary>
    ''' Nine slots, indexes 0 to 8.
    ''' </summary>
    Friend gnMMOptPack(8) As Integer
    Friend booCompressRubric As Boolean
    Friend booCompressRubHigh As Boolean
    Friend nDisplay As Integer
    Friend colCylinder As System.Drawing.Color
    Friend SaveFileName As String

    Friend SaveDir As String
    Friend TempSaveDir As String
    ''' <summary>
    ''' Four saved positions, indexes 0 to 3.
    ''' </summary>
    Friend oldHyperC(3) As OldHLink
    Friend asRxCompare As New ArrayList
    Friend sAppPath As String
    Friend sAppHelpFile As String
    Friend sDataBaseFolder As String
    Friend vScale As Single
    ''' <summary>
    ''' In VB, several names before one As share that type, so both of these are String.
    ''' </summary>
    Friend lpReturnstring, lpFileName As String
    ''' <summary>
    ''' All three are Integer.
    ''' </summary>
    Friend nSize, valid, nlpDefault As Integer
    Friend lpString As String
    Friend strSearchstring As String
    Friend booPointer As Boolean

    Friend nTabCtlIndex As Integer
    Friend srchIndex As Integer
    Friend Remedy As ArrayList
    Friend recRemedy() As Drug
    Friend recSymptom() As Symptom

    Friend aCombinedSymp() As Symptom
    ''' <summary>
    ''' Two-dimensional arrays of rubrics and their clipboard entries, left Nothing until ReDim
    ''' elsewhere.
    ''' </summary>
    Friend ClipSymp(,) As Symptom
    Friend DelClipSymp(,) As Symptom
    Friend ClipData(,) As ClipItem
    Friend aCombinedData() As ClipItem
    Friend DelClipdata(,) As ClipItem

    Friend bPosnSearch As Boolean
    ''' <summary>
    ''' Holds a TreeNode reference, so copies of the structure point at the same node.
    ''' </summary>
    Structure OldHLink
        Public pos As TreeNode
        Public sText As String
        Public topMarker As Integer
        Public rubMarker As Integer
    End Structure

    Friend LoadRecSymptom() As Symptom
    Friend cBackCol As System.Drawing.Color
    Friend g_bWeighting As Boolean
    ''' <summary>
    ''' All three are Integer.
    ''' </summary>
    Friend intFirst As Integer, intLast As Integer, intFinal As Integer

    Friend intPage() As Integer
    Friend pgeMarker As Integer
    Friend rMainForm As RectangleF
    Friend rMainFormState As Integer
    Friend DeskTopRct As Rectangle

    ''' <summary>
    ''' bRepStem and bRepWW share the As Boolean after bRepWW, so all four fields are Boolean.
    ''' </summary>
    Friend bRepStem, bRepWW As Boolean, bRepFC As Boolean, bRepStemMM As Boolean
    Friend arrRemedy() As Hyper
    Friend dirty1 As Boolean
    Friend dirty2 As Boolean

    Friend g_booWizard As Boolean
    Friend nLoadedChapter As Integer
    Friend nTreeFont As Single

    Friend IntPicSnd As Int16
    Friend sRemed As String
    Friend sRememberRep As String
    Friend bRpMMFilter As Boolean
    Friend nSearch As Integer
    Friend bRememberRep As Boolean
    Friend bShowAuthors As Boolean
    Friend bRepOrder As Boolean, bMMOrder As Boolean, bMMSrchOrder As Boolean
    Friend bShowGrades As Boolean
    Friend bShowBkCb As Boolean
    Friend bShowBkRep As Boolean
    Friend bShowChapCb As Boolean
    Friend bShowChapRep As Boolean
    Friend bShowChapRxComp As Boolean
    Friend bShowBkRxComp As Boolean
    Friend bShowRemCount As Boolean
    Friend bShowRemCountClip As Boolean
    Friend bShowRemCountRep As Boolean
    Friend bCasesVisits As Boolean
    Friend bCVLink As Boolean
    Friend ptStrSrchPosn As PointF, ptStrSrchSize As Size
    ''' <summary>
    ''' Both are Integer.
    ''' </summary>
    Friend nCntGenerals, nCntFamilies As Integer
    Friend tXRefData() As XRefData
    Friend aXRefPtr() As Integer
    Friend nLoadedBook As Integer
    Friend asList() As XRefList

    Friend gbPrinter As Boolean
    Friend mseX As Single, mseY As Single
    Friend NewHyperC As OldHLink
    Friend bShowRubricGridLines As Boolean
    Friend bShowRxCompGridLines As Boolean
    Friend bRepChartMaximised As Boolean
    Friend bRemChartMaximised As Boolean

    Friend bEqualisation As Boolean

    Friend sMMFilter As String
    Friend sSSRibbonFilter As String

    Friend booRestart As Boolean
    Friend nDeBugCtr As Integer
    Friend bFull As Boolean
    Friend nIndentFactor As Integer
    Friend sOpenFile As String
    Friend nLogNum As Integer
    Friend bOpenFile As Boolean
    Friend bLog As Boolean
    Friend boo3D As Boolean
    Friend g_intCones As Integer
    ''' <summary>
    ''' Two-dimensional sort buffers, Nothing until dimensioned.
    ''' </summary>
    Friend tmpasSort(,) As Integer
    Friend tmpRepSort(,) As String

    Friend nLineHt As Single
    Friend nRemHt As Single
    Friend nFntCorrn As Single
    Friend nRemWid As Integer
    Friend intFam(,) As Integer

    Friend asFreq(,) As String
    Friend asMiasm(,) As String
    Friend asFamily(,) As String
    Friend asState(,) As String
    Friend asClass(,) As ClassArray
    Friend asGeneral(,) As String

    Friend asPer() As PerData

    Friend g_sngExpWt As Single
    Friend g_sngExpSRP As Single
    Friend g_sngExpSmall As Single
    Friend g_sngExpSig As Single
    Friend g_sngExpCaus As Single
    Friend g_sngExpElim As Single
    Friend g_sngFactorWt As Single
    Friend g_sngFactorSRP As Single
    Friend g_sngFactorSRP2 As Single
    Friend g_sngFactorSmall As Single
    Friend g_sngFactorSig As Single
    Friend g_sngFactorCaus As Single
    Friend g_sngFactorElim As Single
    Friend g_sngSizeFrequent As Single
    Friend g_sngSizeInfrequent As Single
    Friend g_sngSizePolychrest As Single
    Friend g_sngSizeSmall As Single
    Friend g_sngSizeTiny As Single

    Friend asRepList() As XRefList
    Friend asRepXRefData() As XRefData
    Friend nLangNum As Integer
    Friend asLang() As String
    ''' <summary>
    ''' All three names are String, as are all of those on the next line.
    ''' </summary>
    Friend sClassText, sChapterName, sDescription As String
    Friend sFamilyText, sFamilyName, sSensation, sGeneralsText As String
    Friend sPeriodDesc As String
    ''' <summary>
    ''' Both are String.
    ''' </summary>
    Friend sSubClass1Name, sSubClass2Name As String
    Friend fntWizSize As Single

    Friend gsKeywords As String
    Friend bLoadMMIndex As Boolean
    Friend bAutoRepert As Boolean
    Friend nRSDCombo1 As Integer
    Friend nRSDCombo2 As Integer
    Friend g_aRSSymp() As Symptom
    Friend g_aRSRemList() As RemSrchRemedy
    Friend g_aRSRem(,) As Drug
    Friend rsRemedy() As Drug
    Friend g_RSItem() As ClipItem
    Friend asRemSort(,) As Integer
    Friend RepRemSort(,) As String
    Friend nRemSCount As Integer
    Friend sStateTypeText As String
    Friend sMiasmTypeText As String
    Friend sSizeTypeText As String

    ''' <summary>
    ''' Both pairs on these two lines are Integer.
    ''' </summary>
    Friend nFileCount, nFileCount2 As Integer
    Friend LastA, LastB As Integer
    Friend achap As List(Of String)
    Friend alClipData() As ClipItem
    Friend lClipSymp() As Symptom
    Friend lClipRem() As Drug
    Friend asFList() As String
    Friend bShowNoRem As Boolean
    Friend bSrchShowRem As Boolean
    Friend bMMShow As Boolean
    Friend bSyn As Boolean, bSynMM As Boolean
    Friend ddObject As System.Windows.Forms.Control
    Friend bStrSrchVisible As Boolean
    Friend SrchSympStore() As Symptom
    Friend SrchSymp() As Symptom
    Friend SrchRem() As Drug
    Friend acConnections() As Connection
    Friend bShowMMRemedy As Boolean
    Friend bShowUnclassed As Boolean
    Friend nRepColumns As Integer
    Friend nRepSrchColumns As Integer
    Friend nDrawColumn As Integer
    Friend nColumnOffset As Single
    Friend sSound, sMovie, sPicture As String
    Friend bCheckForUpdates As Boolean
    Friend sAddedIndex As String
    Friend sDravirioVersion As String
    Friend nCustomColour() As Integer
    Friend bCumulative As Boolean
    Friend nXRRub As Long

    Friend bReformatRTF As Boolean

    Friend dvChapter As DataView
    Friend bRepSearchByAll As Boolean
    Friend bRepSearchByAllPlainView As Boolean
    Friend bSuppressRubNoRemSrchByAll As Boolean
    ''' <summary>
    ''' All three share the Encoding type and are Nothing until assigned.
    ''' </summary>
    Friend fEnc, fEncA, fEncU As System.Text.Encoding
    Friend ptBackupRestoreSize As Size
    Friend dsRem As DataSet
    Friend bStrSrchNoRem As Boolean
    Friend nCaraBlock As Integer
    Friend nRxCaraBlock As Integer
    Friend szCaraBlock As SizeF
    Friend szRxCaraBlock As SizeF
    Friend aHD As ArrayList

    Friend dvAuth As DataView
    Friend dvPub As DataView
    Friend bRemOrder As Boolean
    Friend aAuth() As Integer
    Friend bNewCombined As Boolean
    Friend bStartCR As Boolean
    Friend bTranslate As Boolean
    Friend fRepAnFont As MyFont
    Friend fRepMAFont As MyFont
    Friend cCBHighLight As System.Drawing.Color

    ''' <summary>
    ''' CBRubs is declared below this line; order inside a module does not affect visibility.
    ''' </summary>
    Friend anRubrictoClip As New List(Of CBRubs)

    Structure CBRubs
        Friend lOrdref As Long
        Friend nAdd As Integer
    End Structure

    Friend sSee As String, sCompare As String
    Friend aPol() As Polarities
    Friend bListViewImage As Boolean
    Friend nListviewState As Integer
    Friend aNRDList As ArrayList

    Friend IsLimeActivated As Boolean

    Friend sBuyLink As String
    Friend sFAQLink As String
    Friend sManualLink As String
    Friend sMoreInfoLink As String
    Friend sNotesLink As String
    Friend sVidsTutsLink As String

    Friend GetPKey As String
    Friend ta As TurboActivate
    Friend CTChosenColourTheme As ColourTheme
    Friend MyColourThemes As List(Of ColourTheme)

    Friend fFTX As FrmTxtView
    ''' <summary>
    ''' Both flags start False until they are set elsewhere.
    ''' </summary>
    Friend bIstrial As Boolean = False, bExpired As Boolean = False
    Friend LCopyRubrics As List(Of Symptom)
    Friend LCopyClipItem As List(Of ClipItem)
    Friend nMMAlignment As Integer
    Friend lstTreeRem As List(Of String)
    Friend bIsQRep As Boolean
    Friend bShowSearchWords As Boolean = True

    Friend bCheckTA As Boolean = False
    Friend RefSort As New ArrayList
    Friend aAthIndex As New ArrayList
    Friend aMMIndex As New ArrayList
    Friend aCross As New List(Of String)
    Friend srchLookup As New ArrayList
    Friend anThemeChap As New ArrayList
    Friend aConnWords As New ArrayList
    ''' <summary>
    ''' Six markers, indexes 0 to 5.
    ''' </summary>
    Friend VscrValue(5) As ScrollMarker
    Friend arrRep As New ArrayList
    Friend asLocValue As New ArrayList
    ''' <summary>
    ''' Six rows by five columns.
    ''' </summary>
    Friend aData(5, 4) As String
    Friend lColFList As New Collection
    Friend aDelSympList As New ArrayList
    Friend aDelDataList As New ArrayList
    Friend nPicClipHt As Integer = 58
    Friend colChartColour As New Collection
    Friend nRecordLength As Integer = 286
    Friend sRepSearchString As New List(Of String)
    Friend sMMSearchString As String = ""
    Friend bShowXRefonMouseOver As Boolean = False
    Friend bRTBEdit As Boolean = False
    Friend bSuppressForward As Boolean = False
    Friend bSuppressRubNoRem As Boolean = False
    Friend nSrchRemCount As Integer = 2
    Friend nRxCompCount As Integer = 2
    Friend nUCRemWidth As Single = 0
    Friend alRem As New ArrayList
    Friend bNoNoiseSearch As Boolean = False
    Friend bAutoCombine As Boolean = False
    Friend bDoNotShowAgain As Boolean = False
    Friend RemedyFileSize As Integer = 8
    Friend bShowRxPopUp As Boolean = False
    Friend ValidChars As New ArrayList
    Friend fCase As New FrmCVMain
    ''' <summary>
    ''' Scale factors default to 1 until set from the screen.
    ''' </summary>
    Friend nDPIx As Single = 1
    Friend nDPIy As Single = 1
    Friend sRelExt As String = "rel"
    Friend sKeyExt As String = "key"
    Friend sKingExt As String = "htm"
    Friend nKeyNotes As Integer = 0
    Friend bColourPrinter As Boolean = True
    Friend aTempList As New ArrayList
    Friend aRNList As New ArrayList
    Friend bChangedClipboards As Boolean = False
    Friend nMMSrchMethod As Integer = 1
    Friend sFindWord As String = ""

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere attach to these objects' events.
    ''' </summary>
    Friend WithEvents OledbConnection1 As OleDbConnection
    Friend WithEvents OledbCommand1 As OleDbCommand
    Friend WithEvents OledbDataAdapter1 As OleDbDataAdapter

    ''' <summary>
    ''' A second, separate connection, command and adapter set, declared without WithEvents.
    ''' </summary>
    Friend oledbSettings As OleDbConnection
    Friend oledbcmdSettings As OleDbCommand
    Friend oledbadpSettings As OleDbDataAdapter
    Friend LDefCB As New List(Of Integer)
    Friend lstLocations As List(Of Integer)
End Module
