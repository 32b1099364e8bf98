' Lets the user pick values from one lookup table in a checked list and writes the checked values
' into one row of a shared two-dimensional array. The caller sets strSource, clipindex and
' sCurrent before the form loads. Load uses strSource to choose the table and column, fills dt and
' the sorted view dv, and pre-checks entries found in sCurrent. The OK button looks up each
' checked entry in dv and stores a column of its row in row clipindex of the array that matches
' strSource. The other buttons check all, clear all or cancel, and closing disposes the data
' objects.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Oledb


Friend Class FrmFrequency
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' dt and dv are filled in Load and reused by the OK branch; dv is sorted on the listed column
    ''' so that Find can match list text back to a row.
    ''' </summary>
    Dim dt As DataTable
    Dim dv As DataView
    ''' <summary>
    ''' strSource is compared with localized strings to pick the category; clipindex is both the
    ''' array row to write and the suffix of the "R" key in cRepertForm; sCurrent holds values to
    ''' show checked.
    ''' </summary>
    Public strSource As String
    Public clipindex As Short
    Public sCurrent As ArrayList
	
	''' <summary>
	''' All four buttons share this handler, and the Tag of the sender selects the action: 0 is OK,
	''' 1 checks all, 2 clears all and 3 cancels.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click, Command2.Click, Command0.Click, Command3.Click
		
		Dim Index As Short = eventSender.tag
		Dim i As Short
		Dim iCount As Short 
		Dim lIndex As Integer
		
		If Index = 0 Then
            
            iCount = 0
			
			' Option Compare Text makes these string comparisons case-insensitive.
			If strSource = LocGetStr(ELocGuruStringID.HardCode35_str) Then
                
                ' The array is reallocated with a single column and slot 0 of row clipindex is
                ' emptied, so checked values start at column 1. For example, with five entries
                ' where items 2 and 4 are checked, iCount reaches 2, the second dimension grows to
                ' 2, and columns 1 and 2 receive the values while column 0 stays empty.
                ReDim asFreq(UBound(asFreq, 1), 0)
                For i = 0 To UBound(asFreq, 2)
                    asFreq(clipindex, i) = ""
                Next i
                
                For i = 0 To List1.Items.Count - 1
                    If List1.GetItemChecked(i) Then
                        iCount = iCount + 1
                        ' ReDim Preserve can only resize the last dimension, which is why
                        ' selections grow along the second one.
                        If iCount > UBound(asFreq, 2) Then ReDim Preserve asFreq(UBound(asFreq, 1), iCount)
                        ' Find searches the dv sort column; on -1 the slot keeps the default it
                        ' got from ReDim Preserve.
                        lIndex = dv.Find(List1.Items.Item(i))
                        If lIndex > -1 Then
                            asFreq(clipindex, iCount) = dv.Item(lIndex).Item(sSizeTypeText).ToString
                        End If
                    End If
                Next i
                
			ElseIf strSource = LocGetStr(ELocGuruStringID.Hardcode82_str) Then 
                
                ReDim asMiasm(UBound(asMiasm, 1), 0)
                For i = 0 To UBound(asMiasm, 2)
                    asMiasm(clipindex, i) = ""
                Next i
                
                For i = 0 To List1.Items.Count - 1
                    If List1.GetItemChecked(i) Then
                        iCount = iCount + 1
                        If iCount > UBound(asMiasm, 2) Then ReDim Preserve asMiasm(UBound(asMiasm, 1), iCount)
                        lIndex = dv.Find(List1.Items.Item(i))
                        If lIndex > -1 Then
                            ' This branch reads the second column by position rather than by a
                            ' named column.
                            asMiasm(clipindex, iCount) = dv.Item(lIndex).Item(1).ToString
                        End If
                    End If
                Next i
                
			ElseIf strSource = LocGetStr(ELocGuruStringID.Feature20_str) Then 
                
                ReDim asFamily(UBound(asFamily, 1), 0)
                For i = 0 To UBound(asFamily, 2)
                    asFamily(clipindex, i) = ""
                Next i
                
                For i = 0 To List1.Items.Count - 1
                    If List1.GetItemChecked(i) Then
                        iCount = iCount + 1
                        If iCount > UBound(asFamily, 2) Then ReDim Preserve asFamily(UBound(asFamily, 1), iCount)
                        lIndex = dv.Find(List1.Items.Item(i))
                        If lIndex > -1 Then
                            asFamily(clipindex, iCount) = dv.Item(lIndex).Item(sFamilyText).ToString
                        End If
                    End If
                Next i
                
			ElseIf strSource = LocGetStr(ELocGuruStringID.Feature25_str) Then 

                ReDim asGeneral(UBound(asGeneral, 1), 0)
                For i = 0 To UBound(asGeneral, 2)
                    asGeneral(clipindex, i) = ""
                Next i
                
                For i = 0 To List1.Items.Count - 1
                    If List1.GetItemChecked(i) Then
                        iCount = iCount + 1
                        If iCount > UBound(asGeneral, 2) Then ReDim Preserve asGeneral(UBound(asGeneral, 1), iCount)
                        lIndex = dv.Find(List1.Items.Item(i))
                        If lIndex > -1 Then
                            asGeneral(clipindex, iCount) = dv.Item(lIndex).Item(sGeneralsText).ToString
                        End If
                    End If
                Next i

            ElseIf strSource = LocGetStr(ELocGuruStringID.Feature24_str) Then 

                ReDim asState(UBound(asState, 1), 0)
                For i = 0 To UBound(asState, 2)
                    asState(clipindex, i) = ""
                Next i

                For i = 0 To List1.Items.Count - 1
                    If List1.GetItemChecked(i) Then
                        iCount = iCount + 1
                        If iCount > UBound(asState, 2) Then ReDim Preserve asState(UBound(asState, 1), iCount)
                        lIndex = dv.Find(List1.Items.Item(i))
                        If lIndex > -1 Then
                            asState(clipindex, iCount) = dv.Item(lIndex).Item(sStateTypeText).ToString
                        End If
                    End If
                Next i
			End If
            
			' The form closes only after the array has been written.
			Me.Close()
            
		ElseIf Index = 2 Then 
            
            For i = 0 To List1.Items.Count - 1
                List1.SetItemChecked(i, False)
            Next i
            
		ElseIf Index = 1 Then 
            
            For i = 0 To List1.Items.Count - 1
                List1.SetItemChecked(i, True)
            Next i
            
		ElseIf Index = 3 Then 
            
            Me.Close() 
            
            ' Cancel resets combo3 on the form stored in cRepertForm under "R" & clipindex to its
            ' first entry; this runs after the Close call returns.
            cRepertForm.Item("R" & clipindex).combo3.selectedindex = 0
            
            
		End If
	End Sub
	
	Private Sub FrmFrequency_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim dblRet As Double

		' F1 opens the help file in hh.exe, maximized and focused, without waiting; the path is
		' wrapped in Chr(34) quotes so spaces in it survive.
		If KeyCode = System.Windows.Forms.Keys.F1 Then
			'Help
			dblRet = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus, False, -1)
			KeyCode = 0
		End If
	End Sub
	
	Private Sub FrmFrequency_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim strTable, sSource As String
		Dim i As Integer
		Dim iCount As Integer
		Dim idx As Integer
       	
		strTable = ""
		sSource = ""
        
        Call SetLocalText(Me)

        ' strTable is both the column name and the sort key, and sSource is the table name; if no
        ' branch matches, both stay empty.
        If strSource = LocGetStr(ELocGuruStringID.HardCode35_str) Then
            strTable = sSizeTypeText
            sSource = "Sizes"
        ElseIf strSource = LocGetStr(ELocGuruStringID.Hardcode82_str) Then 
            
            strTable = sMiasmTypeText
            sSource = "Miasm Types"
        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature20_str) Then 
            
            strTable = sFamilyText
            sSource = "families"
        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature25_str) Then 
            
            strTable = sGeneralsText
            sSource = "Generals"
        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature24_str) Then 

            strTable = sStateTypeText
            sSource = "States"
        End If
          
        
		' Rows with a null in the chosen column are excluded, so each list entry has text.
		OledbCommand1 = New OleDbCommand("SELECT * FROM [" & sSource & "] WHERE Not IsNull([" & strTable & "]);", OledbConnection1)
        dt = New datatable()
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New dataview(dt)
        ' Find in Command1_Click depends on this sort.
        dv.Sort = "[" & strTable & "]"
        
		If dv.Count > 0 Then
			With dv
				idx = 0
				For i = 0 To .Count - 1
					' Rows whose second column reads "Not Assigned" in any case are left out of
					' the list.
					If StrComp(CStr(.Item(i).Item(1)), "Not Assigned", VB.CompareMethod.Text) <> 0 Then
                        ' Add returns the new item's index, which is then used to set its check
                        ' state.
                        iCount = List1.Items.Add(.Item(i).Item(strTable))
                        If strSource = LocGetStr(ELocGuruStringID.HardCode35_str) Then
                            List1.SetItemChecked(iCount, False)
                            ' An entry starts checked only when its value is already in sCurrent.
                            If sCurrent.Contains(.Item(i).Item(strTable)) = True Then
                                List1.SetItemChecked(iCount, True)
                            End If
                        ElseIf strSource = LocGetStr(ELocGuruStringID.Hardcode82_str) Then 
                            List1.SetItemChecked(iCount, False)
                            If sCurrent.Contains(.Item(i).Item(strTable)) = True Then
                                List1.SetItemChecked(iCount, True)
                            End If
                        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature20_str) Then 
                            List1.SetItemChecked(iCount, False)
                            If sCurrent.Contains(.Item(i).Item(strTable)) = True Then
                                List1.SetItemChecked(iCount, True)
                            End If
                        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature25_str) Then 
                            List1.SetItemChecked(iCount, False)
                            If sCurrent.Contains(.Item(i).Item(strTable)) = True Then
                                List1.SetItemChecked(iCount, True)
                            End If
                        ElseIf strSource = LocGetStr(ELocGuruStringID.Feature24_str) Then 
                            List1.SetItemChecked(iCount, False)
                            If sCurrent.Contains(.Item(i).Item(strTable)) = True Then
                                List1.SetItemChecked(iCount, True)
                            End If
                        End If
					
                        ' The row whose second column equals "Ringworm" is always shown unchecked,
                        ' overriding sCurrent.
                        If .Item(i).Item(1) = "Ringworm" Then List1.SetItemChecked(iCount, False)
                        idx = idx + 1
                    End If
				Next i
			End With
		Else
			' With no rows, the list is left empty.
			List1.Items.Clear()
		End If
        
        ' The title is set only when strSource equals one of these literal names; otherwise it
        ' keeps the text from SetLocalText.
        If strSource = "Sizes" Then
            Me.Text = LocGetStr(ELocGuruStringID.Feature22_str)
        ElseIf strSource = "Miasmatic" Then
            Me.Text = LocGetStr(ELocGuruStringID.Feature23_str)
        ElseIf strSource = "Families" Then
            Me.Text = LocGetStr(ELocGuruStringID.Feature20_str)
        ElseIf strSource = "Generals" Then
            Me.Text = LocGetStr(ELocGuruStringID.Feature25_str)
        ElseIf strSource = "States" Then
            Me.Text = LocGetStr(ELocGuruStringID.Feature24_str)
        End If
        
	End Sub
	
	''' <summary>
	''' Releases the data objects created in Load, each checked for Nothing first so that none is
	''' disposed if it was never created.
	''' </summary>
	Private Sub FrmFrequency_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
	
        If Not IsNothing(dt) Then
            dt.Dispose()
        End If
        If Not IsNothing(dv) Then
            dv.Dispose()
        End If
        If Not IsNothing(OledbDataAdapter1) Then
            OledbDataAdapter1.Dispose()
        End If
        If Not IsNothing(OledbCommand1) Then
            OledbCommand1.Dispose()
        End If


    End Sub
End Class
