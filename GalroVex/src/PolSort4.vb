' Orders FrmRepert.ArraySorter items for a sort: larger Val3 first, ties by larger Val0, then sAbb
' ascending.
Option Strict On

Friend Class PolSort4
    'polarite par date equation
    Implements IComparer
    Friend Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim L1 As FrmRepert.ArraySorter = CType(x, FrmRepert.ArraySorter)
        Dim L2 As FrmRepert.ArraySorter = CType(y, FrmRepert.ArraySorter)

        If L2.Val3.CompareTo(L1.Val3) <> 0 Then
            ' The subtraction's sign sets the order, e.g. Val3 of 5 against 8 returns 3, so the 8
            ' sorts first.
            Return L2.Val3 - L1.Val3
        ElseIf L2.Val0.CompareTo(L1.Val0) <> 0 Then
            Return L2.Val0 - L1.Val0
        Else
            Return String.Compare(L1.sAbb, L2.sAbb)
        End If

    End Function
End Class
