''' <summary>
''' Provides the IComparer pairs used to sort and binary-search the user remedy, user drug, author
''' and source-drug lists. Each Sorter compares two list elements, while the matching Finder
''' compares an element in x with a bare key in y. A list must therefore be sorted by the Sorter
''' before BinarySearch is run with the Finder on the same field. Keys are lower-cased names,
''' numeric IDs, or remedy codes reduced Mod 10000. UserDrugSorter also reads the shared Remedy list
''' so that it can order drugs by remedy name.
''' </summary>
Friend Class UserRemedyFinder
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString As String = DirectCast(x, modUser.UserRemedy).sAbb.ToLower

        ' y is the bare search string, not an element, and ToLower is resolved late-bound on it,
        ' so the key matches the lower-cased sAbb that UserRemedySorter orders by.
        Return CompareString.CompareTo(y.tolower)

    End Function

End Class
''' <summary>
''' Orders UserRemedy elements by abbreviation ignoring case, so "Acon" and "acon" compare equal.
''' </summary>
Friend Class UserRemedySorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString1 As String
        Dim CompareString2 As String
        CompareString1 = DirectCast(x, modUser.UserRemedy).sAbb.ToLower
        CompareString2 = DirectCast(y, modUser.UserRemedy).sAbb.ToLower

        Return CompareString1.CompareTo(CompareString2)

    End Function

End Class
Friend Class UserRemedyFindernum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        iCompare1 = DirectCast(x, modUser.UserRemedy).nRemNo
        iCompare2 = CInt(y)
        ' Only the sign of the result is used: nRemNo 7 against key 3 gives 4, which places the
        ' element after the key.
        Return (iCompare1 - iCompare2)
    End Function
End Class
Friend Class UserRemedySorternum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        iCompare1 = DirectCast(x, modUser.UserRemedy).nRemNo
        iCompare2 = DirectCast(y, modUser.UserRemedy).nRemNo
        Return (iCompare1 - iCompare2)
    End Function
End Class

Friend Class UserDrugFindernum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        ' Only the last four digits of iCodeRem are compared, so a code of 20345 gives 345 and
        ' matches key 345; a list searched with this finder must be sorted by UserDrugSorternum.
        iCompare1 = DirectCast(x, modUser.UserDrug).iCodeRem Mod 10000
        iCompare2 = CInt(y)
        Return (iCompare1 - iCompare2)

    End Function
End Class

Friend Class UserDrugSorternum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        iCompare1 = DirectCast(x, modUser.UserDrug).iCodeRem Mod 10000
        iCompare2 = DirectCast(y, modUser.UserDrug).iCodeRem Mod 10000
        Return (iCompare1 - iCompare2)

    End Function
End Class


''' <summary>
''' Orders drugs by the name of the remedy their code points to, not by the code itself.
''' </summary>
Friend Class UserDrugSorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString1 As String
        Dim CompareString2 As String

        CompareString1 = CStr(DirectCast(x, modUser.UserDrug).iCodeRem Mod 10000)
        CompareString2 = CStr(DirectCast(y, modUser.UserDrug).iCodeRem Mod 10000)

        ' Each code is looked up in the shared Remedy list, which must already be ordered the way
        ' RLFinder expects, so every comparison costs two binary searches.
        Dim f As New ClsCompare.RLFinder()
        Dim n As Integer = Remedy.BinarySearch(CompareString1, f)
        If n > -1 Then
            CompareString1 = DirectCast(Remedy(n), modDeclare.RemedyList).sRem
        Else
            ' A code with no Remedy entry becomes an empty string and therefore sorts before every
            ' named remedy.
            CompareString1 = ""
        End If

        n = Remedy.BinarySearch(CompareString2, f)
        If n > -1 Then
            CompareString2 = DirectCast(Remedy(n), modDeclare.RemedyList).sRem
        Else
            CompareString2 = ""
        End If

        Return CompareString1.CompareTo(CompareString2)

    End Function

End Class


Friend Class AuthorFinder
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString As String = DirectCast(x, modUser.UserAuthor).sName.ToLower

        Return CompareString.CompareTo(y.ToLower)

    End Function

End Class


Friend Class AuthorSorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString1 As String = DirectCast(x, modUser.UserAuthor).sName.ToLower
        Dim CompareString2 As String = DirectCast(y, modUser.UserAuthor).sName.ToLower

        Return CompareString1.CompareTo(CompareString2)

    End Function

End Class


Friend Class AuthorRxFinder
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString As String = CStr(DirectCast(x, modDeclare.Drug).iCodeSrc)

        ' The code is turned into a string and back to an integer, so the result equals a plain
        ' integer comparison against the key.
        Return CInt(CompareString).CompareTo(CInt(y))

    End Function

End Class

Friend Class AuthorRxSorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer = CInt(DirectCast(x, modDeclare.Drug).iCodeSrc)
        Dim iCompare2 As Integer = CInt(DirectCast(y, modDeclare.Drug).iCodeSrc)

        Return iCompare1.CompareTo(iCompare2)

    End Function

End Class

''' <summary>
''' Does the same source-code lookup as AuthorRxFinder but over UserDrug elements, and pairs with
''' AuthorURxSorter.
''' </summary>
Friend Class AuthorURxFinder
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer = DirectCast(x, modUser.UserDrug).iCodeSrc

        Return iCompare1.CompareTo(CInt(y))

    End Function

End Class


Friend Class AuthorURxSorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer = DirectCast(x, modUser.UserDrug).iCodeSrc
        Dim iCompare2 As Integer = DirectCast(y, modUser.UserDrug).iCodeSrc

        Return iCompare1.CompareTo(iCompare2)

    End Function

End Class

Friend Class AuthorFindernum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        iCompare1 = DirectCast(x, modUser.UserAuthor).nAuthNo
        iCompare2 = CInt(y)
        ' Subtraction here and CompareTo in AuthorSorternum agree in sign, so the sort order and
        ' the search order stay consistent.
        Return (iCompare1 - iCompare2)
    End Function
End Class
Friend Class AuthorSorternum
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim iCompare1 As Integer
        Dim iCompare2 As Integer
        iCompare1 = DirectCast(x, modUser.UserAuthor).nAuthNo
        iCompare2 = DirectCast(y, modUser.UserAuthor).nAuthNo
        Return iCompare1.CompareTo(iCompare2)


    End Function
End Class

''' <summary>
''' Compares ListView rows by their text ignoring case, for use as a ListView item sorter.
''' </summary>
Friend Class RemValSorter
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareString1 As String = CType(x, ListViewItem).Text.ToLower
        Dim CompareString2 As String = CType(y, ListViewItem).Text.ToLower
        Return CompareString1.CompareTo(CompareString2)

    End Function

End Class
