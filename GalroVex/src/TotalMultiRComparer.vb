Option Strict Off
Option Explicit On

Imports OxyPlot
Imports OxyPlot.Series
Imports System.Math
Imports System


''' <summary>
''' Sorts SortDataA items by larger nTotR first, then larger nTot, then sname ascending.
''' </summary>
Class TotalMultiRComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As Single
        Dim b As Single
        Dim c As Single
        Dim d As Single
        ' Both arguments must be FrmRepMultiAn.SortDataA, or the casts throw.
        a = CType(x, FrmRepMultiAn.SortDataA).nTotR
        b = CType(y, FrmRepMultiAn.SortDataA).nTotR

        c = CType(x, FrmRepMultiAn.SortDataA).nTot
        d = CType(y, FrmRepMultiAn.SortDataA).nTot


        If a = b Then
            If c = d Then
                Return CType(x, FrmRepMultiAn.SortDataA).sname.CompareTo(CType(y, FrmRepMultiAn.SortDataA).sname)
            Else
                Return 0 - (c.CompareTo(d))
            End If
        Else
            ' Negating CompareTo makes the order descending. With nTotR 5 and 3, CompareTo gives
            ' 1, so -1 puts x first.
            Return 0 - (a.CompareTo(b))
        End If

    End Function 'IComparer.Compare

End Class
