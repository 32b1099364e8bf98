Imports System.Drawing.Printing

''' <summary>
''' Shows an RTF file (family, kingdom and state sheets, a patient's history) read-only and prints it
''' through PrintDocument1.
''' </summary>
Public Class FrmTxtView
    Inherits System.Windows.Forms.Form

    Friend sFilename As String = ""
    Friend WithEvents RichTextBox1 As New RichTextBoxEx With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = Color.White}
    Friend WithEvents PrintDocument1 As New PrintDocument

    Public Sub New()
        Me.Size = New Size(800, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(RichTextBox1)
        RichTextBox1.PrintPages(PrintDocument1)
    End Sub

    Private Sub FrmTxtView_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = IO.Path.GetFileNameWithoutExtension(sFilename)
        RichTextBox1.BringToFront()
        If IO.File.Exists(sFilename) Then RichTextBox1.LoadFile(sFilename, RichTextBoxStreamType.RichText)
    End Sub
End Class
