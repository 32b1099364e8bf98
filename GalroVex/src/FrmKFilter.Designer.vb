Partial Class FrmKFilter

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Treeview2 As System.Windows.Forms.TreeView
    Friend WithEvents Treeview3 As System.Windows.Forms.TreeView
    Friend WithEvents Treeview4 As System.Windows.Forms.TreeView
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents Button1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As System.Windows.Forms.PictureBox
    Friend WithEvents Button4 As System.Windows.Forms.PictureBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmKFilter))
        Me.Treeview2 = New System.Windows.Forms.TreeView()
        Me.Treeview3 = New System.Windows.Forms.TreeView()
        Me.Treeview4 = New System.Windows.Forms.TreeView()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.Button1 = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.PictureBox()
        Me.Button3 = New System.Windows.Forms.PictureBox()
        Me.Button4 = New System.Windows.Forms.PictureBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'Treeview2
        '
        Me.Treeview2.CheckBoxes = True
        Me.Treeview2.ImageIndex = -1
        Me.Treeview2.Location = New System.Drawing.Point(600, 0)
        Me.Treeview2.Name = "Treeview2"
        Me.Treeview2.SelectedImageIndex = -1
        Me.Treeview2.Size = New System.Drawing.Size(200, 250)
        Me.Treeview2.TabIndex = 4
        '
        'Treeview3
        '
        Me.Treeview3.CheckBoxes = True
        Me.Treeview3.ImageIndex = -1
        Me.Treeview3.Location = New System.Drawing.Point(200, 254)
        Me.Treeview3.Name = "Treeview3"
        Me.Treeview3.SelectedImageIndex = -1
        Me.Treeview3.Size = New System.Drawing.Size(200, 250)
        Me.Treeview3.TabIndex = 6
        '
        'Treeview4
        '
        Me.Treeview4.CheckBoxes = True
        Me.Treeview4.ImageIndex = -1
        Me.Treeview4.Location = New System.Drawing.Point(600, 254)
        Me.Treeview4.Name = "Treeview4"
        Me.Treeview4.SelectedImageIndex = -1
        Me.Treeview4.Size = New System.Drawing.Size(200, 250)
        Me.Treeview4.TabIndex = 8
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(0, 230)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(200, 23)
        Me.LinkLabel1.TabIndex = 9
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Minerals"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(400, 230)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(200, 23)
        Me.LinkLabel2.TabIndex = 10
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Plants"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Location = New System.Drawing.Point(0, 484)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(200, 23)
        Me.LinkLabel3.TabIndex = 11
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Animals"
        Me.LinkLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Location = New System.Drawing.Point(400, 484)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(200, 23)
        Me.LinkLabel4.TabIndex = 12
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "Other Energies"
        Me.LinkLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(200, 230)
        Me.Button1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Button1.TabIndex = 13
        Me.Button1.TabStop = False
        Me.Button1.Tag = "Minerals"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(400, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(200, 230)
        Me.Button2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Button2.TabIndex = 14
        Me.Button2.TabStop = False
        Me.Button2.Tag = "Plants"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(0, 254)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(200, 230)
        Me.Button3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Button3.TabIndex = 15
        Me.Button3.TabStop = False
        Me.Button3.Tag = "Animals"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(400, 254)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(200, 230)
        Me.Button4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Button4.TabIndex = 16
        Me.Button4.TabStop = False
        Me.Button4.Tag = "Other Energies"
        '
        'Button5
        '
        Me.Button5.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button5.Location = New System.Drawing.Point(608, 512)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(184, 23)
        Me.Button5.TabIndex = 20
        Me.Button5.Text = "Cancel"
        '
        'Button6
        '
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button6.Location = New System.Drawing.Point(408, 512)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(184, 23)
        Me.Button6.TabIndex = 19
        Me.Button6.Text = "Clear"
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button7.Location = New System.Drawing.Point(208, 512)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(184, 23)
        Me.Button7.TabIndex = 18
        Me.Button7.Text = "Filter"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(200, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(200, 250)
        Me.TreeView1.TabIndex = 21
        '
        'frmKFilter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button5
        Me.ClientSize = New System.Drawing.Size(854, 548)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Treeview4)
        Me.Controls.Add(Me.Treeview3)
        Me.Controls.Add(Me.Treeview2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kingdoms"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
