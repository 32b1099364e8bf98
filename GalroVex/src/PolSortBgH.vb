' Orders FrmRepert.ArraySorter items by bContra ascending, then larger Val0, then larger Val3,
' then sAbb ascending, putting Val0 ahead of Val3.
Option Strict On

Friend Class PolSortBgH
    'polarite bg handicap  equation
    Implements IComparer
    Friend Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim L1 As FrmRepert.ArraySorter = CType(x, FrmRepert.ArraySorter)
        Dim L2 As FrmRepert.ArraySorter = CType(y, FrmRepert.ArraySorter)


        If L2.bContra.CompareTo(L1.bContra) <> 0 Then
            ' Only this key compares L1 against L2, so bContra sorts ascending while the rest
            ' descend.
            Return L1.bContra.CompareTo(L2.bContra)
        ElseIf L2.Val0.CompareTo(L1.Val0) <> 0 Then
            Return L2.Val0 - L1.Val0
        ElseIf L2.Val3.CompareTo(L1.Val3) <> 0 Then
            Return L2.Val3 - L1.Val3
        Else
            Return String.Compare(L1.sAbb, L2.sAbb)
        End If

    End Function
End Class
