''' <summary>
''' Orders two items by the string in each one's first element, using String.CompareTo.
''' </summary>
Class LComparer
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xx As String = x(0)
        Dim yy As String = y(0)
        Compare = xx.CompareTo(yy)
    End Function
End Class
