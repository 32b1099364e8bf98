<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCRemedy
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents PicRemedy As System.Windows.Forms.PictureBox
    Friend WithEvents LstFamily As System.Windows.Forms.ListBox
    Friend WithEvents PicBrowse As System.Windows.Forms.PictureBox
    Friend WithEvents PicSearch As System.Windows.Forms.PictureBox
    Friend WithEvents LblFamily As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCRemedy))
        Me.PicRemedy = New System.Windows.Forms.PictureBox()
        Me.LstFamily = New System.Windows.Forms.ListBox()
        Me.LblFamily = New System.Windows.Forms.Label()
        Me.PicBrowse = New System.Windows.Forms.PictureBox()
        Me.PicSearch = New System.Windows.Forms.PictureBox()
        CType(Me.PicRemedy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicRemedy
        '
        Me.PicRemedy.BackColor = System.Drawing.Color.White
        Me.PicRemedy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicRemedy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicRemedy.Location = New System.Drawing.Point(0, 0)
        Me.PicRemedy.Name = "PicRemedy"
        Me.PicRemedy.Size = New System.Drawing.Size(150, 150)
        Me.PicRemedy.TabIndex = 0
        Me.PicRemedy.TabStop = False
        '
        'LstFamily
        '
        Me.LstFamily.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LstFamily.Location = New System.Drawing.Point(0, 94)
        Me.LstFamily.Name = "LstFamily"
        Me.LstFamily.Size = New System.Drawing.Size(150, 56)
        Me.LstFamily.TabIndex = 1
        Me.LstFamily.TabStop = False
        '
        'LblFamily
        '
        Me.LblFamily.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LblFamily.Location = New System.Drawing.Point(0, 78)
        Me.LblFamily.Name = "LblFamily"
        Me.LblFamily.Size = New System.Drawing.Size(150, 16)
        Me.LblFamily.TabIndex = 2
        '
        'PicBrowse
        '
        Me.PicBrowse.Image = CType(resources.GetObject("picBrowse.Image"), System.Drawing.Image)
        Me.PicBrowse.InitialImage = Nothing
        Me.PicBrowse.Location = New System.Drawing.Point(15, 3)
        Me.PicBrowse.Name = "picBrowse"
        Me.PicBrowse.Size = New System.Drawing.Size(80, 40)
        Me.PicBrowse.TabIndex = 3
        Me.PicBrowse.TabStop = False
        Me.PicBrowse.Visible = False
        '
        'PicSearch
        '
        Me.PicSearch.Image = CType(resources.GetObject("picSearch.Image"), System.Drawing.Image)
        Me.PicSearch.InitialImage = Nothing
        Me.PicSearch.Location = New System.Drawing.Point(51, 51)
        Me.PicSearch.Name = "picSearch"
        Me.PicSearch.Size = New System.Drawing.Size(80, 40)
        Me.PicSearch.TabIndex = 4
        Me.PicSearch.TabStop = False
        Me.PicSearch.Visible = False
        '
        'UCRemedy
        '
        Me.Controls.Add(Me.PicSearch)
        Me.Controls.Add(Me.PicBrowse)
        Me.Controls.Add(Me.LblFamily)
        Me.Controls.Add(Me.LstFamily)
        Me.Controls.Add(Me.PicRemedy)
        Me.Name = "UCRemedy"
        CType(Me.PicRemedy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
