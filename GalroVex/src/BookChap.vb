''' <summary>
''' Holds three small data types: a named tree node that counts as a group once it has children, a
''' positional search hit ordered by book, chapter and section, and a titled colour list with named
''' slot numbers. BookChap nodes link down through Chapters and up through both a parent name and a
''' direct parent reference, and the four-argument constructor sets both of those together.
''' SearchValue's interface CompareTo lets a list of hits be sorted, while its two-argument overload
''' tests whether one word sits a given distance from another at the same place. ColourTheme builds
''' its own list from the colours it is given, so later additions to the caller's list do not reach
''' the theme.
''' </summary>
Public Class BookChap
    Public Chapters As List(Of BookChap) = New List(Of BookChap)
    Friend Property Name As String = ""
    Friend Property SParent As String = ""
    Friend bcParent As BookChap
    Friend Property ChapCode As Integer = 0
    Friend RD As modDeclare.RepData
    Friend MD As modDeclare.MMData
    Friend Tag As Object
    Friend Forecolour As Color
    ''' <summary>
    ''' A node with an empty Chapters list reports False, so a node becomes a group only after a
    ''' child is added to its list.
    ''' </summary>
    Friend ReadOnly Property IsProductGroup As Boolean
        Get
            Return (Me.Chapters.Count > 0)
        End Get
    End Property
    ''' <summary>
    ''' Leaves every field at its initializer: an empty child list, empty Name and SParent, ChapCode
    ''' 0, and no parent reference.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal sName As String, ByVal nBook As Integer)
        Name = sName
        ChapCode = nBook
        Chapters = New List(Of BookChap)
    End Sub
    ''' <summary>
    ''' The new node records its parent but is not added to bc.Chapters here, so the caller must add
    ''' it to that list for the parent to report IsProductGroup.
    ''' </summary>
    Public Sub New(ByVal sName As String, ByVal nChap As Integer, ByVal bcName As String, ByVal bc As BookChap)
        Name = sName
        ChapCode = nChap
        Chapters = New List(Of BookChap)
        SParent = bcName
        bcParent = bc
    End Sub

End Class


Class SearchValue
    Implements System.IComparable(Of SearchValue)

    Private _book As Integer
    Private _chapter As Integer
    Private _section As Integer
    Private _para As Integer
    Private _sent As Integer
    Private _word As Integer
    Private _addition As Integer
    Private _add As Boolean
    Private _sword As String
    Public Property NBook As Integer
        Get
            Return _book
        End Get
        Set(ByVal Value As Integer)
            _book = Value
        End Set
    End Property
    Public Property NChapter As Integer
        Get
            Return _chapter
        End Get
        Set(ByVal Value As Integer)
            _chapter = Value
        End Set
    End Property
    Public Property NSection As Integer
        Get
            Return _section
        End Get
        Set(ByVal Value As Integer)
            _section = Value
        End Set
    End Property
    Public Property NPara As Integer
        Get
            Return _para
        End Get
        Set(ByVal Value As Integer)
            _para = Value
        End Set
    End Property
    Public Property NSentence As Integer
        Get
            Return _sent
        End Get
        Set(ByVal Value As Integer)
            _sent = Value
        End Set
    End Property
    Public Property NWord As Integer
        Get
            Return _word
        End Get
        Set(ByVal Value As Integer)
            _word = Value
        End Set
    End Property
    Public Property NAddition As Integer
        Get
            Return _addition
        End Get
        Set(ByVal Value As Integer)
            _addition = Value
        End Set
    End Property
    Public Property BAdd As Boolean
        Get
            Return _add
        End Get
        Set(ByVal Value As Boolean)
            _add = Value
        End Set
    End Property
    Public Property SWord As String
        Get
            Return _sword
        End Get
        Set(ByVal Value As String)
            _sword = Value
        End Set
    End Property

    ''' <summary>
    ''' NPara, NSentence, NWord and NAddition stay 0 and BAdd stays False with this constructor, so
    ''' hits built this way differ only by book, chapter, section and text.
    ''' </summary>
    Friend Sub New(ByVal bk As Integer, ByVal ch As Integer, ByVal ru As Integer, ByVal wd As String)
        Me._book = bk
        Me._chapter = ch
        Me._section = ru
        Me._sword = wd
    End Sub
    Friend Sub New(ByVal bk As Integer, ByVal ch As Integer, ByVal ru As Integer, ByVal wd As String, ByVal bAdd As Boolean, ByVal nAddn As Integer)
        Me._book = bk
        Me._chapter = ch
        Me._section = ru
        Me._sword = wd
        Me._add = bAdd
        Me._addition = nAddn

    End Sub
    Friend Sub New(ByVal nbk As Integer, ByVal nch As Integer, ByVal nsc As Integer, ByVal npa As Integer, ByVal nsn As Integer, ByVal nwd As Integer, ByVal wd As String)
        Me._book = nbk
        Me._chapter = nch
        Me._section = nsc
        Me._para = npa
        Me._sent = nsn
        Me._word = nwd
        Me._sword = wd
    End Sub
    ''' <summary>
    ''' Ordering stops at section, so two hits in the same section compare equal whatever their
    ''' paragraph, sentence or word. For example, (book 1, chapter 2, section 5) against (1, 3, 1)
    ''' reaches the chapter test and returns a negative value.
    ''' </summary>
    Public Function CompareTo(ByVal other As SearchValue) As Integer _
        Implements IComparable(Of SearchValue).CompareTo
        If NBook = other.NBook Then
            If NChapter = other.NChapter Then
                Return NSection.CompareTo(other.NSection)
            Else
                Return NChapter.CompareTo(other.NChapter)
            End If
        Else
            Return NBook.CompareTo(other.NBook)
        End If
    End Function
    ''' <summary>
    ''' Returns 0 only when book, chapter, section, paragraph and sentence all match and this word
    ''' number equals the other's minus nDiff. For example, NWord 4 against other NWord 6 with nDiff
    ''' 2 compares 4 with 4 and gives 0. Any mismatch above word level returns the fixed -4 instead
    ''' of an ordering.
    ''' </summary>
    Public Function CompareTo(ByVal other As SearchValue, ByVal nDiff As Integer) As Integer
        If NBook = other.NBook Then
            If NChapter = other.NChapter Then
                If NSection = other.NSection Then
                    If NPara = other.NPara Then
                        If NSentence = other.NSentence Then
                            Return NWord.CompareTo(other.NWord - nDiff)
                        Else
                            Return -4
                        End If
                    Else
                        Return -4
                    End If
                Else
                    Return -4
                End If
            Else
                Return -4
            End If
        Else
            Return -4
        End If
    End Function
End Class
Public Class ColourTheme
    Private _Title As String
    Private _Colours As List(Of Color)
    ''' <summary>
    ''' Numbers the colour slots 0 to 11; read as positions in Colors, a theme needs twelve entries
    ''' before StatusText can be looked up.
    ''' </summary>
    Friend Const MainBackground = 0
    Friend Const MainText = 1
    Friend Const HighLight = 2
    Friend Const TreeBackground = 3
    Friend Const RepBackground = 4
    Friend Const MMBackground = 5
    Friend Const RemBackground = 6
    Friend Const DictBackground = 7
    Friend Const RepText = 8
    Friend Const MMText = 9
    Friend Const TabText = 10
    Friend Const StatusText = 11
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property
    Public Property Colors() As List(Of Color)
        Get
            Return _Colours
        End Get
        Set(ByVal Value As List(Of Color))
            _Colours = Value
        End Set
    End Property
    Public Sub New(ByVal Title As String, ByVal c As List(Of Color))
        Me.Title = Title
        Colors = New List(Of Color)
        ' Passing Nothing gives the theme an empty list rather than no list, so Colors is never
        ' Nothing right after construction.
        If Not IsNothing(c) Then Colors.AddRange(c.ToArray)
    End Sub
End Class
