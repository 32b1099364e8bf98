Imports System.ComponentModel
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCVPatient
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public WithEvents TxtID As System.Windows.Forms.TextBox
	Public WithEvents TxtFirstName As System.Windows.Forms.TextBox
	Public WithEvents TxtAddressLine1 As System.Windows.Forms.TextBox
	Public WithEvents TxtAddressLine2 As System.Windows.Forms.TextBox
	Public WithEvents TxtZip As System.Windows.Forms.TextBox
	Public WithEvents TxtCountry As System.Windows.Forms.TextBox
	Public WithEvents TxtOtherName As System.Windows.Forms.TextBox
	Public WithEvents TxtLastName As System.Windows.Forms.TextBox
	Public WithEvents CmbSex As System.Windows.Forms.ComboBox
	Public WithEvents TxtCity As System.Windows.Forms.TextBox
	Public WithEvents TxtMobile As System.Windows.Forms.TextBox
	Public WithEvents TxtEmail As System.Windows.Forms.TextBox
	Public WithEvents TxtPhone As System.Windows.Forms.TextBox
	Public WithEvents TxtNotes As System.Windows.Forms.TextBox
	Public WithEvents BtnCancel As System.Windows.Forms.Button
	Public WithEvents BtnOK As System.Windows.Forms.Button
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents TxtOccupation As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents TxtDiagnosis1 As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents TxtSSID As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents TxtDiagnosis2 As System.Windows.Forms.TextBox
    Public WithEvents TxtDiagnosis3 As System.Windows.Forms.TextBox
    Friend WithEvents UcDate1 As UCDateCtl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtID = New System.Windows.Forms.TextBox()
        Me.TxtFirstName = New System.Windows.Forms.TextBox()
        Me.TxtAddressLine1 = New System.Windows.Forms.TextBox()
        Me.TxtAddressLine2 = New System.Windows.Forms.TextBox()
        Me.TxtZip = New System.Windows.Forms.TextBox()
        Me.TxtCountry = New System.Windows.Forms.TextBox()
        Me.TxtOtherName = New System.Windows.Forms.TextBox()
        Me.TxtLastName = New System.Windows.Forms.TextBox()
        Me.CmbSex = New System.Windows.Forms.ComboBox()
        Me.TxtCity = New System.Windows.Forms.TextBox()
        Me.TxtMobile = New System.Windows.Forms.TextBox()
        Me.TxtEmail = New System.Windows.Forms.TextBox()
        Me.TxtPhone = New System.Windows.Forms.TextBox()
        Me.TxtNotes = New System.Windows.Forms.TextBox()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtOccupation = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TxtDiagnosis1 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtDiagnosis2 = New System.Windows.Forms.TextBox()
        Me.TxtDiagnosis3 = New System.Windows.Forms.TextBox()
        Me.TxtSSID = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.UcDate1 = New GalroVex.UCDateCtl()
        Me.SuspendLayout()
        '
        'TxtID
        '
        Me.TxtID.AcceptsReturn = True
        Me.TxtID.AutoSize = False
        Me.TxtID.BackColor = System.Drawing.SystemColors.Window
        Me.TxtID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtID.Location = New System.Drawing.Point(33, 20)
        Me.TxtID.MaxLength = 0
        Me.TxtID.Name = "txtID"
        Me.TxtID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtID.Size = New System.Drawing.Size(41, 19)
        Me.TxtID.TabIndex = 30
        Me.TxtID.Text = ""
        '
        'TxtFirstName
        '
        Me.TxtFirstName.AcceptsReturn = True
        Me.TxtFirstName.AutoSize = False
        Me.TxtFirstName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFirstName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFirstName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFirstName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFirstName.Location = New System.Drawing.Point(180, 20)
        Me.TxtFirstName.MaxLength = 0
        Me.TxtFirstName.Name = "txtFirstName"
        Me.TxtFirstName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFirstName.Size = New System.Drawing.Size(101, 19)
        Me.TxtFirstName.TabIndex = 3
        Me.TxtFirstName.Text = ""
        '
        'TxtAddressLine1
        '
        Me.TxtAddressLine1.AcceptsReturn = True
        Me.TxtAddressLine1.AutoSize = False
        Me.TxtAddressLine1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAddressLine1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAddressLine1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAddressLine1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAddressLine1.Location = New System.Drawing.Point(33, 56)
        Me.TxtAddressLine1.MaxLength = 0
        Me.TxtAddressLine1.Name = "txtAddressLine1"
        Me.TxtAddressLine1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAddressLine1.Size = New System.Drawing.Size(349, 19)
        Me.TxtAddressLine1.TabIndex = 7
        Me.TxtAddressLine1.Text = ""
        '
        'TxtAddressLine2
        '
        Me.TxtAddressLine2.AcceptsReturn = True
        Me.TxtAddressLine2.AutoSize = False
        Me.TxtAddressLine2.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAddressLine2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAddressLine2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAddressLine2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAddressLine2.Location = New System.Drawing.Point(33, 76)
        Me.TxtAddressLine2.MaxLength = 0
        Me.TxtAddressLine2.Name = "txtAddressLine2"
        Me.TxtAddressLine2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAddressLine2.Size = New System.Drawing.Size(349, 19)
        Me.TxtAddressLine2.TabIndex = 8
        Me.TxtAddressLine2.Text = ""
        '
        'TxtZip
        '
        Me.TxtZip.AcceptsReturn = True
        Me.TxtZip.AutoSize = False
        Me.TxtZip.BackColor = System.Drawing.SystemColors.Window
        Me.TxtZip.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtZip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtZip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtZip.Location = New System.Drawing.Point(168, 112)
        Me.TxtZip.MaxLength = 0
        Me.TxtZip.Name = "txtZip"
        Me.TxtZip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtZip.Size = New System.Drawing.Size(101, 19)
        Me.TxtZip.TabIndex = 12
        Me.TxtZip.Text = ""
        '
        'TxtCountry
        '
        Me.TxtCountry.AcceptsReturn = True
        Me.TxtCountry.AutoSize = False
        Me.TxtCountry.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCountry.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCountry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCountry.Location = New System.Drawing.Point(272, 112)
        Me.TxtCountry.MaxLength = 0
        Me.TxtCountry.Name = "txtCountry"
        Me.TxtCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCountry.Size = New System.Drawing.Size(112, 19)
        Me.TxtCountry.TabIndex = 14
        Me.TxtCountry.Text = ""
        '
        'TxtOtherName
        '
        Me.TxtOtherName.AcceptsReturn = True
        Me.TxtOtherName.AutoSize = False
        Me.TxtOtherName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOtherName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOtherName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOtherName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOtherName.Location = New System.Drawing.Point(288, 20)
        Me.TxtOtherName.MaxLength = 0
        Me.TxtOtherName.Name = "txtOtherName"
        Me.TxtOtherName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOtherName.Size = New System.Drawing.Size(93, 19)
        Me.TxtOtherName.TabIndex = 5
        Me.TxtOtherName.Text = ""
        '
        'TxtLastName
        '
        Me.TxtLastName.AcceptsReturn = True
        Me.TxtLastName.AutoSize = False
        Me.TxtLastName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtLastName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtLastName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLastName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtLastName.Location = New System.Drawing.Point(81, 20)
        Me.TxtLastName.MaxLength = 0
        Me.TxtLastName.Name = "txtLastName"
        Me.TxtLastName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtLastName.Size = New System.Drawing.Size(93, 19)
        Me.TxtLastName.TabIndex = 1
        Me.TxtLastName.Text = ""
        '
        'CmbSex
        '
        Me.CmbSex.BackColor = System.Drawing.SystemColors.Window
        Me.CmbSex.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbSex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbSex.Location = New System.Drawing.Point(32, 232)
        Me.CmbSex.Name = "cmbSex"
        Me.CmbSex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbSex.Size = New System.Drawing.Size(72, 22)
        Me.CmbSex.TabIndex = 22
        '
        'TxtCity
        '
        Me.TxtCity.AcceptsReturn = True
        Me.TxtCity.AutoSize = False
        Me.TxtCity.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCity.Location = New System.Drawing.Point(32, 112)
        Me.TxtCity.MaxLength = 0
        Me.TxtCity.Name = "txtCity"
        Me.TxtCity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCity.Size = New System.Drawing.Size(128, 19)
        Me.TxtCity.TabIndex = 10
        Me.TxtCity.Text = ""
        '
        'TxtMobile
        '
        Me.TxtMobile.AcceptsReturn = True
        Me.TxtMobile.AutoSize = False
        Me.TxtMobile.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMobile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtMobile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMobile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMobile.Location = New System.Drawing.Point(208, 152)
        Me.TxtMobile.MaxLength = 0
        Me.TxtMobile.Name = "txtMobile"
        Me.TxtMobile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtMobile.Size = New System.Drawing.Size(176, 19)
        Me.TxtMobile.TabIndex = 18
        Me.TxtMobile.Text = ""
        '
        'TxtEmail
        '
        Me.TxtEmail.AcceptsReturn = True
        Me.TxtEmail.AutoSize = False
        Me.TxtEmail.BackColor = System.Drawing.SystemColors.Window
        Me.TxtEmail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtEmail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtEmail.Location = New System.Drawing.Point(32, 192)
        Me.TxtEmail.MaxLength = 0
        Me.TxtEmail.Name = "txtEmail"
        Me.TxtEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtEmail.Size = New System.Drawing.Size(352, 19)
        Me.TxtEmail.TabIndex = 20
        Me.TxtEmail.Text = ""
        '
        'TxtPhone
        '
        Me.TxtPhone.AcceptsReturn = True
        Me.TxtPhone.AutoSize = False
        Me.TxtPhone.BackColor = System.Drawing.SystemColors.Window
        Me.TxtPhone.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPhone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPhone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtPhone.Location = New System.Drawing.Point(32, 152)
        Me.TxtPhone.MaxLength = 0
        Me.TxtPhone.Name = "txtPhone"
        Me.TxtPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtPhone.Size = New System.Drawing.Size(168, 19)
        Me.TxtPhone.TabIndex = 16
        Me.TxtPhone.Text = ""
        '
        'TxtNotes
        '
        Me.TxtNotes.AcceptsReturn = True
        Me.TxtNotes.AutoSize = False
        Me.TxtNotes.BackColor = System.Drawing.SystemColors.Window
        Me.TxtNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNotes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNotes.Location = New System.Drawing.Point(32, 440)
        Me.TxtNotes.MaxLength = 0
        Me.TxtNotes.Multiline = True
        Me.TxtNotes.Name = "txtNotes"
        Me.TxtNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNotes.Size = New System.Drawing.Size(349, 65)
        Me.TxtNotes.TabIndex = 34
        Me.TxtNotes.Text = ""
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnCancel.Location = New System.Drawing.Point(240, 512)
        Me.BtnCancel.Name = "btnCancel"
        Me.BtnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnCancel.Size = New System.Drawing.Size(73, 25)
        Me.BtnCancel.TabIndex = 36
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnOK.Location = New System.Drawing.Point(112, 512)
        Me.BtnOK.Name = "btnOK"
        Me.BtnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnOK.Size = New System.Drawing.Size(73, 25)
        Me.BtnOK.TabIndex = 35
        Me.BtnOK.Text = "OK"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(32, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(18, 16)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "I&D "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(80, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(57, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "&Last Name"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(176, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(58, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "&First Name"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(288, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(25, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "&Title"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(32, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(23, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "C&ity"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(168, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(19, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "&Zip"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(272, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "&County/Country"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(33, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(44, 16)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "&Address"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(112, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Do&b"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(208, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(58, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Cell/&Mobile"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(32, 216)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(23, 16)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Se&x"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(33, 176)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "&Email"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(32, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(36, 16)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "&Phone"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(32, 424)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(33, 16)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "&Notes"
        '
        'TxtOccupation
        '
        Me.TxtOccupation.AcceptsReturn = True
        Me.TxtOccupation.AutoSize = False
        Me.TxtOccupation.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOccupation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOccupation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOccupation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOccupation.Location = New System.Drawing.Point(32, 272)
        Me.TxtOccupation.MaxLength = 0
        Me.TxtOccupation.Name = "txtOccupation"
        Me.TxtOccupation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOccupation.Size = New System.Drawing.Size(352, 19)
        Me.TxtOccupation.TabIndex = 28
        Me.TxtOccupation.Text = ""
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(32, 256)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(60, 16)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Occupation"
        '
        'TxtDiagnosis1
        '
        Me.TxtDiagnosis1.AcceptsReturn = True
        Me.TxtDiagnosis1.AutoSize = False
        Me.TxtDiagnosis1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiagnosis1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiagnosis1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiagnosis1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiagnosis1.Location = New System.Drawing.Point(32, 312)
        Me.TxtDiagnosis1.MaxLength = 0
        Me.TxtDiagnosis1.Multiline = True
        Me.TxtDiagnosis1.Name = "txtDiagnosis1"
        Me.TxtDiagnosis1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiagnosis1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiagnosis1.Size = New System.Drawing.Size(352, 36)
        Me.TxtDiagnosis1.TabIndex = 30
        Me.TxtDiagnosis1.Text = ""
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(32, 296)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(52, 16)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Diagnosis"
        '
        'TxtDiagnosis2
        '
        Me.TxtDiagnosis2.AcceptsReturn = True
        Me.TxtDiagnosis2.AutoSize = False
        Me.TxtDiagnosis2.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiagnosis2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiagnosis2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiagnosis2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiagnosis2.Location = New System.Drawing.Point(32, 348)
        Me.TxtDiagnosis2.MaxLength = 0
        Me.TxtDiagnosis2.Multiline = True
        Me.TxtDiagnosis2.Name = "txtDiagnosis2"
        Me.TxtDiagnosis2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiagnosis2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiagnosis2.Size = New System.Drawing.Size(352, 36)
        Me.TxtDiagnosis2.TabIndex = 31
        Me.TxtDiagnosis2.Text = ""
        '
        'TxtDiagnosis3
        '
        Me.TxtDiagnosis3.AcceptsReturn = True
        Me.TxtDiagnosis3.AutoSize = False
        Me.TxtDiagnosis3.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiagnosis3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiagnosis3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiagnosis3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiagnosis3.Location = New System.Drawing.Point(32, 384)
        Me.TxtDiagnosis3.MaxLength = 0
        Me.TxtDiagnosis3.Multiline = True
        Me.TxtDiagnosis3.Name = "txtDiagnosis3"
        Me.TxtDiagnosis3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiagnosis3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiagnosis3.Size = New System.Drawing.Size(352, 36)
        Me.TxtDiagnosis3.TabIndex = 32
        Me.TxtDiagnosis3.Text = ""
        '
        'TxtSSID
        '
        Me.TxtSSID.AcceptsReturn = True
        Me.TxtSSID.AutoSize = False
        Me.TxtSSID.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSSID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtSSID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSSID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtSSID.Location = New System.Drawing.Point(296, 232)
        Me.TxtSSID.MaxLength = 0
        Me.TxtSSID.Name = "txtSSID"
        Me.TxtSSID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtSSID.Size = New System.Drawing.Size(92, 19)
        Me.TxtSSID.TabIndex = 26
        Me.TxtSSID.Text = ""
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(296, 216)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(43, 16)
        Me.Label17.TabIndex = 25
        Me.Label17.Text = "Number"
        '
        'UcDate1
        '
        Me.UcDate1.BackColor = System.Drawing.Color.White
        Me.UcDate1.Location = New System.Drawing.Point(112, 232)
        Me.UcDate1.Name = "UcDate1"
        Me.UcDate1.Size = New System.Drawing.Size(176, 21)
        Me.UcDate1.TabIndex = 37
        '
        'FrmCVPatient
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(414, 544)
        Me.Controls.Add(Me.UcDate1)
        Me.Controls.Add(Me.TxtSSID)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TxtDiagnosis3)
        Me.Controls.Add(Me.TxtDiagnosis2)
        Me.Controls.Add(Me.TxtDiagnosis1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TxtOccupation)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TxtID)
        Me.Controls.Add(Me.TxtFirstName)
        Me.Controls.Add(Me.TxtAddressLine1)
        Me.Controls.Add(Me.TxtAddressLine2)
        Me.Controls.Add(Me.TxtZip)
        Me.Controls.Add(Me.TxtCountry)
        Me.Controls.Add(Me.TxtOtherName)
        Me.Controls.Add(Me.TxtLastName)
        Me.Controls.Add(Me.TxtCity)
        Me.Controls.Add(Me.TxtMobile)
        Me.Controls.Add(Me.TxtEmail)
        Me.Controls.Add(Me.TxtPhone)
        Me.Controls.Add(Me.TxtNotes)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CmbSex)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCVPatient"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Patient"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
