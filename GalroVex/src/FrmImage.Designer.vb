<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImage
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents ImgRemedy As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImage))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ImgRemedy = New System.Windows.Forms.PictureBox()
        Me.TbSound = New System.Windows.Forms.Panel()
        Me.TbScroll = New System.Windows.Forms.TrackBar()
        Me.TbVol = New System.Windows.Forms.TrackBar()
        Me.PicVol = New System.Windows.Forms.PictureBox()
        Me.BPlay = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.ImgRemedy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TbSound.SuspendLayout()
        CType(Me.TbScroll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbVol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TbVol.SuspendLayout()
        CType(Me.PicVol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'ImgRemedy
        '
        Me.ImgRemedy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgRemedy.Location = New System.Drawing.Point(0, 0)
        Me.ImgRemedy.Name = "ImgRemedy"
        Me.ImgRemedy.Size = New System.Drawing.Size(371, 245)
        Me.ImgRemedy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgRemedy.TabIndex = 10
        Me.ImgRemedy.TabStop = False
        '
        'TbSound
        '
        Me.TbSound.Controls.Add(Me.TbScroll)
        Me.TbSound.Controls.Add(Me.TbVol)
        Me.TbSound.Controls.Add(Me.BPlay)
        Me.TbSound.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TbSound.Location = New System.Drawing.Point(0, 248)
        Me.TbSound.Name = "TbSound"
        Me.TbSound.Size = New System.Drawing.Size(371, 42)
        Me.TbSound.TabIndex = 0
        '
        'TbScroll
        '
        Me.TbScroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbScroll.Location = New System.Drawing.Point(161, 0)
        Me.TbScroll.Name = "TbScroll"
        Me.TbScroll.Size = New System.Drawing.Size(210, 42)
        Me.TbScroll.TabIndex = 2
        Me.TbScroll.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TbVol
        '
        Me.TbVol.Controls.Add(Me.PicVol)
        Me.TbVol.Dock = System.Windows.Forms.DockStyle.Left
        Me.TbVol.Location = New System.Drawing.Point(41, 0)
        Me.TbVol.Name = "TbVol"
        Me.TbVol.Size = New System.Drawing.Size(120, 42)
        Me.TbVol.TabIndex = 1
        Me.TbVol.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'PicVol
        '
        Me.PicVol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicVol.Image = CType(resources.GetObject("PicVol.Image"), System.Drawing.Image)
        Me.PicVol.Location = New System.Drawing.Point(0, 0)
        Me.PicVol.Name = "PicVol"
        Me.PicVol.Size = New System.Drawing.Size(120, 42)
        Me.PicVol.TabIndex = 3
        Me.PicVol.TabStop = False
        '
        'BPlay
        '
        Me.BPlay.Dock = System.Windows.Forms.DockStyle.Left
        Me.BPlay.FlatAppearance.BorderSize = 0
        Me.BPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BPlay.ImageIndex = 0
        Me.BPlay.ImageList = Me.ImageList1
        Me.BPlay.Location = New System.Drawing.Point(0, 0)
        Me.BPlay.Name = "BPlay"
        Me.BPlay.Size = New System.Drawing.Size(41, 42)
        Me.BPlay.TabIndex = 0
        Me.BPlay.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BPlay.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "pause.png")
        Me.ImageList1.Images.SetKeyName(1, "play.png")
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(371, 248)
        Me.Panel1.TabIndex = 11
        Me.Panel1.Visible = False
        '
        'FrmImage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(371, 290)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TbSound)
        Me.Controls.Add(Me.ImgRemedy)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImage"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Image"
        CType(Me.ImgRemedy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TbSound.ResumeLayout(False)
        Me.TbSound.PerformLayout()
        CType(Me.TbScroll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbVol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TbVol.ResumeLayout(False)
        CType(Me.PicVol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TbScroll As System.Windows.Forms.TrackBar
    Friend WithEvents TbVol As System.Windows.Forms.TrackBar
    Friend WithEvents BPlay As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PicVol As System.Windows.Forms.PictureBox
    Friend WithEvents TbSound As System.Windows.Forms.Panel
End Class
