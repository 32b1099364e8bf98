<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInsight
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents PicTooltip As System.Windows.Forms.PictureBox
    Public WithEvents TmrAnim As System.Windows.Forms.Timer
    Public WithEvents LstRemedy As System.Windows.Forms.ListBox
    Public WithEvents Lstfamily As System.Windows.Forms.ListBox
    Public WithEvents LstState As System.Windows.Forms.ListBox
    Friend WithEvents PnlPref As System.Windows.Forms.Panel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Public WithEvents SsFont0 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInsight))
        Me.PicTooltip = New System.Windows.Forms.PictureBox()
        Me.TmrAnim = New System.Windows.Forms.Timer(Me.components)
        Me.LstRemedy = New System.Windows.Forms.ListBox()
        Me.Lstfamily = New System.Windows.Forms.ListBox()
        Me.LstState = New System.Windows.Forms.ListBox()
        Me.PnlPref = New System.Windows.Forms.Panel()
        Me.SsFont0 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        CType(Me.PicTooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlPref.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicTooltip
        '
        Me.PicTooltip.BackColor = System.Drawing.SystemColors.Info
        Me.PicTooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicTooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicTooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicTooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicTooltip.Location = New System.Drawing.Point(192, 24)
        Me.PicTooltip.Name = "PicTooltip"
        Me.PicTooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicTooltip.Size = New System.Drawing.Size(135, 49)
        Me.PicTooltip.TabIndex = 3
        Me.PicTooltip.TabStop = False
        Me.PicTooltip.Visible = False
        '
        'TmrAnim
        '
        Me.TmrAnim.Interval = 10
        '
        'LstRemedy
        '
        Me.LstRemedy.BackColor = System.Drawing.Color.White
        Me.LstRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstRemedy.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstRemedy.ItemHeight = 14
        Me.LstRemedy.Location = New System.Drawing.Point(147, 90)
        Me.LstRemedy.Name = "LstRemedy"
        Me.LstRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstRemedy.Size = New System.Drawing.Size(134, 256)
        Me.LstRemedy.Sorted = True
        Me.LstRemedy.TabIndex = 2
        '
        'Lstfamily
        '
        Me.Lstfamily.BackColor = System.Drawing.Color.White
        Me.Lstfamily.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lstfamily.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstfamily.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lstfamily.ItemHeight = 14
        Me.Lstfamily.Location = New System.Drawing.Point(290, 20)
        Me.Lstfamily.Name = "Lstfamily"
        Me.Lstfamily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstfamily.Size = New System.Drawing.Size(134, 326)
        Me.Lstfamily.TabIndex = 1
        '
        'LstState
        '
        Me.LstState.BackColor = System.Drawing.Color.White
        Me.LstState.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstState.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstState.ItemHeight = 14
        Me.LstState.Location = New System.Drawing.Point(4, 20)
        Me.LstState.Name = "LstState"
        Me.LstState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstState.Size = New System.Drawing.Size(134, 326)
        Me.LstState.TabIndex = 0
        '
        'PnlPref
        '
        Me.PnlPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPref.Controls.Add(Me.SsFont0)
        Me.PnlPref.Location = New System.Drawing.Point(296, 296)
        Me.PnlPref.Name = "PnlPref"
        Me.PnlPref.Size = New System.Drawing.Size(128, 48)
        Me.PnlPref.TabIndex = 34
        '
        'SsFont0
        '
        Me.SsFont0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont0.Location = New System.Drawing.Point(8, 8)
        Me.SsFont0.Name = "SsFont0"
        Me.SsFont0.Size = New System.Drawing.Size(107, 24)
        Me.SsFont0.TabIndex = 150
        Me.SsFont0.Tag = "12"
        Me.SsFont0.Text = "Font"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripSplitButton1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 356)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(426, 22)
        Me.StatusStrip1.TabIndex = 42
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(322, 17)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSplitButton1.DropDownButtonWidth = 0
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(89, 20)
        Me.ToolStripSplitButton1.Text = "Preferences"
        Me.ToolStripSplitButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripSplitButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'FrmInsight
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(426, 378)
        Me.Controls.Add(Me.PnlPref)
        Me.Controls.Add(Me.PicTooltip)
        Me.Controls.Add(Me.LstRemedy)
        Me.Controls.Add(Me.Lstfamily)
        Me.Controls.Add(Me.LstState)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 406)
        Me.Name = "FrmInsight"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Insights"
        CType(Me.PicTooltip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlPref.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
