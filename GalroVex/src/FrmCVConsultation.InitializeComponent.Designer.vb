Partial Class FrmCVConsultation
	Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCVConsultation))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmbRx3 = New System.Windows.Forms.ComboBox
        Me.CmbPot3 = New System.Windows.Forms.ComboBox
        Me.CmbFre3 = New System.Windows.Forms.ComboBox
        Me.CmbRx2 = New System.Windows.Forms.ComboBox
        Me.CmbPot2 = New System.Windows.Forms.ComboBox
        Me.CmbFre2 = New System.Windows.Forms.ComboBox
        Me.CmbSetting = New System.Windows.Forms.ComboBox
        Me.CmbFrequency = New System.Windows.Forms.ComboBox
        Me.CmbWellbeing = New System.Windows.Forms.ComboBox
        Me.CmbPotency = New System.Windows.Forms.ComboBox
        Me.CmbRxPrescribed = New System.Windows.Forms.ComboBox
        Me.TxtOtherRx = New System.Windows.Forms.TextBox
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.CmbConfidence = New System.Windows.Forms.ComboBox
        Me.CmbHering = New System.Windows.Forms.ComboBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.BtnRepertorise = New System.Windows.Forms.Button
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.TxtImageFileName = New System.Windows.Forms.TextBox
        Me.BtnPrevious = New System.Windows.Forms.Button
        Me.BtnSaveVisit = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnNextVisit = New System.Windows.Forms.Button
        Me.TxtHeight = New System.Windows.Forms.TextBox
        Me.TextName = New System.Windows.Forms.TextBox
        Me.TxtWeight = New System.Windows.Forms.TextBox
        Me.TxtFeeCharged = New System.Windows.Forms.TextBox
        Me.TxtBloodPressure = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BtnFamilies = New System.Windows.Forms.Button
        Me.TxtCaseFile = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label22 = New System.Windows.Forms.Label
        Me.BtnPrintVisit = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.CmdNewConsult = New System.Windows.Forms.Button
        Me.PnlWidget = New System.Windows.Forms.Panel
        Me.UcDateCtl1 = New GalroVex.UCDateCtl
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmbRx3
        '
        Me.CmbRx3.BackColor = System.Drawing.SystemColors.Window
        Me.CmbRx3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbRx3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbRx3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbRx3.Location = New System.Drawing.Point(96, 112)
        Me.CmbRx3.Name = "CmbRx3"
        Me.CmbRx3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbRx3.Size = New System.Drawing.Size(101, 22)
        Me.CmbRx3.Sorted = True
        Me.CmbRx3.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.CmbRx3, "Please select up to 3 remedies you have prescribed")
        '
        'CmbPot3
        '
        Me.CmbPot3.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPot3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPot3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPot3.Location = New System.Drawing.Point(336, 112)
        Me.CmbPot3.Name = "CmbPot3"
        Me.CmbPot3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPot3.Size = New System.Drawing.Size(109, 22)
        Me.CmbPot3.Sorted = True
        Me.CmbPot3.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.CmbPot3, "Select the potency of the remedy you prescribed")
        '
        'CmbFre3
        '
        Me.CmbFre3.BackColor = System.Drawing.SystemColors.Window
        Me.CmbFre3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbFre3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbFre3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbFre3.Location = New System.Drawing.Point(553, 112)
        Me.CmbFre3.Name = "CmbFre3"
        Me.CmbFre3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbFre3.Size = New System.Drawing.Size(105, 22)
        Me.CmbFre3.Sorted = True
        Me.CmbFre3.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.CmbFre3, "How often should this remedy be taken?")
        '
        'CmbRx2
        '
        Me.CmbRx2.BackColor = System.Drawing.SystemColors.Window
        Me.CmbRx2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbRx2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbRx2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbRx2.Location = New System.Drawing.Point(96, 88)
        Me.CmbRx2.Name = "CmbRx2"
        Me.CmbRx2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbRx2.Size = New System.Drawing.Size(101, 22)
        Me.CmbRx2.Sorted = True
        Me.CmbRx2.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.CmbRx2, "Please select up to 3 remedies you have prescribed")
        '
        'CmbPot2
        '
        Me.CmbPot2.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPot2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPot2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPot2.Location = New System.Drawing.Point(336, 88)
        Me.CmbPot2.Name = "CmbPot2"
        Me.CmbPot2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPot2.Size = New System.Drawing.Size(109, 22)
        Me.CmbPot2.Sorted = True
        Me.CmbPot2.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.CmbPot2, "Select the potency of the remedy you prescribed")
        '
        'CmbFre2
        '
        Me.CmbFre2.BackColor = System.Drawing.SystemColors.Window
        Me.CmbFre2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbFre2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbFre2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbFre2.Location = New System.Drawing.Point(553, 88)
        Me.CmbFre2.Name = "CmbFre2"
        Me.CmbFre2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbFre2.Size = New System.Drawing.Size(105, 22)
        Me.CmbFre2.Sorted = True
        Me.CmbFre2.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.CmbFre2, "How often should this remedy be taken?")
        '
        'CmbSetting
        '
        Me.CmbSetting.BackColor = System.Drawing.SystemColors.Window
        Me.CmbSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSetting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbSetting.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbSetting.Location = New System.Drawing.Point(553, 40)
        Me.CmbSetting.Name = "CmbSetting"
        Me.CmbSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbSetting.Size = New System.Drawing.Size(105, 22)
        Me.CmbSetting.Sorted = True
        Me.CmbSetting.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.CmbSetting, "Where did this consultation take place?")
        '
        'CmbFrequency
        '
        Me.CmbFrequency.BackColor = System.Drawing.SystemColors.Window
        Me.CmbFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbFrequency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbFrequency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbFrequency.Location = New System.Drawing.Point(553, 64)
        Me.CmbFrequency.Name = "CmbFrequency"
        Me.CmbFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbFrequency.Size = New System.Drawing.Size(105, 22)
        Me.CmbFrequency.Sorted = True
        Me.CmbFrequency.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.CmbFrequency, "How often should this remedy be taken?")
        '
        'CmbWellbeing
        '
        Me.CmbWellbeing.BackColor = System.Drawing.SystemColors.Window
        Me.CmbWellbeing.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbWellbeing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbWellbeing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbWellbeing.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbWellbeing.Location = New System.Drawing.Point(125, 515)
        Me.CmbWellbeing.Name = "CmbWellbeing"
        Me.CmbWellbeing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbWellbeing.Size = New System.Drawing.Size(152, 22)
        Me.CmbWellbeing.Sorted = True
        Me.CmbWellbeing.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.CmbWellbeing, "Use this field on follow ups to show how successful previous treatment has been")
        '
        'CmbPotency
        '
        Me.CmbPotency.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPotency.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPotency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPotency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPotency.Location = New System.Drawing.Point(336, 64)
        Me.CmbPotency.Name = "CmbPotency"
        Me.CmbPotency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPotency.Size = New System.Drawing.Size(109, 22)
        Me.CmbPotency.Sorted = True
        Me.CmbPotency.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.CmbPotency, "Select the potency of the remedy you prescribed")
        '
        'CmbRxPrescribed
        '
        Me.CmbRxPrescribed.BackColor = System.Drawing.SystemColors.Window
        Me.CmbRxPrescribed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbRxPrescribed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbRxPrescribed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbRxPrescribed.Location = New System.Drawing.Point(96, 64)
        Me.CmbRxPrescribed.Name = "CmbRxPrescribed"
        Me.CmbRxPrescribed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbRxPrescribed.Size = New System.Drawing.Size(101, 22)
        Me.CmbRxPrescribed.Sorted = True
        Me.CmbRxPrescribed.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.CmbRxPrescribed, "Please select up to 3 remedies you have prescribed")
        '
        'TxtOtherRx
        '
        Me.TxtOtherRx.AcceptsReturn = True
        Me.TxtOtherRx.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOtherRx.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOtherRx.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOtherRx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOtherRx.Location = New System.Drawing.Point(125, 491)
        Me.TxtOtherRx.MaxLength = 0
        Me.TxtOtherRx.Name = "TxtOtherRx"
        Me.TxtOtherRx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOtherRx.Size = New System.Drawing.Size(152, 21)
        Me.TxtOtherRx.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.TxtOtherRx, "Type in any other treatment you have advised or given")
        '
        'Image1
        '
        Me.Image1.Location = New System.Drawing.Point(0, 0)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(180, 92)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 45
        Me.Image1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Image1, "Choose an image to link to this visit")
        '
        'CmbConfidence
        '
        Me.CmbConfidence.BackColor = System.Drawing.SystemColors.Window
        Me.CmbConfidence.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbConfidence.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbConfidence.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbConfidence.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbConfidence.Location = New System.Drawing.Point(125, 539)
        Me.CmbConfidence.Name = "CmbConfidence"
        Me.CmbConfidence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbConfidence.Size = New System.Drawing.Size(152, 22)
        Me.CmbConfidence.TabIndex = 53
        Me.ToolTip1.SetToolTip(Me.CmbConfidence, "Select your own confidence in the prescription")
        '
        'CmbHering
        '
        Me.CmbHering.BackColor = System.Drawing.SystemColors.Window
        Me.CmbHering.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbHering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbHering.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbHering.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbHering.Location = New System.Drawing.Point(125, 563)
        Me.CmbHering.Name = "CmbHering"
        Me.CmbHering.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbHering.Size = New System.Drawing.Size(320, 22)
        Me.CmbHering.TabIndex = 55
        Me.ToolTip1.SetToolTip(Me.CmbHering, "Choose the deepest level of illness seen at this visit")
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(180, 96)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 57
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Click this to view the repertorisation stored for this visit")
        '
        'BtnBrowse
        '
        Me.BtnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.BtnBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnBrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnBrowse.Location = New System.Drawing.Point(712, 8)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnBrowse.Size = New System.Drawing.Size(21, 21)
        Me.BtnBrowse.TabIndex = 20
        Me.BtnBrowse.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BtnBrowse, "Select an image to associate with this visit")
        Me.BtnBrowse.UseVisualStyleBackColor = False
        '
        'BtnRepertorise
        '
        Me.BtnRepertorise.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRepertorise.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnRepertorise.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnRepertorise.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnRepertorise.Location = New System.Drawing.Point(457, 619)
        Me.BtnRepertorise.Name = "BtnRepertorise"
        Me.BtnRepertorise.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnRepertorise.Size = New System.Drawing.Size(102, 30)
        Me.BtnRepertorise.TabIndex = 25
        Me.BtnRepertorise.Text = "&Repertorise"
        Me.BtnRepertorise.UseVisualStyleBackColor = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(541, 563)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(17, 21)
        Me.Text1.TabIndex = 37
        Me.Text1.Text = "£"
        '
        'TxtImageFileName
        '
        Me.TxtImageFileName.AcceptsReturn = True
        Me.TxtImageFileName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtImageFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtImageFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtImageFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtImageFileName.Location = New System.Drawing.Point(608, 8)
        Me.TxtImageFileName.MaxLength = 0
        Me.TxtImageFileName.Name = "TxtImageFileName"
        Me.TxtImageFileName.ReadOnly = True
        Me.TxtImageFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtImageFileName.Size = New System.Drawing.Size(97, 20)
        Me.TxtImageFileName.TabIndex = 19
        '
        'BtnPrevious
        '
        Me.BtnPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPrevious.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnPrevious.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnPrevious.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnPrevious.Location = New System.Drawing.Point(49, 619)
        Me.BtnPrevious.Name = "BtnPrevious"
        Me.BtnPrevious.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnPrevious.Size = New System.Drawing.Size(102, 30)
        Me.BtnPrevious.TabIndex = 21
        Me.BtnPrevious.Text = "<- &Previous Visit"
        Me.BtnPrevious.UseVisualStyleBackColor = False
        '
        'BtnSaveVisit
        '
        Me.BtnSaveVisit.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSaveVisit.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnSaveVisit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnSaveVisit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSaveVisit.Location = New System.Drawing.Point(253, 619)
        Me.BtnSaveVisit.Name = "BtnSaveVisit"
        Me.BtnSaveVisit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnSaveVisit.Size = New System.Drawing.Size(102, 30)
        Me.BtnSaveVisit.TabIndex = 23
        Me.BtnSaveVisit.Text = "Save &Visit"
        Me.BtnSaveVisit.UseVisualStyleBackColor = False
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnCancel.Location = New System.Drawing.Point(661, 619)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnCancel.Size = New System.Drawing.Size(102, 30)
        Me.BtnCancel.TabIndex = 27
        Me.BtnCancel.Text = "&Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'BtnNextVisit
        '
        Me.BtnNextVisit.BackColor = System.Drawing.SystemColors.Control
        Me.BtnNextVisit.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnNextVisit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnNextVisit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnNextVisit.Location = New System.Drawing.Point(763, 619)
        Me.BtnNextVisit.Name = "BtnNextVisit"
        Me.BtnNextVisit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnNextVisit.Size = New System.Drawing.Size(102, 30)
        Me.BtnNextVisit.TabIndex = 28
        Me.BtnNextVisit.Text = "&Next Visit ->"
        Me.BtnNextVisit.UseVisualStyleBackColor = False
        '
        'TxtHeight
        '
        Me.TxtHeight.AcceptsReturn = True
        Me.TxtHeight.BackColor = System.Drawing.SystemColors.Window
        Me.TxtHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtHeight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtHeight.Location = New System.Drawing.Point(541, 491)
        Me.TxtHeight.MaxLength = 0
        Me.TxtHeight.Name = "TxtHeight"
        Me.TxtHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtHeight.Size = New System.Drawing.Size(73, 21)
        Me.TxtHeight.TabIndex = 15
        '
        'TextName
        '
        Me.TextName.AcceptsReturn = True
        Me.TextName.BackColor = System.Drawing.SystemColors.Window
        Me.TextName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextName.Location = New System.Drawing.Point(275, 12)
        Me.TextName.MaxLength = 0
        Me.TextName.Name = "TextName"
        Me.TextName.ReadOnly = True
        Me.TextName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextName.Size = New System.Drawing.Size(225, 22)
        Me.TextName.TabIndex = 30
        Me.TextName.TabStop = False
        '
        'TxtWeight
        '
        Me.TxtWeight.AcceptsReturn = True
        Me.TxtWeight.BackColor = System.Drawing.SystemColors.Window
        Me.TxtWeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtWeight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtWeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtWeight.Location = New System.Drawing.Point(541, 515)
        Me.TxtWeight.MaxLength = 0
        Me.TxtWeight.Name = "TxtWeight"
        Me.TxtWeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtWeight.Size = New System.Drawing.Size(73, 21)
        Me.TxtWeight.TabIndex = 16
        '
        'TxtFeeCharged
        '
        Me.TxtFeeCharged.AcceptsReturn = True
        Me.TxtFeeCharged.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFeeCharged.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFeeCharged.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFeeCharged.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFeeCharged.Location = New System.Drawing.Point(557, 563)
        Me.TxtFeeCharged.MaxLength = 0
        Me.TxtFeeCharged.Name = "TxtFeeCharged"
        Me.TxtFeeCharged.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFeeCharged.Size = New System.Drawing.Size(57, 21)
        Me.TxtFeeCharged.TabIndex = 18
        '
        'TxtBloodPressure
        '
        Me.TxtBloodPressure.AcceptsReturn = True
        Me.TxtBloodPressure.BackColor = System.Drawing.SystemColors.Window
        Me.TxtBloodPressure.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtBloodPressure.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBloodPressure.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtBloodPressure.Location = New System.Drawing.Point(541, 539)
        Me.TxtBloodPressure.MaxLength = 0
        Me.TxtBloodPressure.Name = "TxtBloodPressure"
        Me.TxtBloodPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtBloodPressure.Size = New System.Drawing.Size(73, 21)
        Me.TxtBloodPressure.TabIndex = 17
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(621, 539)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(52, 14)
        Me.Label18.TabIndex = 36
        Me.Label18.Text = "mm of Hg"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(621, 515)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(43, 14)
        Me.Label16.TabIndex = 35
        Me.Label16.Text = "pounds"
        Me.Label16.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(621, 491)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(39, 14)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "inches"
        Me.Label4.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(24, 132)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(63, 14)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "C&ase Notes"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(510, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(40, 14)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "&Setting"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(492, 68)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(59, 14)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Fre&quency"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(53, 515)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(57, 14)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "W&ell Being"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(461, 491)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(37, 14)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "&Height"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(288, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(46, 14)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "P&otency"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(212, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Patient"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(461, 515)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(40, 14)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "&Weight"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(461, 563)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(69, 14)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "&Fee Charged"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(30, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(29, 14)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "&Date"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(53, 491)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(50, 14)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Other R&x"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(72, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(20, 14)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "&Rx"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(461, 539)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(23, 14)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "&B/P"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(304, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(29, 14)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "&Time"
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.CustomFormat = "HH:mm"
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(336, 40)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.ShowUpDown = True
        Me.DateTimePicker2.Size = New System.Drawing.Size(104, 20)
        Me.DateTimePicker2.TabIndex = 1
        Me.DateTimePicker2.Value = New Date(2006, 4, 24, 11, 55, 0, 0)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Image1)
        Me.Panel1.Location = New System.Drawing.Point(672, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(121, 92)
        Me.Panel1.TabIndex = 49
        '
        'BtnFamilies
        '
        Me.BtnFamilies.BackColor = System.Drawing.SystemColors.Control
        Me.BtnFamilies.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnFamilies.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnFamilies.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnFamilies.Location = New System.Drawing.Point(559, 619)
        Me.BtnFamilies.Name = "BtnFamilies"
        Me.BtnFamilies.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnFamilies.Size = New System.Drawing.Size(102, 30)
        Me.BtnFamilies.TabIndex = 26
        Me.BtnFamilies.Text = "&Families"
        Me.BtnFamilies.UseVisualStyleBackColor = False
        '
        'TxtCaseFile
        '
        Me.TxtCaseFile.AcceptsReturn = True
        Me.TxtCaseFile.BackColor = System.Drawing.SystemColors.Control
        Me.TxtCaseFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCaseFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCaseFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCaseFile.Location = New System.Drawing.Point(125, 587)
        Me.TxtCaseFile.MaxLength = 0
        Me.TxtCaseFile.Name = "TxtCaseFile"
        Me.TxtCaseFile.ReadOnly = True
        Me.TxtCaseFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCaseFile.Size = New System.Drawing.Size(520, 20)
        Me.TxtCaseFile.TabIndex = 51
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(53, 587)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(49, 14)
        Me.Label17.TabIndex = 52
        Me.Label17.Text = "Case file"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(53, 539)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(62, 14)
        Me.Label19.TabIndex = 54
        Me.Label19.Text = "Confidence"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(51, 563)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(38, 14)
        Me.Label20.TabIndex = 56
        Me.Label20.Text = "Hering"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(750, 587)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(55, 14)
        Me.Label21.TabIndex = 58
        Me.Label21.Text = "Rep Chart"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Location = New System.Drawing.Point(677, 483)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(128, 96)
        Me.Panel2.TabIndex = 59
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(719, 32)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(74, 14)
        Me.Label22.TabIndex = 60
        Me.Label22.Text = "Image for visit"
        '
        'BtnPrintVisit
        '
        Me.BtnPrintVisit.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPrintVisit.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnPrintVisit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BtnPrintVisit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnPrintVisit.Location = New System.Drawing.Point(355, 619)
        Me.BtnPrintVisit.Name = "BtnPrintVisit"
        Me.BtnPrintVisit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnPrintVisit.Size = New System.Drawing.Size(102, 30)
        Me.BtnPrintVisit.TabIndex = 24
        Me.BtnPrintVisit.Text = "P&rint"
        Me.BtnPrintVisit.UseVisualStyleBackColor = False
        '
        'CmdNewConsult
        '
        Me.CmdNewConsult.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNewConsult.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNewConsult.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.CmdNewConsult.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNewConsult.Location = New System.Drawing.Point(151, 619)
        Me.CmdNewConsult.Name = "CmdNewConsult"
        Me.CmdNewConsult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNewConsult.Size = New System.Drawing.Size(102, 30)
        Me.CmdNewConsult.TabIndex = 22
        Me.CmdNewConsult.Text = "New Visit"
        Me.CmdNewConsult.UseVisualStyleBackColor = False
        '
        'PnlWidget
        '
        Me.PnlWidget.Location = New System.Drawing.Point(10, 148)
        Me.PnlWidget.Name = "PnlWidget"
        Me.PnlWidget.Size = New System.Drawing.Size(890, 330)
        Me.PnlWidget.TabIndex = 62
        '
        'UcDateCtl1
        '
        Me.UcDateCtl1.BackColor = System.Drawing.Color.White
        Me.UcDateCtl1.Location = New System.Drawing.Point(64, 40)
        Me.UcDateCtl1.Name = "UcDateCtl1"
        Me.UcDateCtl1.Size = New System.Drawing.Size(176, 21)
        Me.UcDateCtl1.TabIndex = 61
        '
        'FrmCVConsultation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(914, 661)
        Me.Controls.Add(Me.PnlWidget)
        Me.Controls.Add(Me.CmdNewConsult)
        Me.Controls.Add(Me.BtnPrintVisit)
        Me.Controls.Add(Me.UcDateCtl1)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TxtCaseFile)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtImageFileName)
        Me.Controls.Add(Me.TxtHeight)
        Me.Controls.Add(Me.TextName)
        Me.Controls.Add(Me.TxtWeight)
        Me.Controls.Add(Me.TxtOtherRx)
        Me.Controls.Add(Me.TxtFeeCharged)
        Me.Controls.Add(Me.TxtBloodPressure)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.CmbHering)
        Me.Controls.Add(Me.CmbConfidence)
        Me.Controls.Add(Me.BtnFamilies)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DateTimePicker2)
        Me.Controls.Add(Me.CmbRx3)
        Me.Controls.Add(Me.CmbPot3)
        Me.Controls.Add(Me.CmbFre3)
        Me.Controls.Add(Me.CmbRx2)
        Me.Controls.Add(Me.CmbPot2)
        Me.Controls.Add(Me.CmbFre2)
        Me.Controls.Add(Me.BtnRepertorise)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.BtnPrevious)
        Me.Controls.Add(Me.BtnSaveVisit)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnNextVisit)
        Me.Controls.Add(Me.CmbSetting)
        Me.Controls.Add(Me.CmbFrequency)
        Me.Controls.Add(Me.CmbWellbeing)
        Me.Controls.Add(Me.CmbPotency)
        Me.Controls.Add(Me.CmbRxPrescribed)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.Name = "FrmCVConsultation"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consultation"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
