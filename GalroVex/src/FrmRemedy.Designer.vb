Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRemedy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents VsbScroll As System.Windows.Forms.VScrollBar
    Public WithEvents Toolbar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VsbScroll = New System.Windows.Forms.VScrollBar
        Me.Toolbar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'vsbScroll
        '
        Me.VsbScroll.Cursor = System.Windows.Forms.Cursors.Default
        Me.VsbScroll.Dock = System.Windows.Forms.DockStyle.Right
        Me.VsbScroll.LargeChange = 1
        Me.VsbScroll.Location = New System.Drawing.Point(349, 30)
        Me.VsbScroll.Maximum = 32767
        Me.VsbScroll.Name = "vsbScroll"
        Me.VsbScroll.Size = New System.Drawing.Size(16, 210)
        Me.VsbScroll.TabIndex = 2
        Me.VsbScroll.TabStop = True
        '
        'Toolbar1
        '
        Me.Toolbar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1})
        Me.Toolbar1.ButtonSize = New System.Drawing.Size(72, 24)
        Me.Toolbar1.DropDownArrows = True
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.ShowToolTips = True
        Me.Toolbar1.Size = New System.Drawing.Size(365, 30)
        Me.Toolbar1.TabIndex = 1
        Me.Toolbar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Text = "Close"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.White
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Picture1.Location = New System.Drawing.Point(0, 30)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(349, 210)
        Me.Picture1.TabIndex = 3
        Me.Picture1.TabStop = False
        '
        'frmRemedy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(365, 240)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.VsbScroll)
        Me.Controls.Add(Me.Toolbar1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemedy"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remedy"
        Me.ResumeLayout(False)

    End Sub

End Class
