''' <summary>
''' Shows one rubric with its remedies (filled by LoadRubricView): the rubric's name and remedy
''' count in ToolStripLabel1 and the remedies, graded by font, in RichTextBox1.
''' </summary>
Public Class FrmRubric
    Inherits System.Windows.Forms.Form

    Friend RichTextBox1 As New RichTextBoxEx With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = Color.White}
    Friend ToolStrip1 As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
    Friend ToolStripLabel1 As New ToolStripLabel

    Public Sub New()
        Me.Size = New Size(520, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.Text = GetLocalString("Rubric")
        ToolStrip1.Items.Add(ToolStripLabel1)
        Me.Controls.Add(RichTextBox1)
        Me.Controls.Add(ToolStrip1)
    End Sub

    Private Sub FrmRubric_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
