' Orders FrmRepAnalyse.SortData entries through six IComparer classes that can be handed to any
' sort taking the non-generic interface. Each comparer ranks one numeric key from highest to
' lowest by negating CompareTo. When the keys are equal, it falls back to sname in ascending
' order, so rows with equal scores come out alphabetically. TotalRComparer checks nTotR, then
' nTot, before the name. Each Compare casts both arguments to SortData, so an object of another
' type raises an InvalidCastException.
Imports C1.C1Zip

Public Class TotalComparer
    Implements IComparer

    ' Sort data   Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare
        Dim a As FrmRepAnalyse.SortData
        Dim b As FrmRepAnalyse.SortData

        a = CType(x, FrmRepAnalyse.SortData)
        b = CType(y, FrmRepAnalyse.SortData)
        ' Breaking ties on the name gives equal totals a fixed order instead of leaving it to an
        ' unstable sort such as Array.Sort.
        If (a.nTot = b.nTot) Then
            Return a.sname.CompareTo(b.sname)
        Else
            ' Negation makes the order descending: with nTot 5 for x and 3 for y, CompareTo gives
            ' 1, negated to -1, so x sorts first.
            Return -a.nTot.CompareTo(b.nTot)
        End If
    End Function

End Class
Public Class TotalRComparer
    Implements IComparer

    ' Sort data   Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare
        ' Sort total based on finished tests then total tests then name
        ' within same type of test
        Dim a As Single
        Dim b As Single
        Dim c As Single
        Dim d As Single

        a = CType(x, FrmRepAnalyse.SortData).nTotR
        b = CType(y, FrmRepAnalyse.SortData).nTotR
        c = CType(x, FrmRepAnalyse.SortData).nTot
        d = CType(y, FrmRepAnalyse.SortData).nTot
        ' A tie on nTotR moves the decision to nTot, and only a tie on both reaches sname.
        If (a = b) Then
            If (c = d) Then
                Return CType(x, FrmRepAnalyse.SortData).sname.CompareTo(CType(y, FrmRepAnalyse.SortData).sname)
            Else
                ' With equal nTotR, nTot 4 for x and 7 for y gives CompareTo -1, negated to 1, so
                ' y with the larger total sorts first.
                Return -c.CompareTo(d)
            End If
        Else
            Return -a.CompareTo(b)
        End If
    End Function

End Class
Public Class WeightComparer
    Implements IComparer

    ' Sort weight   Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare

        Dim a As FrmRepAnalyse.SortData
        Dim b As FrmRepAnalyse.SortData

        a = CType(x, FrmRepAnalyse.SortData)
        b = CType(y, FrmRepAnalyse.SortData)
        ' Follows the same rule as TotalComparer on nWeight: descending key, with sname breaking
        ' ties.
        If (a.nWeight = b.nWeight) Then
            Return a.sname.CompareTo(b.sname)
        Else
            Return -a.nWeight.CompareTo(b.nWeight)
        End If
    End Function

End Class
Public Class IncidenceComparer
    Implements IComparer

    ' Sort Incidence  Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare
        Dim a As FrmRepAnalyse.SortData
        Dim b As FrmRepAnalyse.SortData

        a = CType(x, FrmRepAnalyse.SortData)
        b = CType(y, FrmRepAnalyse.SortData)
        ' Equal incidence values fall back to ascending name order.
        If (a.nIncidence = b.nIncidence) Then
            Return a.sname.CompareTo(b.sname)
        Else
            Return -a.nIncidence.CompareTo(b.nIncidence)
        End If
    End Function

End Class
Public Class ExpertComparer
    Implements IComparer

    ' Sort expert   Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare

        Dim a As FrmRepAnalyse.SortData
        Dim b As FrmRepAnalyse.SortData

        a = CType(x, FrmRepAnalyse.SortData)
        b = CType(y, FrmRepAnalyse.SortData)
        ' Equal nExpert values fall back to ascending name order.
        If (a.nExpert = b.nExpert) Then
            Return a.sname.CompareTo(b.sname)
        Else
            Return -a.nExpert.CompareTo(b.nExpert)
        End If
    End Function

End Class
Public Class ElimComparer
    Implements IComparer

    ' Sort elimination   Ascending/decending
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements System.Collections.IComparer.Compare

        Dim a As FrmRepAnalyse.SortData
        Dim b As FrmRepAnalyse.SortData

        a = CType(x, FrmRepAnalyse.SortData)
        b = CType(y, FrmRepAnalyse.SortData)
        ' Equal nElim values fall back to ascending name order, and unequal ones sort largest
        ' first through the negation below.
        If (a.nElim = b.nElim) Then
            Return a.sname.CompareTo(b.sname)
        Else
            Return -a.nElim.CompareTo(b.nElim)
        End If
    End Function

End Class
