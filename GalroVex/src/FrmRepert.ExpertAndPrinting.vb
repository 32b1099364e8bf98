' Option Compare Text makes string comparisons in this file case-insensitive by default. Expert
' applies the expert weighting to the repertory analysis, and the print handlers track page
' boundaries while it is printed. Expert reads the Sizes and Remedies tables, then walks the
' rubrics of the current clip in five passes. Each pass builds a factor array indexed by repsort
' column and multiplies it into assort's Val2 before the next pass starts, so the passes compound.
' The splitter handlers keep the two picture panes level. BeginPrint fixes the rubric range,
' PrintPage numbers pages and records rubric spans in alPagePrint, and EndPrint records the last
' span and restores the full range for later page-range prints.
Option Compare Text

Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Friend Class FrmRepert
	Inherits System.Windows.Forms.Form
	'THIS CODE IS FOR THE EXPERT REPERTORY
	'CONVERTED FROM AN ACCESS BASIS THE VB CODE MAY BE POOR BUT
	'THE MASTER BASIS IS ACCESS WHERE MOST OF THE CALCULATION
	'EXTERNAL TONO HAPPENS


	'The following are to do with the expert calculation
	'They should not, at the moment, be changed by the user

	'a RemArray for Expert calculations is declared in the form
	'The rem lists used in Repertory reporting (not graphic evaluating)

#Region "Expert"

	''' <summary>
	''' repsort row 0 holds remedy abbreviations, and each repsort column index is also used as an
	''' index into assort, so the two must line up column for column; assort(k).Val2 is scaled in
	''' place by every pass. clipindex selects which clip row of ClipSymp and ClipData is scored.
	''' Any exception, such as a duplicate Type Code, a missing column or an assort shorter than the
	''' highest matched column, ends the method silently, and the passes already applied are kept.
	''' </summary>
	Public Sub Expert(ByVal Index As Short, ByRef assort() As ArraySorter, ByRef repsort(,) As String)
        ' Maps each Sizes Type Code to the size weight for its Type Text. Collection.Add throws
        ' when the key is already present, so a repeated Type Code ends Expert in the Catch before
        ' any pass runs.
        Dim sizens As New Collection
        Dim dcs As DataView
        ' Per-pass factor array indexed by repsort column. A 0 entry means no remedy at that
        ' column was met in the pass, and the apply loops skip it. Entries are assigned, not
        ' multiplied, so a remedy met in several rubrics keeps only the factor from the last
        ' rubric that reached it.
        Dim intvalues() As Single
		Dim lowindex As Short
		Dim remfound As Integer
		Dim a As Short
		Dim b As Integer
		Dim drug As modDeclare.Drug
		Dim CntDrgs As List(Of modDeclare.Drug)
        Dim i As Short, j As Short, k As Short, drgval As Single, Neslgr As Short
		
		Dim nescnt As Short
		
        Try
            '''''''''''''''''''''''''''''''''Open the sizes recordset''''''''''''''''''''''''''''''''''''
            OledbCommand1 = New OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
            With OledbCommand1
                Dim dtsizes As New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(dtsizes)
                'Bind the DataView object
                dcs = New DataView(dtsizes)
                If dcs.Count > 0 Then
                    For a = 0 To dcs.Count - 1
                        ' Type Text is matched without regard to case against five known names;
                        ' for example a row with Type Text polychrest and Type Code P stores
                        ' g_sngSizePolychrest under the key P.
                        If CStr(dcs(a).Item("Type Text")).ToUpper = "FREQUENT" Then
                            sizens.Add(g_sngSizeFrequent, CStr(dcs(a).Item("Type Code")),)
                        ElseIf CStr(dcs(a).Item("Type Text")).ToUpper = "INFREQUENT" Then
                            sizens.Add(g_sngSizeInfrequent, CStr(dcs(a).Item("Type Code")),)
                        ElseIf CStr(dcs(a).Item("Type Text")).ToUpper = "POLYCHREST" Then
                            sizens.Add(g_sngSizePolychrest, CStr(dcs(a).Item("Type Code")),)
                        ElseIf CStr(dcs(a).Item("Type Text")).ToUpper = "SMALL" Then
                            sizens.Add(g_sngSizeSmall, CStr(dcs(a).Item("Type Code")),)
                        ElseIf CStr(dcs(a).Item("Type Text")).ToUpper = "TINY" Then
                            sizens.Add(g_sngSizeTiny, CStr(dcs(a).Item("Type Code")),)
                        Else
                            ' Unknown type texts still get an entry, with weight 0, so Contains
                            ' finds them later and the size pass computes a product of 0 for them.
                            sizens.Add(0, CStr(dcs(a).Item("Type Code")),)
                        End If
                    Next
                End If
            End With
            '''''''''''''''''''''''''''''''Now do sort changes''''''''''''''''''''''''''''''''''''''''''
            ReDim intvalues(0)
            remfound = -1

            ' The whole Remedies table is read once here and reused by all five passes through
            ' dcs.
            OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
            With OledbCommand1
                Dim dtrubrics As New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(dtrubrics)
                'Bind the DataView object and set sort order (same as index)
                dcs = New DataView(dtrubrics)
                ' Sorting on Remedy_Number is what lets dcs.Find look a remedy up by number; Find
                ' returns the row index in this sorted view, or -1 when no row has that number.
                dcs.Sort = "Remedy_Number"
                ' Pass 1, subrubric size: the rubric's remedy count decides one factor that is
                ' shared by all of its remedies.
                For a = 0 To ClipSymp.GetUpperBound(1)
                    'does the rubric fall into a subrubric class
                    Dim FactorSRP As Single
                    ' sr counts the remedy positions the rubric spans, inclusive at both ends:
                    ' Firstrem 40 and Lastrem 47 give 8, so the first factor applies. A rubric of
                    ' 15 takes the second factor, and one of more than 20 gives 1, which leaves
                    ' Val2 unchanged.
                    Dim sr As Integer = ClipData(clipindex, a).Lastrem - ClipData(clipindex, a).Firstrem + 1
                    If sr <= 10 Then
                        FactorSRP = g_sngFactorSRP * g_sngExpSRP
                    ElseIf sr <= 20 Then
                        FactorSRP = g_sngFactorSRP2 * g_sngExpSRP
                    Else
                        FactorSRP = 1
                    End If
                    ' Rubrics with no remedies are skipped. RemsInRubric supplies the remedy
                    ' entries, and NotExcludedAuthor must pass each one before it can affect any
                    ' factor.
                    If RemCount(ClipSymp(clipindex, a)) > 0 Then
                        CntDrgs = RemsInRubric(clipindex, a)
                        For b = 0 To CntDrgs.Count - 1
                            drug = CntDrgs(b)
                            If NotExcludedAuthor(drug) Then
                                ' Mod 10000 keeps the low four digits as the Remedy_Number to look
                                ' up; for example a code of 20457 looks up remedy 457. A remedy
                                ' missing from the table contributes nothing.
                                remfound = dcs.Find(drug.iCodeRem Mod 10000)

                                If remfound > -1 Then
                                    '(***************************************************************
                                    'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                    'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                    'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                    i = 0
                                    ' Binary search over repsort row 0 for the remedy's
                                    ' abbreviation, comparing lowercased text. It only finds
                                    ' matches reliably if row 0 is sorted in the same text order,
                                    ' which is why a failed search falls back to the linear scan
                                    ' below.
                                    j = UBound(repsort, 2)
                                    lowindex = -1
                                    Do While i <= j
                                        k = (i + j) \ 2
                                        ' k is the midpoint of the remaining column range i to j,
                                        ' and StrComp returns -1, 0 or 1, so the three cases cover
                                        ' every outcome and the range shrinks on each step.
                                        Select Case StrComp(repsort(0, k).ToLower, CStr(dcs(remfound).Item("Abbreviation")).ToLower, CompareMethod.Text)
                                            Case 0
                                                lowindex = k
                                                Exit Do
                                            Case -1
                                                i = k + 1
                                            Case 1
                                                j = k - 1
                                        End Select
                                    Loop
                                    ' Linear fallback: takes the first column whose abbreviation
                                    ' matches without regard to case, so a match is still found
                                    ' when row 0 is not sorted. A remedy absent from repsort keeps
                                    ' lowindex at -1 and is skipped.
                                    If lowindex = -1 Then
                                        For k = 0 To UBound(repsort, 2)
                                            If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                lowindex = k
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If lowindex <> -1 Then
                                        ' The array grows only as far as the highest column
                                        ' matched so far, so columns past it keep no factor and
                                        ' are not scaled in this pass.
                                        If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                        intvalues(lowindex) = FactorSRP
                                    End If

                                End If
                            End If
                        Next b
                    End If
                Next a
                ' Applies the pass: each column with a recorded factor multiplies its assort entry
                ' once. For example a Val2 of 12 with a factor of 1.5 becomes 18.
                For a = 0 To UBound(intvalues)
                    If intvalues(a) <> 0 Then assort(a).Val2 = assort(a).Val2 * intvalues(a)
                Next a
                ' Clearing the array before each pass keeps one pass's factors from being applied
                ' again in the next.
                ReDim intvalues(0)
                remfound = -1

                ' Pass 2, remedy size: same lookups as pass 1, but the factor comes from the
                ' remedy row rather than the rubric, so it is the same for a remedy in every
                ' rubric.
                For a = 0 To ClipSymp.GetUpperBound(1)
                    If RemCount(ClipSymp(clipindex, a)) > 0 Then
                        CntDrgs = RemsInRubric(clipindex, a)
                        For b = 0 To CntDrgs.Count - 1
                            drug = CntDrgs(b)
                            If NotExcludedAuthor(drug) Then
                                remfound = dcs.Find(drug.iCodeRem Mod 10000)

                                If remfound > -1 Then
                                    '(***************************************************************
                                    'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                    'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                    'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                    i = 0
                                    j = UBound(repsort, 2)
                                    lowindex = -1
                                    Do While i <= j
                                        k = (i + j) \ 2
                                        Select Case StrComp(repsort(0, k).ToLower, CStr(dcs(remfound).Item("Abbreviation")).ToLower, CompareMethod.Text)
                                            Case 0
                                                lowindex = k
                                                Exit Do
                                            Case -1
                                                i = k + 1
                                            Case 1
                                                j = k - 1
                                        End Select
                                    Loop
                                    If lowindex = -1 Then
                                        For k = 0 To UBound(repsort, 2)
                                            If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                lowindex = k
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' Setting g_sngExpSmall to 1 turns this pass off, since every
                                    ' factor becomes 1. Otherwise the factor comes from the size
                                    ' value for the remedy's Size code. A code whose type text
                                    ' matched none of the five known names gives 0, which leaves
                                    ' Val2 unchanged. A null Size, or a code missing from Sizes,
                                    ' gives 1, as when the pass is off.
                                    If g_sngExpSmall <> 1 AndAlso sizens.Contains(dcs(remfound).Item("Size").ToString()) Then
                                        drgval = sizens(CStr(dcs(remfound).Item("Size"))) * g_sngFactorSmall * g_sngExpSmall
                                    Else
                                        drgval = 1
                                    End If
                                    If lowindex <> -1 Then
                                        If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                        intvalues(lowindex) = drgval
                                    End If

                                End If

                            End If

                        Next


                    End If

                Next
                For a = 0 To UBound(intvalues)
                    If intvalues(a) <> 0 Then assort(a).Val2 = assort(a).Val2 * intvalues(a)
                Next
                'consider also grading data
                ReDim intvalues(0)
                remfound = -1
                ' Pass 3, grading: for each rubric it first counts the grade 3 and grade 2
                ' remedies that pass NotExcludedAuthor, then rewards only the highest grade
                ' present, and only when that grade is rare in the rubric.
                For a = 0 To ClipSymp.GetUpperBound(1)
                    If RemCount(ClipSymp(clipindex, a)) > 0 Then
                        'check for significants
                        CntDrgs = RemsInRubric(clipindex, a)
                        ' Both counters are per rubric and are reset for each one.
                        Neslgr = 0
                        nescnt = 0
                        For b = 0 To CntDrgs.Count - 1
                            drug = CntDrgs(b)
                            If NotExcludedAuthor(drug) Then
                                If GetGradeValue(drug.iCodeRem) = 3 Then
                                    Neslgr = Neslgr + 1
                                ElseIf GetGradeValue(drug.iCodeRem) = 2 Then
                                    nescnt = nescnt + 1
                                End If
                            End If
                        Next

                        ' Grade 3 remedies get the significance factor when the rubric has one to
                        ' three of them. With no grade 3 remedy, grade 2 remedies get it when
                        ' there are at most three. A rubric with two grade 3 and five grade 2
                        ' remedies rewards only the two grade 3; one with four grade 3 remedies
                        ' rewards none.
                        If Neslgr > 0 And Neslgr <= 3 Then
                            For b = 0 To CntDrgs.Count - 1
                                drug = CntDrgs(b)
                                If NotExcludedAuthor(drug) And GetGradeValue(drug.iCodeRem) = 3 Then

                                    remfound = dcs.Find(drug.iCodeRem Mod 10000)

                                    If remfound > -1 Then
                                        '(***************************************************************
                                        'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                        'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                        'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                        i = 0
                                        j = UBound(repsort, 2)
                                        lowindex = -1
                                        Do While i <= j
                                            k = (i + j) \ 2
                                            ' Unlike passes 1 and 2, the abbreviations are not
                                            ' lowercased here, but CompareMethod.Text already
                                            ' ignores case, so the search gives the same result.
                                            Select Case StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text)
                                                Case 0
                                                    lowindex = k
                                                    Exit Do
                                                Case -1
                                                    i = k + 1
                                                Case 1
                                                    j = k - 1
                                            End Select
                                        Loop
                                        If lowindex = -1 Then
                                            For k = 0 To UBound(repsort, 2)
                                                If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                    lowindex = k
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If lowindex <> -1 Then
                                            If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                            intvalues(lowindex) = g_sngFactorSig * g_sngExpSig
                                        End If
                                    End If

                                End If

                            Next
                        ElseIf Neslgr = 0 And nescnt <= 3 Then
                            For b = 0 To CntDrgs.Count - 1
                                drug = CntDrgs(b)
                                If NotExcludedAuthor(drug) And GetGradeValue(drug.iCodeRem) = 2 Then
                                    remfound = dcs.Find(drug.iCodeRem Mod 10000)

                                    If remfound > -1 Then
                                        '(***************************************************************
                                        'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                        'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                        'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                        i = 0
                                        j = UBound(repsort, 2)
                                        lowindex = -1
                                        Do While i <= j
                                            k = (i + j) \ 2
                                            Select Case StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text)
                                                Case 0
                                                    lowindex = k
                                                    Exit Do
                                                Case -1
                                                    i = k + 1
                                                Case 1
                                                    j = k - 1
                                            End Select
                                        Loop
                                        If lowindex = -1 Then
                                            For k = 0 To UBound(repsort, 2)
                                                If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                    lowindex = k
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If lowindex <> -1 Then
                                            If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                            intvalues(lowindex) = g_sngFactorSig * g_sngExpSig
                                        End If
                                    End If

                                End If

                            Next

                        End If

                    End If

                Next
                For a = 0 To UBound(intvalues)
                    If intvalues(a) <> 0 Then assort(a).Val2 = assort(a).Val2 * intvalues(a)
                Next
                ReDim intvalues(0)
                remfound = -1
                'consider also Caused Rubric

                For a = 0 To ClipSymp.GetUpperBound(1)
                    If RemCount(ClipSymp(clipindex, a)) > 0 Then
                        '***********************************
                        CntDrgs = RemsInRubric(clipindex, a)
                        'cntdrgs has seconds values as they appear in the sig list
                        For b = 0 To CntDrgs.Count - 1
                            drug = CntDrgs(b)
                            If NotExcludedAuthor(drug) Then
                                ' Pass 4, caused rubrics: every listed remedy of a rubric whose
                                ' ClipData entry has Caus set gets g_sngExpCaus times
                                ' g_sngFactorCaus; other rubrics are ignored.
                                If ClipData(clipindex, a).Caus = True Then
                                    drug.iCodeRem = drug.iCodeRem Mod 10000 'converts to Remedy_Number
                                    remfound = dcs.Find(drug.iCodeRem)

                                    If remfound > -1 Then
                                        '(***************************************************************
                                        'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                        'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                        'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                        i = 0
                                        j = UBound(repsort, 2)
                                        lowindex = -1
                                        Do While i <= j
                                            k = (i + j) \ 2
                                            Select Case StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text)
                                                Case 0
                                                    lowindex = k
                                                    Exit Do
                                                Case -1
                                                    i = k + 1
                                                Case 1
                                                    j = k - 1
                                            End Select
                                        Loop
                                        If lowindex = -1 Then
                                            For k = 0 To UBound(repsort, 2)
                                                If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                    lowindex = k
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If lowindex <> -1 Then
                                            If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                            intvalues(lowindex) = g_sngExpCaus * g_sngFactorCaus
                                        End If
                                    End If
                                End If
                            End If
                        Next b
                    End If
                Next
                For a = 0 To UBound(intvalues)
                    If intvalues(a) <> 0 Then assort(a).Val2 = assort(a).Val2 * intvalues(a)
                Next
                ReDim intvalues(0)
                remfound = -1
                'consider also Elimination Rubric
                For a = 0 To ClipSymp.GetUpperBound(1)
                    If RemCount(ClipSymp(clipindex, a)) > 0 Then
                        CntDrgs = RemsInRubric(clipindex, a)
                        For b = 0 To CntDrgs.Count - 1
                            drug = CntDrgs(b)
                            If NotExcludedAuthor(drug) Then
                                ' Pass 5, elimination rubrics: same as pass 4 but keyed on Elim
                                ' and using the elimination factors. As in every pass, a remedy
                                ' met in several such rubrics is scaled once, not once per rubric.
                                If ClipData(clipindex, a).Elim = True Then
                                    drug.iCodeRem = drug.iCodeRem Mod 10000 'converts to Remedy_Number
                                    remfound = dcs.Find(drug.iCodeRem)

                                    If remfound > -1 Then
                                        '(***************************************************************
                                        'HAVE TO FIND THE ARRAY ELEMENT LOG FACTOR
                                        'THERE PROBABLY IS A MORE EFFICIENT WAY BUT I'LL LOOP LOOK UP
                                        'A BINARY ALGORITHM MIGHT BE EVEN BETTER
                                        i = 0
                                        j = UBound(repsort, 2)
                                        lowindex = -1
                                        Do While i <= j
                                            k = (i + j) \ 2
                                            Select Case StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text)
                                                Case 0
                                                    lowindex = k
                                                    Exit Do
                                                Case -1
                                                    i = k + 1
                                                Case 1
                                                    j = k - 1
                                            End Select
                                        Loop
                                        If lowindex = -1 Then
                                            For k = 0 To UBound(repsort, 2)
                                                If StrComp(repsort(0, k), dcs(remfound).Item("Abbreviation"), CompareMethod.Text) = 0 Then
                                                    lowindex = k
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If lowindex <> -1 Then
                                            If lowindex > UBound(intvalues) Then ReDim Preserve intvalues(lowindex)
                                            intvalues(lowindex) = g_sngExpElim * g_sngFactorElim
                                        End If
                                    End If
                                End If
                            End If
                        Next b
                    End If
                Next
                ' Final apply. After it, Val2 carries the product of all five passes; for example
                ' 10 times 1.2, then 1, then 1.5 gives 18 when passes 4 and 5 left the remedy
                ' untouched.
                For a = 0 To UBound(intvalues)
                    If intvalues(a) <> 0 Then assort(a).Val2 = assort(a).Val2 * intvalues(a)
                Next
            End With

        Catch ex As Exception
        End Try
	End Sub
#End Region
    ''' <summary>
    ''' While Splitter3 is dragged, the analysis pane follows the remedy pane's height. When the
    ''' drag ends, the remedy pane is set back to the analysis pane's height, so both panes finish
    ''' level.
    ''' </summary>
    Private Sub Splitter3_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter3.SplitterMoving
        PicAna.Height = PicRem.Height
    End Sub

    Private Sub Splitter3_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter3.SplitterMoved
        PicRem.Height = PicAna.Height
    End Sub

    ''' <summary>
    ''' Splitter2 sets the remedy pane from the analysis pane both during and after the drag.
    ''' </summary>
    Private Sub Splitter2_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter2.SplitterMoving
        PicRem.Height = PicAna.Height
    End Sub

    Private Sub Splitter2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter2.SplitterMoved
        PicRem.Height = PicAna.Height
    End Sub
#Region "Printing Support"
    ''' <summary>
    ''' Index of the first rubric in the run of pages now printing; PrintPage and EndPrint use it as
    ''' the start of each alPagePrint entry.
    ''' </summary>
    Private nPrevRubStart As Integer

    ''' <summary>
    ''' Runs once per job before any page. A FromPage above 0 means a page range was chosen, and
    ''' that range is mapped through alPagePrint, which only holds entries after an earlier job has
    ''' run through EndPrint. Otherwise the whole analysis is printed and alPagePrint is rebuilt
    ''' from scratch.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        'Be careful if you change this there are two intances together

        Dim PrintDialog1 As PrintDialog
        ' Page counters restart for each job so numbering begins again at page 1.
        nPagesPrinted = 0

        nPMajor = 0
        nPMinor = 0
        'store the screen contenst in arrays so they are easy to print
        ReDim arRct(clipsymp.GetUpperBound(1))

        'Check the page size is large enough - if not invite selection of another one
        Do While PrintDocument1.PrinterSettings.DefaultPageSettings.PaperSize.Height < 700
            ' PaperSize.Height is in hundredths of an inch, so paper shorter than 7 inches is
            ' refused. The loop only exits once a tall enough size has been chosen; closing the
            ' dialog without changing it shows the message again.
            MessageBox.Show(GetLocalString("Current paper size is too small. Please select a larger size."))
            PrintDialog1 = New PrintDialog()
            PrintDialog1.Document = PrintDocument1
            PrintDialog1.ShowDialog()
        Loop
        ' The colour mode is read once per job and shared by every page.
        bColour = GetColourSetting(PrintDocument1)
        If PrintDocument1.PrinterSettings.FromPage > 0 Then
            Dim nstartpage As Integer
            Dim nendpage As Integer
            ' Page numbers are 1-based and alPagePrint is 0-based. A FromPage past the recorded
            ' pages restarts at the first page, and a ToPage past them stops at the last: with 5
            ' recorded pages, 2 to 9 prints from the start of page 2 to the end of page 5.
            If PrintDocument1.PrinterSettings.FromPage > alPagePrint.Count Then
                nstartpage = 0
            Else
                nstartpage = PrintDocument1.PrinterSettings.FromPage - 1
            End If
            If PrintDocument1.PrinterSettings.ToPage > alPagePrint.Count Then
                nendpage = alPagePrint.Count - 1
            Else
                nendpage = PrintDocument1.PrinterSettings.ToPage - 1
            End If
            ' Only the rubric range is narrowed here; nRemStart, nRemEnd and alPagePrint keep
            ' their current values in a range print.
            nStart = CType(alPagePrint.Item(nstartpage), PageArray).nRubStart
            nEnd = CType(alPagePrint.Item(nendpage), PageArray).nRubEnd

        Else
            'this is a full print
            nStart = 0
            ' A full print covers every rubric and every remedy column of tmpasSort.
            nEnd = clipsymp.GetUpperBound(1)
            nRemStart = 0
            nRemEnd = tmpasSort.GetUpperBound(1)
            'remove old page array put entries here
            alPagePrint = New ArrayList
        End If
        If bLog Then LogData("Print began")
        If bLog Then LogData(bColour.ToString)
        If bLog Then LogData(clipsymp.GetUpperBound(1))
    End Sub

    ''' <summary>
    ''' Called once per page. nStart and nRemStart as they stand on entry describe where this page
    ''' begins: nRemStart 0 means the page starts a fresh run of rubrics from the first remedy, and
    ''' anything else means it continues the same rubrics with later remedies.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'Printing
        'Haven't yet found a way to stop users changing the page format and messing up the print.
        '__________________________________________________________________
        nPagesPrinted += 1
        'This code logs the start and end data for the rubrics on each page
        '_________________________________________________________________
        Dim pgdesc As PageArray
        ' nPMinor counts the pages within one run of rubrics, restarting at 1 for each new run.
        If nRemStart = 0 Then
            'we haven't started a rubric - so increase the rubrics per page
            nPMinor = 1
        Else
            nPMinor += 1
        End If
        ' nStart 0 marks the job's first page. On each later page that starts new rubrics, the
        ' previous run's span is recorded, ending just before this page's first rubric: if the
        ' first run began at rubric 0 and this page begins at 12, the entry is 0 to 11 and
        ' nPrevRubStart becomes 12. Continuation pages add no entry.
        If nStart = 0 Then
            nPMajor = 1
            nPrevRubStart = 0
        Else
            If nRemStart = 0 Then
                'only increment when new rubric started
                nPMajor += 1
                'add the previous page to the collection of page sdata
                pgdesc.nRubStart = nPrevRubStart
                pgdesc.nRubEnd = nStart - 1
                alPagePrint.Add(pgdesc)
                nPrevRubStart = nStart
            End If
        End If
        ' A new 10 point Arial font is created for every page.
        PrtFont = New Font("Arial", 10)
        If bLog Then LogData("Printing")
        'This code creates the pages
        '_____________________________________________________________________
        e.PageSettings.Landscape = PrintDocument1.DefaultPageSettings.Landscape
        ' The page takes the document's landscape setting before DrawRepData draws it, so every
        ' page has the same orientation.
        DrawRepData(e)
        If bLog Then LogData("Print over")
    End Sub

    ''' <summary>
    ''' Runs once after the last page. The last run of rubrics never reaches the recording branch in
    ''' PrintPage, so its span is added here.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        'Log the end page reached (BOTH rubrics and remedies on the supplicated page!
        nStart = 0
        ' Restores the full rubric and remedy range so the next job starts at the beginning. It
        ' then adds the last page's alPagePrint entry.
        nEnd = clipsymp.GetUpperBound(1)
        nRemStart = 0
        nRemEnd = tmpasSort.GetUpperBound(1)
        Dim pto As PageArray
        ' The final entry runs from the last run's first rubric to the last rubric of the whole
        ' analysis: with 30 rubrics and a last run starting at 24, it is 24 to 29.
        pto.nRubStart = nPrevRubStart
        pto.nRubEnd = nEnd
        alPagePrint.Add(pto)
        If bLog Then LogData("Print finished")
    End Sub
#End Region
End Class
