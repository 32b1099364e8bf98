' Incremental search that selects the first List1 row matching the text typed into TextBox1.
' Numeric input is matched exactly against each row's main text. Other input is tried first with
' the list's own text search and then as an exact or leading match on the row's second column.
' Option Compare Text makes the plain "=" comparisons below ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports C1.C1Zip
Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every keystroke starts over: the old selection is cleared, then at most one row is selected,
    ''' and the handler leaves as soon as it finds a match.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.TextChanged
        Dim i, l As Integer
        Dim t1, t2 As String
        Dim oItem As System.Windows.Forms.ListViewItem

        ' Locate first match, if any, i.e. a "leftmost matching substring"
        ' Deselect all items in list
        For Each oItem In List1.Items
            oItem.Selected = False
        Next
        ' A numeric entry must equal the whole row text, so typing "12" does not select a row
        ' whose text is "123".
        If IsNumeric(TextBox1.Text) Then
            For Each oItem In List1.Items
                If oItem.Text = TextBox1.Text Then
                    oItem.Selected = True
                    oItem.EnsureVisible()
                    Exit Sub
                End If
            Next
        Else
            ' FindItemWithText matches rows whose text starts with the input. When it finds one,
            ' that row is scrolled to the top and the column search is skipped.
            oItem = List1.FindItemWithText(TextBox1.Text)
            If Not IsNothing(oItem) Then
                oItem.Selected = True
                List1.TopItem = oItem
                List1.TopItem = oItem
            Else
                For Each oItem In List1.Items
                    t1 = oItem.SubItems(1).Text
                    t2 = TextBox1.Text
                    ' The length difference picks the test. With the column "Smithson" and the
                    ' input "smi", l = 5, so the first 3 characters are compared. A negative l
                    ' means the input is longer than the column, so that row can never match.
                    l = t1.Length - t2.Length
                    Select Case l
                        Case 0
                            If String.Compare(t1, t2, True) = 0 Then
                                oItem.Selected = True
                                List1.TopItem = oItem
                                oItem.EnsureVisible()
                                Exit Sub
                            End If
                        Case Is > 0
                            If String.Compare(t1.Substring(0, t2.Length), t2, True) = 0 Then
                                oItem.Selected = True
                                List1.TopItem = oItem
                                Exit Sub
                            End If
                    End Select
                Next
            End If
        End If
    End Sub


End Class
