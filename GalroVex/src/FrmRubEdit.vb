''' <summary>
''' Edits one rubric of a clipboard, ClipSymp(clipindex, index) with its ClipData: the weight
''' (0 to 5) and the eliminative, rule-out and causative marks. Eliminative and rule-out exclude
''' each other, as in the clipboard's own menu. OK writes them back and marks the clipboards as
''' changed.
''' </summary>
Public Class FrmRubEdit
    Inherits System.Windows.Forms.Form

    Friend clipindex As Integer
    Friend index As Integer
    Private Label1 As New Label With {.Location = New Point(12, 10), .Size = New Size(356, 48)}
    Private NumericUpDown1 As New NumericUpDown With {.Location = New Point(96, 66), .Size = New Size(60, 20), .Minimum = 0, .Maximum = 5}
    Private WithEvents ChkElim As New CheckBox With {.Location = New Point(12, 96), .Size = New Size(170, 20)}
    Private WithEvents ChkRuleOut As New CheckBox With {.Location = New Point(190, 96), .Size = New Size(170, 20)}
    Private ChkCaus As New CheckBox With {.Location = New Point(12, 120), .Size = New Size(170, 20)}
    Private WithEvents Button1 As New Button With {.Location = New Point(212, 150), .Size = New Size(75, 23)}
    Private Button2 As New Button With {.Location = New Point(293, 150), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(380, 186)
        Me.Text = GetLocalString("Edit rubric")
        ChkElim.Text = GetLocalString("Eliminative")
        ChkRuleOut.Text = GetLocalString("Rule Out")
        ChkCaus.Text = GetLocalString("Causative")
        Button1.Text = GetLocalString("OK")
        Button2.Text = GetLocalString("Cancel")
        Me.Controls.AddRange(New Control() {Label1, NumericUpDown1, ChkElim, ChkRuleOut, ChkCaus, Button1, Button2,
            New Label With {.Text = GetLocalString("Weight"), .Location = New Point(12, 68), .AutoSize = True}})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
    End Sub

    Private Sub FrmRubEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Dim s As String = ClipSymp(clipindex, index).strRubric
            If Not IsNothing(s) AndAlso s.IndexOf(vbNullChar) > -1 Then s = s.Substring(0, s.IndexOf(vbNullChar))
            Label1.Text = s
            With ClipData(clipindex, index)
                NumericUpDown1.Value = Math.Max(0, Math.Min(5, CInt(.Weight)))
                ChkElim.Checked = .Elim
                ChkRuleOut.Checked = .RuleOut
                ChkCaus.Checked = .Caus
            End With
        Catch
            ' No such rubric: nothing can be edited.
            Button1.Enabled = False
        End Try
    End Sub

    Private Sub ChkElim_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkElim.CheckedChanged
        If ChkElim.Checked Then ChkRuleOut.Checked = False
    End Sub

    Private Sub ChkRuleOut_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkRuleOut.CheckedChanged
        If ChkRuleOut.Checked Then ChkElim.Checked = False
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ClipData(clipindex, index).Weight = CShort(NumericUpDown1.Value)
        ClipData(clipindex, index).Elim = ChkElim.Checked
        ClipData(clipindex, index).RuleOut = ChkRuleOut.Checked
        ClipData(clipindex, index).Caus = ChkCaus.Checked
        bChangedClipboards = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
