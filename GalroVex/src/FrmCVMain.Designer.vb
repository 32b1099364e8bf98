<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCVMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents TxtFirstName As System.Windows.Forms.TextBox
	Public WithEvents TxtAddressLine1 As System.Windows.Forms.TextBox
	Public WithEvents TxtAddressLine2 As System.Windows.Forms.TextBox
	Public WithEvents Txtzip As System.Windows.Forms.TextBox
	Public WithEvents TxtCountry As System.Windows.Forms.TextBox
	Public WithEvents TxtOtherName As System.Windows.Forms.TextBox
	Public WithEvents TxtLastName As System.Windows.Forms.TextBox
	Public WithEvents CmbSex As System.Windows.Forms.ComboBox
	Public WithEvents TxtCity As System.Windows.Forms.TextBox
	Public WithEvents TxtMobile As System.Windows.Forms.TextBox
	Public WithEvents TxtAge As System.Windows.Forms.TextBox
	Public WithEvents TxtEmail As System.Windows.Forms.TextBox
	Public WithEvents TxtPhone As System.Windows.Forms.TextBox
	Public WithEvents TxtNotes As System.Windows.Forms.TextBox
	Public WithEvents BtnDeleteConsultation As System.Windows.Forms.Button
	Public WithEvents BtnEditConsultation As System.Windows.Forms.Button
	Public WithEvents BtnNewConsultation As System.Windows.Forms.Button
	Public WithEvents BtnDeletePatient As System.Windows.Forms.Button
	Public WithEvents BtnCreateNewPatient As System.Windows.Forms.Button
	Public WithEvents OptID As System.Windows.Forms.RadioButton
	Public WithEvents OptName As System.Windows.Forms.RadioButton
	Public WithEvents BtnGo As System.Windows.Forms.Button
	Public WithEvents TextSearch As System.Windows.Forms.TextBox
	Public WithEvents LvPatient As System.Windows.Forms.ListView
	Public WithEvents LvConsultation As System.Windows.Forms.ListView
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents TxtSSID As System.Windows.Forms.TextBox
	Public WithEvents TxtOccupation As System.Windows.Forms.TextBox
	Public WithEvents TxtDiag1 As System.Windows.Forms.TextBox
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents TxtDiag2 As System.Windows.Forms.TextBox
	Public WithEvents TxtDiag3 As System.Windows.Forms.TextBox
	Public WithEvents BtnSavePatient As System.Windows.Forms.Button
	Friend WithEvents UcDate1 As GalroVex.UCDateCtl
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents BtnPrint As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCVMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtFirstName = New System.Windows.Forms.TextBox
        Me.TxtAddressLine1 = New System.Windows.Forms.TextBox
        Me.TxtAddressLine2 = New System.Windows.Forms.TextBox
        Me.Txtzip = New System.Windows.Forms.TextBox
        Me.TxtCountry = New System.Windows.Forms.TextBox
        Me.TxtOtherName = New System.Windows.Forms.TextBox
        Me.TxtLastName = New System.Windows.Forms.TextBox
        Me.CmbSex = New System.Windows.Forms.ComboBox
        Me.TxtCity = New System.Windows.Forms.TextBox
        Me.TxtMobile = New System.Windows.Forms.TextBox
        Me.TxtAge = New System.Windows.Forms.TextBox
        Me.TxtEmail = New System.Windows.Forms.TextBox
        Me.TxtPhone = New System.Windows.Forms.TextBox
        Me.TxtNotes = New System.Windows.Forms.TextBox
        Me.BtnDeleteConsultation = New System.Windows.Forms.Button
        Me.BtnEditConsultation = New System.Windows.Forms.Button
        Me.BtnNewConsultation = New System.Windows.Forms.Button
        Me.BtnDeletePatient = New System.Windows.Forms.Button
        Me.BtnCreateNewPatient = New System.Windows.Forms.Button
        Me.OptID = New System.Windows.Forms.RadioButton
        Me.OptName = New System.Windows.Forms.RadioButton
        Me.BtnGo = New System.Windows.Forms.Button
        Me.TextSearch = New System.Windows.Forms.TextBox
        Me.LvPatient = New System.Windows.Forms.ListView
        Me.LvConsultation = New System.Windows.Forms.ListView
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.TxtSSID = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.TxtOccupation = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TxtDiag1 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TxtDiag2 = New System.Windows.Forms.TextBox
        Me.TxtDiag3 = New System.Windows.Forms.TextBox
        Me.BtnSavePatient = New System.Windows.Forms.Button
        Me.UcDate1 = New GalroVex.UCDateCtl
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.BtnPrint = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Button2 = New System.Windows.Forms.Button
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtFirstName
        '
        Me.TxtFirstName.AcceptsReturn = True
        Me.TxtFirstName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFirstName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFirstName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFirstName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFirstName.Location = New System.Drawing.Point(550, 60)
        Me.TxtFirstName.MaxLength = 0
        Me.TxtFirstName.Name = "TxtFirstName"
        Me.TxtFirstName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFirstName.Size = New System.Drawing.Size(100, 22)
        Me.TxtFirstName.TabIndex = 8
        '
        'TxtAddressLine1
        '
        Me.TxtAddressLine1.AcceptsReturn = True
        Me.TxtAddressLine1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAddressLine1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAddressLine1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAddressLine1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAddressLine1.Location = New System.Drawing.Point(408, 104)
        Me.TxtAddressLine1.MaxLength = 0
        Me.TxtAddressLine1.Name = "TxtAddressLine1"
        Me.TxtAddressLine1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAddressLine1.Size = New System.Drawing.Size(449, 20)
        Me.TxtAddressLine1.TabIndex = 11
        '
        'TxtAddressLine2
        '
        Me.TxtAddressLine2.AcceptsReturn = True
        Me.TxtAddressLine2.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAddressLine2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAddressLine2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAddressLine2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAddressLine2.Location = New System.Drawing.Point(408, 124)
        Me.TxtAddressLine2.MaxLength = 0
        Me.TxtAddressLine2.Name = "TxtAddressLine2"
        Me.TxtAddressLine2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAddressLine2.Size = New System.Drawing.Size(449, 20)
        Me.TxtAddressLine2.TabIndex = 12
        '
        'Txtzip
        '
        Me.Txtzip.AcceptsReturn = True
        Me.Txtzip.BackColor = System.Drawing.SystemColors.Window
        Me.Txtzip.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txtzip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txtzip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txtzip.Location = New System.Drawing.Point(574, 144)
        Me.Txtzip.MaxLength = 0
        Me.Txtzip.Name = "Txtzip"
        Me.Txtzip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtzip.Size = New System.Drawing.Size(160, 20)
        Me.Txtzip.TabIndex = 14
        '
        'TxtCountry
        '
        Me.TxtCountry.AcceptsReturn = True
        Me.TxtCountry.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCountry.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCountry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCountry.Location = New System.Drawing.Point(740, 144)
        Me.TxtCountry.MaxLength = 0
        Me.TxtCountry.Name = "TxtCountry"
        Me.TxtCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCountry.Size = New System.Drawing.Size(117, 20)
        Me.TxtCountry.TabIndex = 15
        '
        'TxtOtherName
        '
        Me.TxtOtherName.AcceptsReturn = True
        Me.TxtOtherName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOtherName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOtherName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOtherName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOtherName.Location = New System.Drawing.Point(660, 60)
        Me.TxtOtherName.MaxLength = 0
        Me.TxtOtherName.Name = "TxtOtherName"
        Me.TxtOtherName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOtherName.Size = New System.Drawing.Size(96, 22)
        Me.TxtOtherName.TabIndex = 9
        '
        'TxtLastName
        '
        Me.TxtLastName.AcceptsReturn = True
        Me.TxtLastName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtLastName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtLastName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLastName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtLastName.Location = New System.Drawing.Point(408, 60)
        Me.TxtLastName.MaxLength = 0
        Me.TxtLastName.Name = "TxtLastName"
        Me.TxtLastName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtLastName.Size = New System.Drawing.Size(130, 22)
        Me.TxtLastName.TabIndex = 7
        '
        'CmbSex
        '
        Me.CmbSex.BackColor = System.Drawing.SystemColors.Window
        Me.CmbSex.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbSex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbSex.Location = New System.Drawing.Point(408, 244)
        Me.CmbSex.Name = "CmbSex"
        Me.CmbSex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbSex.Size = New System.Drawing.Size(80, 22)
        Me.CmbSex.TabIndex = 22
        '
        'TxtCity
        '
        Me.TxtCity.AcceptsReturn = True
        Me.TxtCity.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCity.Location = New System.Drawing.Point(408, 144)
        Me.TxtCity.MaxLength = 0
        Me.TxtCity.Name = "TxtCity"
        Me.TxtCity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCity.Size = New System.Drawing.Size(160, 20)
        Me.TxtCity.TabIndex = 13
        '
        'TxtMobile
        '
        Me.TxtMobile.AcceptsReturn = True
        Me.TxtMobile.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMobile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtMobile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMobile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMobile.Location = New System.Drawing.Point(657, 183)
        Me.TxtMobile.MaxLength = 0
        Me.TxtMobile.Name = "TxtMobile"
        Me.TxtMobile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtMobile.Size = New System.Drawing.Size(200, 20)
        Me.TxtMobile.TabIndex = 19
        '
        'TxtAge
        '
        Me.TxtAge.AcceptsReturn = True
        Me.TxtAge.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAge.Location = New System.Drawing.Point(688, 244)
        Me.TxtAge.MaxLength = 0
        Me.TxtAge.Name = "TxtAge"
        Me.TxtAge.ReadOnly = True
        Me.TxtAge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAge.Size = New System.Drawing.Size(72, 20)
        Me.TxtAge.TabIndex = 24
        '
        'TxtEmail
        '
        Me.TxtEmail.AcceptsReturn = True
        Me.TxtEmail.BackColor = System.Drawing.SystemColors.Window
        Me.TxtEmail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtEmail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtEmail.Location = New System.Drawing.Point(472, 208)
        Me.TxtEmail.MaxLength = 0
        Me.TxtEmail.Name = "TxtEmail"
        Me.TxtEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtEmail.Size = New System.Drawing.Size(385, 20)
        Me.TxtEmail.TabIndex = 21
        '
        'TxtPhone
        '
        Me.TxtPhone.AcceptsReturn = True
        Me.TxtPhone.BackColor = System.Drawing.SystemColors.Window
        Me.TxtPhone.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPhone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPhone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtPhone.Location = New System.Drawing.Point(408, 184)
        Me.TxtPhone.MaxLength = 0
        Me.TxtPhone.Name = "TxtPhone"
        Me.TxtPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtPhone.Size = New System.Drawing.Size(200, 20)
        Me.TxtPhone.TabIndex = 17
        '
        'TxtNotes
        '
        Me.TxtNotes.AcceptsReturn = True
        Me.TxtNotes.BackColor = System.Drawing.SystemColors.Window
        Me.TxtNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNotes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNotes.Location = New System.Drawing.Point(408, 316)
        Me.TxtNotes.MaxLength = 0
        Me.TxtNotes.Multiline = True
        Me.TxtNotes.Name = "TxtNotes"
        Me.TxtNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtNotes.Size = New System.Drawing.Size(450, 60)
        Me.TxtNotes.TabIndex = 30
        '
        'BtnDeleteConsultation
        '
        Me.BtnDeleteConsultation.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDeleteConsultation.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnDeleteConsultation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDeleteConsultation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnDeleteConsultation.Location = New System.Drawing.Point(765, 504)
        Me.BtnDeleteConsultation.Name = "BtnDeleteConsultation"
        Me.BtnDeleteConsultation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnDeleteConsultation.Size = New System.Drawing.Size(92, 42)
        Me.BtnDeleteConsultation.TabIndex = 37
        Me.BtnDeleteConsultation.Text = "&Delete Consultation"
        Me.BtnDeleteConsultation.UseVisualStyleBackColor = False
        '
        'BtnEditConsultation
        '
        Me.BtnEditConsultation.BackColor = System.Drawing.SystemColors.Control
        Me.BtnEditConsultation.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnEditConsultation.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnEditConsultation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnEditConsultation.Location = New System.Drawing.Point(552, 504)
        Me.BtnEditConsultation.Name = "BtnEditConsultation"
        Me.BtnEditConsultation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnEditConsultation.Size = New System.Drawing.Size(92, 42)
        Me.BtnEditConsultation.TabIndex = 36
        Me.BtnEditConsultation.Text = "&View/Edit Consultation"
        Me.BtnEditConsultation.UseVisualStyleBackColor = False
        '
        'BtnNewConsultation
        '
        Me.BtnNewConsultation.BackColor = System.Drawing.SystemColors.Control
        Me.BtnNewConsultation.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnNewConsultation.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnNewConsultation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnNewConsultation.Location = New System.Drawing.Point(448, 504)
        Me.BtnNewConsultation.Name = "BtnNewConsultation"
        Me.BtnNewConsultation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnNewConsultation.Size = New System.Drawing.Size(92, 42)
        Me.BtnNewConsultation.TabIndex = 35
        Me.BtnNewConsultation.Text = "Ne&w Consultation"
        Me.BtnNewConsultation.UseVisualStyleBackColor = False
        '
        'BtnDeletePatient
        '
        Me.BtnDeletePatient.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDeletePatient.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnDeletePatient.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnDeletePatient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnDeletePatient.Location = New System.Drawing.Point(344, 504)
        Me.BtnDeletePatient.Name = "BtnDeletePatient"
        Me.BtnDeletePatient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnDeletePatient.Size = New System.Drawing.Size(92, 42)
        Me.BtnDeletePatient.TabIndex = 34
        Me.BtnDeletePatient.Text = "Delete &Patient"
        Me.BtnDeletePatient.UseVisualStyleBackColor = False
        '
        'BtnCreateNewPatient
        '
        Me.BtnCreateNewPatient.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCreateNewPatient.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnCreateNewPatient.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnCreateNewPatient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnCreateNewPatient.Location = New System.Drawing.Point(32, 504)
        Me.BtnCreateNewPatient.Name = "BtnCreateNewPatient"
        Me.BtnCreateNewPatient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnCreateNewPatient.Size = New System.Drawing.Size(92, 42)
        Me.BtnCreateNewPatient.TabIndex = 31
        Me.BtnCreateNewPatient.Text = "&Create New Patient"
        Me.BtnCreateNewPatient.UseVisualStyleBackColor = False
        '
        'OptID
        '
        Me.OptID.BackColor = System.Drawing.SystemColors.Control
        Me.OptID.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptID.Location = New System.Drawing.Point(296, 48)
        Me.OptID.Name = "OptID"
        Me.OptID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptID.Size = New System.Drawing.Size(60, 13)
        Me.OptID.TabIndex = 2
        Me.OptID.TabStop = True
        Me.OptID.Text = "&ID"
        Me.OptID.UseVisualStyleBackColor = False
        Me.OptID.Visible = False
        '
        'OptName
        '
        Me.OptName.BackColor = System.Drawing.SystemColors.Control
        Me.OptName.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptName.Location = New System.Drawing.Point(296, 32)
        Me.OptName.Name = "OptName"
        Me.OptName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptName.Size = New System.Drawing.Size(60, 13)
        Me.OptName.TabIndex = 1
        Me.OptName.TabStop = True
        Me.OptName.Text = "&Name"
        Me.OptName.UseVisualStyleBackColor = False
        Me.OptName.Visible = False
        '
        'BtnGo
        '
        Me.BtnGo.BackColor = System.Drawing.SystemColors.Control
        Me.BtnGo.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnGo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnGo.Location = New System.Drawing.Point(392, 0)
        Me.BtnGo.Name = "BtnGo"
        Me.BtnGo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnGo.Size = New System.Drawing.Size(44, 21)
        Me.BtnGo.TabIndex = 5
        Me.BtnGo.Text = "&Go!"
        Me.BtnGo.UseVisualStyleBackColor = False
        Me.BtnGo.Visible = False
        '
        'TextSearch
        '
        Me.TextSearch.AcceptsReturn = True
        Me.TextSearch.BackColor = System.Drawing.SystemColors.Window
        Me.TextSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextSearch.Location = New System.Drawing.Point(280, 0)
        Me.TextSearch.MaxLength = 0
        Me.TextSearch.Name = "TextSearch"
        Me.TextSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextSearch.Size = New System.Drawing.Size(109, 20)
        Me.TextSearch.TabIndex = 4
        Me.TextSearch.Visible = False
        '
        'LvPatient
        '
        Me.LvPatient.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.LvPatient.FullRowSelect = True
        Me.LvPatient.HideSelection = False
        Me.LvPatient.Location = New System.Drawing.Point(32, 24)
        Me.LvPatient.MultiSelect = False
        Me.LvPatient.Name = "LvPatient"
        Me.LvPatient.Size = New System.Drawing.Size(321, 328)
        Me.LvPatient.TabIndex = 6
        Me.LvPatient.UseCompatibleStateImageBehavior = False
        Me.LvPatient.View = System.Windows.Forms.View.Details
        '
        'LvConsultation
        '
        Me.LvConsultation.FullRowSelect = True
        Me.LvConsultation.HideSelection = False
        Me.LvConsultation.Location = New System.Drawing.Point(408, 402)
        Me.LvConsultation.MultiSelect = False
        Me.LvConsultation.Name = "LvConsultation"
        Me.LvConsultation.Size = New System.Drawing.Size(450, 90)
        Me.LvConsultation.TabIndex = 30
        Me.LvConsultation.UseCompatibleStateImageBehavior = False
        Me.LvConsultation.View = System.Windows.Forms.View.Details
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(408, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(49, 14)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "&Address"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(688, 228)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(27, 14)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Age"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(504, 228)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(26, 14)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Do&b"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(653, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(57, 14)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Cell/&Mobile"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(408, 228)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(26, 14)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Se&x"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(408, 208)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(31, 14)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "&Email"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(408, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(37, 14)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "P&hone"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(408, 300)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(35, 14)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "No&tes"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(584, 379)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(102, 18)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Consultations"
        '
        'Image1
        '
        Me.Image1.Location = New System.Drawing.Point(4, 4)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(75, 75)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 37
        Me.Image1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(296, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(51, 14)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Order By"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(216, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(59, 14)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "&Search for"
        Me.Label1.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Image1)
        Me.Panel1.Location = New System.Drawing.Point(772, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(85, 85)
        Me.Panel1.TabIndex = 39
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(152, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(88, 21)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "Search"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TxtSSID
        '
        Me.TxtSSID.AcceptsReturn = True
        Me.TxtSSID.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSSID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtSSID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSSID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtSSID.Location = New System.Drawing.Point(656, 288)
        Me.TxtSSID.MaxLength = 0
        Me.TxtSSID.Name = "TxtSSID"
        Me.TxtSSID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtSSID.Size = New System.Drawing.Size(201, 20)
        Me.TxtSSID.TabIndex = 25
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(592, 288)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "Number"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtOccupation
        '
        Me.TxtOccupation.AcceptsReturn = True
        Me.TxtOccupation.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOccupation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOccupation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOccupation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOccupation.Location = New System.Drawing.Point(472, 268)
        Me.TxtOccupation.MaxLength = 0
        Me.TxtOccupation.Name = "TxtOccupation"
        Me.TxtOccupation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOccupation.Size = New System.Drawing.Size(385, 20)
        Me.TxtOccupation.TabIndex = 26
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(408, 268)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(62, 14)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "Occupation"
        '
        'TxtDiag1
        '
        Me.TxtDiag1.AcceptsReturn = True
        Me.TxtDiag1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiag1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiag1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiag1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiag1.Location = New System.Drawing.Point(32, 376)
        Me.TxtDiag1.MaxLength = 0
        Me.TxtDiag1.Multiline = True
        Me.TxtDiag1.Name = "TxtDiag1"
        Me.TxtDiag1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiag1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiag1.Size = New System.Drawing.Size(320, 36)
        Me.TxtDiag1.TabIndex = 27
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(32, 360)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(54, 14)
        Me.Label14.TabIndex = 45
        Me.Label14.Text = "Diagnosis"
        '
        'TxtDiag2
        '
        Me.TxtDiag2.AcceptsReturn = True
        Me.TxtDiag2.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiag2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiag2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiag2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiag2.Location = New System.Drawing.Point(32, 416)
        Me.TxtDiag2.MaxLength = 0
        Me.TxtDiag2.Multiline = True
        Me.TxtDiag2.Name = "TxtDiag2"
        Me.TxtDiag2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiag2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiag2.Size = New System.Drawing.Size(320, 36)
        Me.TxtDiag2.TabIndex = 28
        '
        'TxtDiag3
        '
        Me.TxtDiag3.AcceptsReturn = True
        Me.TxtDiag3.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDiag3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDiag3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiag3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDiag3.Location = New System.Drawing.Point(32, 456)
        Me.TxtDiag3.MaxLength = 0
        Me.TxtDiag3.Multiline = True
        Me.TxtDiag3.Name = "TxtDiag3"
        Me.TxtDiag3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDiag3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiag3.Size = New System.Drawing.Size(320, 36)
        Me.TxtDiag3.TabIndex = 29
        '
        'BtnSavePatient
        '
        Me.BtnSavePatient.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSavePatient.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnSavePatient.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnSavePatient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSavePatient.Location = New System.Drawing.Point(136, 504)
        Me.BtnSavePatient.Name = "BtnSavePatient"
        Me.BtnSavePatient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnSavePatient.Size = New System.Drawing.Size(92, 42)
        Me.BtnSavePatient.TabIndex = 32
        Me.BtnSavePatient.Text = "&Save Patient"
        Me.BtnSavePatient.UseVisualStyleBackColor = False
        '
        'UcDate1
        '
        Me.UcDate1.BackColor = System.Drawing.Color.White
        Me.UcDate1.Location = New System.Drawing.Point(504, 244)
        Me.UcDate1.Name = "UcDate1"
        Me.UcDate1.Size = New System.Drawing.Size(176, 21)
        Me.UcDate1.TabIndex = 46
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(408, 42)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(58, 14)
        Me.Label15.TabIndex = 47
        Me.Label15.Text = "&Last Name"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(550, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(58, 14)
        Me.Label16.TabIndex = 48
        Me.Label16.Text = "&First Name"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(660, 42)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(26, 14)
        Me.Label17.TabIndex = 49
        Me.Label17.Text = "&Title"
        '
        'BtnPrint
        '
        Me.BtnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnPrint.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnPrint.Location = New System.Drawing.Point(240, 504)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnPrint.Size = New System.Drawing.Size(92, 42)
        Me.BtnPrint.TabIndex = 33
        Me.BtnPrint.Text = "P&rint Patient"
        Me.BtnPrint.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(656, 504)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(92, 42)
        Me.Button2.TabIndex = 50
        Me.Button2.Text = "Print History"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'FrmCVMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(904, 552)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.BtnPrint)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TxtDiag3)
        Me.Controls.Add(Me.TxtDiag2)
        Me.Controls.Add(Me.TxtDiag1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TxtOccupation)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TxtSSID)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TxtFirstName)
        Me.Controls.Add(Me.TxtAddressLine1)
        Me.Controls.Add(Me.TxtAddressLine2)
        Me.Controls.Add(Me.Txtzip)
        Me.Controls.Add(Me.TxtCountry)
        Me.Controls.Add(Me.TxtOtherName)
        Me.Controls.Add(Me.TxtLastName)
        Me.Controls.Add(Me.TxtCity)
        Me.Controls.Add(Me.TxtMobile)
        Me.Controls.Add(Me.TxtAge)
        Me.Controls.Add(Me.TxtEmail)
        Me.Controls.Add(Me.TxtPhone)
        Me.Controls.Add(Me.TxtNotes)
        Me.Controls.Add(Me.TextSearch)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.UcDate1)
        Me.Controls.Add(Me.BtnSavePatient)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CmbSex)
        Me.Controls.Add(Me.BtnDeleteConsultation)
        Me.Controls.Add(Me.BtnEditConsultation)
        Me.Controls.Add(Me.BtnNewConsultation)
        Me.Controls.Add(Me.BtnDeletePatient)
        Me.Controls.Add(Me.BtnCreateNewPatient)
        Me.Controls.Add(Me.OptID)
        Me.Controls.Add(Me.OptName)
        Me.Controls.Add(Me.BtnGo)
        Me.Controls.Add(Me.LvPatient)
        Me.Controls.Add(Me.LvConsultation)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "FrmCVMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cases & Visits Dialog"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
