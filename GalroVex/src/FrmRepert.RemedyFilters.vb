' Narrows a remedy result list held in assort by setting Val0 to 0 for each entry that fails the
' filter chosen by Index; Val0 is only ever cleared here, never raised. Index 0 applies the
' attribute filters in row clipindex of asMiasm, asState, asFreq, asFamily and asGeneral, Index 1
' the classification keys in asClass, Index 2 the source entry in asPer, and Index 3 the list in
' LSelRem. Rows are read through the form's shared OledbConnection1, OledbCommand1 and
' OledbDataAdapter1 into DataTables. DataViews sorted on key columns let Find match a remedy by
' its abbreviation in repsort(0, L). Option Compare Text makes the = and InStr string comparisons
' below case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports System.Text


Partial Friend Class FrmRepert
    Inherits Form


    ''' <summary>
    ''' Index picks the filter kind and clipindex the criteria row. Entries of assort are changed in
    ''' place, and repsort(0, L) supplies the abbreviation looked up for entry L in filters 0 to 2.
    ''' </summary>
    Public Sub StripFilter(ByRef Index As Short, ByRef clipindex As Short, ByRef assort() As ArraySorter, ByRef repsort(,) As String)

        Dim L As Short
        Dim K As Short
        Dim J As Short
        Dim w As Short
        Dim i As Short
        Dim I1 As Short
        Dim ds As DataTable = Nothing
        Dim ff As DataTable
        Dim fr2 As DataTable
        Dim fr3 As DataTable
        Dim qu2 As DataView = Nothing
        Dim qu3 As DataView
        Dim qu As DataView
        Dim qu1 As DataView
        Dim nIndex As Integer
        Dim nIndex1 As Integer
        Dim nIndex2 As Integer
        Dim bFound As Boolean
        Dim str As String
        Dim wSrc() As Short

        ' The Generals, Families and Sizes lookups are loaded on every call, whatever Index is.
        ' Each view is sorted on its code column because Find searches only the current sort key.
        OledbCommand1 = New OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
        fr2 = New DataTable()
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(fr2)
        qu3 = New DataView(fr2)
        qu3.Sort = "[Generals Code]"


        OledbCommand1 = New OleDbCommand("SELECT * FROM Families;", OledbConnection1)
        fr3 = New DataTable()
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(fr3)
        qu1 = New DataView(fr3)
        qu1.Sort = "[Family Code]"

        OledbCommand1 = New OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
        ff = New DataTable()
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(ff)
        qu = New DataView(ff)
        qu.Sort = "[Type Code]"

        If Index = 0 Then
            ' The five attribute filters run one after another on the same assort. An entry
            ' cleared by one pass is skipped by the later ones, so a remedy must pass every active
            ' filter to keep Val0 above 0.
            For J = 0 To 4
                w = 0

                Select Case J
                    Case 0
                        ' w is the count of leading non-empty criteria in row clipindex, starting
                        ' at column 1. For example, entries "A", "B", "" give w = 2, and a row
                        ' with no empty column gives w = the upper bound.
                        w = UBound(asMiasm, 2)
                        For i = 1 To UBound(asMiasm, 2)
                            If Len(asMiasm(clipindex, i)) = 0 Then
                                w = i - 1
                                Exit For
                            End If
                        Next i
                        If w > 0 Then
                            ' The criteria here are column names of Remedies. sb becomes
                            ' "ColA=True OR ColB=True ", and it is applied as the RowFilter below,
                            ' so the view keeps only remedies with at least one listed column
                            ' True.
                            Dim sb As New StringBuilder
                            str = "SELECT * FROM Remedies"
                            For i = 1 To UBound(asMiasm, 2)
                                If Len(asMiasm(clipindex, i)) > 0 Then
                                    If sb.Length > 0 Then sb.Append("OR ")
                                    sb.Append(asMiasm(clipindex, i) & "=True ")
                                End If
                            Next i
                            OledbCommand1 = New OleDbCommand(str, OledbConnection1)
                            ds = New DataTable()
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(ds)
                            qu2 = New DataView(ds)
                            qu2.RowFilter = sb.ToString
                        End If
                    Case 1  'state
                        ' State criteria are compared later against the text column named by
                        ' sStateTypeText, which the join brings in beside each remedy's
                        ' Abbreviation.
                        w = UBound(asState, 2)
                        For i = 1 To UBound(asState, 2)
                            If Len(asState(clipindex, i)) = 0 Then
                                w = i - 1
                                Exit For
                            End If
                        Next i
                        If w > 0 Then
                            Dim sb As New StringBuilder
                            str = "SELECT * FROM Remedies"
                            For i = 1 To UBound(asState, 2)
                                If Len(asState(clipindex, i)) > 0 Then
                                    If sb.Length > 0 Then sb.Append("OR ")
                                    sb.Append(asState(clipindex, i) & "=True ")
                                End If
                            Next i
                            If sb.Length > 0 Then str = str & " WHERE " & sb.ToString() & ";"
                            If sb.Length > 0 Then
                                ' With the INNER JOIN, a remedy whose StateType has no row in
                                ' States is absent from the view. Its Find then fails, and it is
                                ' cleared at the else branch further down.
                                OledbCommand1 = New OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies INNER JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                            Else
                                OledbCommand1 = New OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies LEFT JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                            End If
                            ds = New DataTable()
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(ds)
                            qu2 = New DataView(ds)
                        End If
                    Case 2  'freq
                        ' The frequency criteria are matched per remedy below. The view therefore
                        ' holds every Remedies row, with no filter.
                        w = asFreq.GetUpperBound(1)
                        For i = 1 To asFreq.GetUpperBound(1)
                            If Len(asFreq(clipindex, i)) = 0 Then
                                w = i - 1
                                Exit For
                            End If
                        Next i
                        If asFreq.GetUpperBound(1) > 0 Then
                            OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
                            ds = New DataTable()
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(ds)
                            qu2 = New DataView(ds)

                        End If
                    Case 3  'fam
                        ' Family and generals matching is also done per remedy below, against all
                        ' Remedies rows loaded without a filter.
                        w = UBound(asFamily, 2)
                        For i = 1 To UBound(asFamily, 2)
                            If Len(asFamily(clipindex, i)) = 0 Then
                                w = i - 1
                                Exit For
                            End If
                        Next i
                        str = "SELECT * FROM Remedies;"
                        OledbCommand1 = New OleDbCommand(str, OledbConnection1)
                        ds = New DataTable()
                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(ds)
                        qu2 = New DataView(ds)

                    Case 4  'gen
                        w = UBound(asGeneral, 2)
                        For i = 1 To UBound(asGeneral, 2)
                            If Len(asGeneral(clipindex, i)) = 0 Then
                                w = i - 1
                                Exit For
                            End If
                        Next i
                        str = "SELECT * FROM Remedies;"
                        OledbCommand1 = New OleDbCommand(str, OledbConnection1)
                        ds = New DataTable()
                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(ds)
                        qu2 = New DataView(ds)
                End Select

                ' Find below searches on the view's sort key. Sorting on Abbreviation is what lets
                ' a repsort abbreviation be looked up.
                If Not IsNothing(qu2) Then qu2.Sort = "Abbreviation"
                ' For J from 0 to 4, this reduces to w > 0. When w is 0, the filter for that pass
                ' is inactive and no entry is touched.
                If (J = 0 And w > 0) Or (J = 1 And w > 0) Or (J = 2 And w > 0) Or (J = 3 And w > 0) Or (J = 4 And w > 0) Then
                    For L = 0 To UBound(assort)
                        ' Only entries still included are tested, so an entry already cleared by
                        ' an earlier pass costs no lookup.
                        If assort(L).Val0 > 0 Then
                            nIndex = qu2.Find(repsort(0, L))

                            ' Find returns -1 when the abbreviation is not among the view's rows.
                            ' Such entries are cleared at the else branch.
                            If nIndex > -1 Then
                                Select Case J
                                    ' Miasm matching is already done by the RowFilter, since Find
                                    ' only sees filtered rows. A found remedy therefore passes
                                    ' with no further check.
                                    Case 0
                                    Case 1   'state
                                        If w > 0 Then
                                            bFound = False
                                            For I1 = 1 To w
                                                If Len(asState(clipindex, I1)) > 0 Then
                                                    ' The remedy passes if its joined state text equals
                                                    ' any one of the first w selected states, which
                                                    ' gives OR semantics within the state filter.
                                                    If qu2.Item(nIndex).Item(sStateTypeText) = asState(clipindex, I1) Then
                                                        bFound = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next I1

                                            If Not bFound Then
                                                assort(L).Val0 = 0
                                            End If
                                        End If
                                    Case 2  'freq
                                        If w > 0 Then
                                            bFound = False
                                            For I1 = 1 To w
                                                ' The remedy's Size code is turned into its type
                                                ' text through the Sizes view sorted on Type Code. A
                                                ' remedy whose Size is null never matches and is
                                                ' cleared.
                                                If Not IsDBNull(qu2.Item(nIndex).Item("Size")) Then
                                                    nIndex2 = qu.Find(qu2.Item(nIndex).Item("Size")) ' you have to convert the frequency number to a type text
                                                    If nIndex2 > -1 Then
                                                        If Not IsDBNull(qu(nIndex2).Item(sSizeTypeText)) Then
                                                            If asFreq(clipindex, I1) = qu(nIndex2).Item(sSizeTypeText) Then
                                                                bFound = True
                                                                Exit For
                                                            End If
                                                        End If
                                                        ' A Size of 0 also matches a criterion reading
                                                        ' "Tiny". This check runs only when code 0 was found
                                                        ' in Sizes.
                                                        If (qu2.Item(nIndex).Item("Size") = 0 And (asFreq(clipindex, I1) = "Tiny")) Then
                                                            bFound = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next I1

                                            If Not bFound Then
                                                assort(L).Val0 = 0
                                            End If
                                        End If
                                    Case 3  'family
                                        If w > 0 Then
                                            bFound = False
                                            For I1 = 1 To w
                                                ' Each of the nCntFamilies columns Family_1,
                                                ' Family_2 and so on is resolved through the
                                                ' Families view to its sFamilyText. One hit on any
                                                ' selected family is enough; the Exit For statements
                                                ' leave both loops.
                                                For i = 1 To nCntFamilies
                                                    If Not IsDBNull(qu2.Item(nIndex).Item("Family_" & CStr(i))) Then
                                                        nIndex1 = qu1.Find(qu2.Item(nIndex).Item("Family_" & CStr(i)))

                                                        If nIndex1 > -1 Then

                                                            If Not IsDBNull(qu1.Item(nIndex1).Item(sFamilyText)) Then

                                                                If asFamily(clipindex, I1) = qu1.Item(nIndex1).Item(sFamilyText) Then
                                                                    bFound = True
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next i
                                                If bFound Then
                                                    Exit For
                                                End If
                                            Next I1

                                            If Not bFound Then
                                                assort(L).Val0 = 0
                                            End If
                                        End If
                                    Case 4  'generals
                                        If w > 0 Then
                                            bFound = False
                                            ' K counts how many of the w selected generals this
                                            ' remedy has. The remedy passes only when K reaches w,
                                            ' so every selected general must be present. For
                                            ' example, with w = 2 and only the first matched, K =
                                            ' 1 and the entry is cleared.
                                            K = 0
                                            For I1 = 1 To w
                                                For i = 1 To nCntGenerals
                                                    If Not IsDBNull(qu2.Item(nIndex).Item("General_" & CStr(i))) Then
                                                        nIndex1 = qu3.Find(qu2.Item(nIndex).Item("General_" & CStr(i)))

                                                        If nIndex1 > -1 Then

                                                            If Not IsDBNull(qu3.Item(nIndex1).Item(sGeneralsText)) Then

                                                                If asGeneral(clipindex, I1) = qu3.Item(nIndex1).Item(sGeneralsText) Then
                                                                    K = K + 1
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        ' When General_1 is null and bShowUnclassed is set,
                                                        ' the remedy is counted as matching each selected
                                                        ' general. It then reaches K = w and is kept.
                                                        If i = 1 And bShowUnclassed Then
                                                            K = K + 1
                                                            Exit For
                                                        End If
                                                    End If
                                                Next i
                                            Next I1

                                            If Not (K < w) Then bFound = True

                                            If Not bFound Then
                                                assort(L).Val0 = 0
                                            End If
                                        End If

                                End Select
                            Else
                                assort(L).Val0 = 0
                            End If

                        End If
                    Next L
                End If
            Next J
        ElseIf Index = 1 Then
            'filter items on the basis of the classification criteria.
            If asClass(clipindex, 0).key = "Root" Or Len(asClass(clipindex, 0).key) = 0 Then Return
            Dim s1 As String
            Dim szFam1 As String
            Dim str1 As String
            Dim wLev() As Short
            ' wLev is sized to the full column count of asClass and trimmed after the loop to the
            ' keys actually read. The loop stops at the first empty key.
            ReDim wLev(asClass.GetUpperBound(1))
            Dim Fields As New List(Of String)
            Dim sb2 As New StringBuilder
            For J = 0 To asClass.GetUpperBound(1)
                If Len(asClass(clipindex, J).key) = 0 Then Exit For
                ' Criteria are joined with OR, so a remedy matching any single classification key
                ' satisfies the RowFilter.
                If sb2.Length > 0 Then sb2.Append(" OR ") ' G34 G35 associated with "OR" not "AND"
                ' SC2 is tested before SC1, and any other key is treated as a top-level
                ' Classification. Fields collects each distinct column needed, so the SELECT below
                ' fetches each one once.
                If InStr(asClass(clipindex, J).key, "SC2", CompareMethod.Text) > 0 Then
                    s1 = "Sub-Class 2"
                    If Not Fields.Contains(s1) Then Fields.Add(s1)
                    ' The level number is the key text from its seventh character onward,
                    ' converted implicitly to Short. For example, a tail of "12" gives the filter
                    ' term "[Sub-Class 2] = 12". A non-numeric tail throws InvalidCastException.
                    wLev(J) = Mid(asClass(clipindex, J).key, 7)
                    sb2.Append("[" & s1 & "] = " & CStr(wLev(J)))
                ElseIf InStr(asClass(clipindex, J).key, "SC1", CompareMethod.Text) > 0 Then
                    s1 = "Sub-Class 1"
                    If Not Fields.Contains(s1) Then Fields.Add(s1)
                    wLev(J) = Mid(asClass(clipindex, J).key, 7)
                    sb2.Append("[" & s1 & "] = " & CStr(wLev(J)))
                Else
                    s1 = "Classification"
                    If Not Fields.Contains(s1) Then Fields.Add(s1)
                    wLev(J) = Mid(asClass(clipindex, J).key, 4)
                    sb2.Append("[" & s1 & "] = " & CStr(wLev(J)))
                End If
            Next J
            ' When the loop exits on an empty key at position J, J - 1 is the last filled slot.
            ' When it runs to the end, J is one past the upper bound, so the size is kept.
            ReDim Preserve wLev(J - 1)

            ' L1 becomes a list such as "Remedies.[Sub-Class 1], Remedies.[Classification], ", and
            ' its trailing comma joins it to Abbreviation in the SELECT.
            Dim L1 As String = ""
            For Each szFam1 In Fields
                L1 = L1 + "Remedies.[" + szFam1 + "], "
            Next

            ' we way show first obtaining the 'abbreviation of 
            ' the rubrics that satisfy the criteria.

            OledbCommand1 = New OleDbCommand("SELECT " + L1 + " Abbreviation FROM Remedies", OledbConnection1)
            ds = New DataTable()
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(ds)
            qu2 = New DataView(ds)
            qu2.RowFilter = sb2.ToString
            qu2.Sort = "Abbreviation"

            ' We then use the Find method of the dataview to find the 
            ' the abbrviations so obtained in the assort array and
            ' remove those that are not obtained.

            For L = 0 To UBound(assort)
                ' An entry is kept when any wLev value equals any fetched classification column of
                ' its row. A null column never matches.
                If assort(L).Val0 > 0 Then
                    nIndex = qu2.Find(repsort(0, L))
                    If nIndex > -1 Then
                        bFound = False
                        For J = 0 To UBound(wLev)
                            For Each str1 In Fields
                                If Not IsDBNull(qu2.Item(nIndex).Item(str1)) AndAlso wLev(J) = qu2.Item(nIndex).Item(str1) Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            If bFound Then Exit For
                        Next

                        If Not bFound Then
                            assort(L).Val0 = 0
                        End If
                    Else
                        assort(L).Val0 = 0
                    End If
                End If
            Next

        ElseIf Index = 2 Then

            'filter items on the basis of the Source criteria.
            If Len(asPer(clipindex).Str) = 0 Then Return
            Dim str2 As String = ""
            Dim wStr(0) As Short

            ' A colon splits the source text into two parts, a sub-class 2 name before it and a
            ' sub-class 1 name after it. For example, "X : Y" looks up "X" exactly and then "Y" as
            ' a substring. When both are found, the two are joined with AND.
            If InStr(asPer(clipindex).Str, ":") > 0 Then
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 2] WHERE [" + sSubClass2Name + "]=?", OledbConnection1)
                ' Passing the name as an OleDb parameter keeps the text out of the SQL. The column
                ' name itself comes from sSubClass2Name.
                OledbCommand1.Parameters.AddWithValue("@p1", Mid(asPer(clipindex).Str, 1, InStr(asPer(clipindex).Str, ":") - 1).Trim())
                ds = New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(ds)
                qu2 = New DataView(ds)
                If qu2.Count > 0 Then str2 = "[Sub-Class 2]=" & qu2.Item(0).Item("Sub-Class 2 Ref")

                ' Instr(...) > 0 inside the Access SQL matches any sub-class 1 name that contains
                ' the given text. Only the first returned row's reference is used.
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 1] WHERE Instr([" + sSubClass1Name + "],?)>0;", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("@p1", Mid(asPer(clipindex).Str, InStr(asPer(clipindex).Str, ":") + 1).Trim())
                ds = New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(ds)

                qu2 = New DataView(ds)
                If qu2.Count > 0 Then str2 = str2 & If(str2.Length > 0, " AND ", "") & "[Sub-Class 1]=" & qu2.Item(0).Item("Sub Class 1 Ref")

            ElseIf InStr(asPer(clipindex).Str, GetLocalString("Stage"), CompareMethod.Text) > 0 Then
                ' Without a colon, a text containing the localized "Stage" word is taken as a
                ' sub-class 2 name and must equal it exactly. A text containing the localized
                ' "Series" word is matched as a substring of a sub-class 1 name.
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 2] WHERE [" + sSubClass2Name + "]=?;", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("@p1", asPer(clipindex).Str)
                ds = New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(ds)
                qu2 = New DataView(ds)
                If qu2.Count > 0 Then str2 = "[Sub-Class 2]=" & qu2.Item(0).Item("Sub-Class 2 Ref")
            ElseIf InStr(asPer(clipindex).Str, GetLocalString("Series"), CompareMethod.Text) > 0 Then
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 1] WHERE Instr([" + sSubClass1Name + "],?)>0", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("@p1", asPer(clipindex).Str)
                ds = New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(ds)
                qu2 = New DataView(ds)
                If qu2.Count > 0 Then str2 = "[Sub-Class 1]=" & qu2.Item(0).Item("Sub Class 1 Ref")
            End If

            ' A family code of -1 means no family criterion. Otherwise the family test is ORed
            ' with any sub-class terms. For example, code 5 adds "(Family_1=5 OR ... OR
            ' Family_6=5)".
            If asPer(clipindex).nFamilyCode > -1 Then
                If str2.Length > 0 Then str2 = "(" & str2 & ") OR "
                str2 = str2 & "(Family_1=" & CStr(asPer(clipindex).nFamilyCode) & " OR Family_2=" & CStr(asPer(clipindex).nFamilyCode) & " OR Family_3=" & CStr(asPer(clipindex).nFamilyCode) & " OR  Family_4=" & CStr(asPer(clipindex).nFamilyCode) & " OR Family_5=" & CStr(asPer(clipindex).nFamilyCode) & " OR Family_6=" & CStr(asPer(clipindex).nFamilyCode) & ")"
            End If

            ' When neither a sub-class nor a family could be resolved, no filter applies and
            ' assort is left unchanged.
            If str2.Length = 0 Then Return

            ' The six Family columns are selected only when the filter refers to them. Otherwise
            ' the RowFilter would name missing columns.
            If str2.IndexOf("Family_1") > -1 Then
                OledbCommand1 = New OleDbCommand("SELECT Remedies.Abbreviation, [Sub-Class 1], [Sub-Class 2], Family_1, Family_2, Family_3, Family_4, Family_5, Family_6 FROM Remedies", OledbConnection1)
            Else
                OledbCommand1 = New OleDbCommand("SELECT Remedies.Abbreviation, [Sub-Class 1], [Sub-Class 2] FROM Remedies", OledbConnection1)
            End If

            ds = New DataTable()
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(ds)
            qu2 = New DataView(ds)
            qu2.RowFilter = str2
            qu2.Sort = "Abbreviation"

            ' We then use the Find method of the dataview to find the 
            ' the abbreviations so obtained in the assort array and
            ' remove those that are not obtained

            For L = 0 To UBound(assort)
                If assort(L).Val0 > 0 Then
                    ' Here the RowFilter does all the matching, so finding the abbreviation in the
                    ' filtered, sorted view is itself the pass test.
                    nIndex = qu2.Find(repsort(0, L))
                    If nIndex > -1 Then
                    Else
                        assort(L).Val0 = 0
                    End If
                End If
            Next
        ElseIf Index = 3 Then

            ' A missing or empty selection list leaves every entry as it is.
            If IsNothing(LSelRem) Then Return
            If LSelRem.Count = 0 Then Return

            For L = 0 To UBound(assort)
                ' Unlike the other filters, this one takes the abbreviation from column Val1 of
                ' repsort rather than column L. It also tests every entry, including ones already
                ' cleared.
                If Not LSelRem.Contains(repsort(0, assort(L).Val1)) Then
                    assort(L).Val0 = 0
                End If
            Next
        End If

        ' Every view, table, adapter and command made in this call is disposed. The shared
        ' connection is left open for other callers.
        If Not IsNothing(qu1) Then qu1.Dispose()
        If Not IsNothing(fr3) Then fr3.Dispose()
        If Not IsNothing(qu3) Then qu3.Dispose()
        If Not IsNothing(fr2) Then fr2.Dispose()
        If Not IsNothing(qu2) Then qu2.Dispose()
        If Not IsNothing(ds) Then ds.Dispose()
        If Not IsNothing(qu) Then qu.Dispose()
        If Not IsNothing(ff) Then ff.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

        wSrc = Nothing
    End Sub

End Class
