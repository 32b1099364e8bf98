Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Orders ListViewItems by the text of one subitem column; SortColumn must be a subitem index
''' present in both items.
''' </summary>
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    Private ColumnToSort As Int32
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        'Initialise the column to '0'.
        ColumnToSort = 0

        'Initialise the sort order to 'none'
        OrderOfSort = SortOrder.None

        'Initialise the CaseInsensitiveComparer object
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compareResult As Integer

        ' Cast the objects to be compared to ListViewItem objects
        Dim listViewX As ListViewItem = CType(x, ListViewItem)
        Dim listViewY As ListViewItem = CType(y, ListViewItem)

        Select Case ColumnToSort
            Case 0
                ' Column 0 is compared as integers so "10" sorts after "9"; its text in every item
                ' must convert with CInt, otherwise the cast throws.
                compareResult = ObjectCompare.Compare(CInt(listViewX.SubItems(ColumnToSort).Text), CInt(listViewY.SubItems(ColumnToSort).Text))
            Case Else
                ' Other columns compare as text, ignoring case.
                compareResult = ObjectCompare.Compare(listViewX.SubItems(ColumnToSort).Text, listViewY.SubItems(ColumnToSort).Text)
        End Select
        ' With SortOrder.None every pair compares equal, so no column order is imposed.
        If (OrderOfSort = SortOrder.Ascending) Then
            ' Return the result of the comparison
            Return compareResult
        ElseIf (OrderOfSort = SortOrder.Descending) Then
            ' Return the negative of the comparison
            Return (-compareResult)
        Else
            ' Return '0' to indicate that they are equal
            Return 0
        End If
    End Function


    Property SortColumn() As Int32
        Set(ByVal Value As Int32)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

End Class
