<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmBackup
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ChkRCasesVisits As System.Windows.Forms.CheckBox
    Public WithEvents ChkCasesVisits As System.Windows.Forms.CheckBox
    Public WithEvents ChkRSynonyms As System.Windows.Forms.CheckBox
    Public WithEvents ChkSynonyms As System.Windows.Forms.CheckBox
    Public WithEvents ChkRRepertory As System.Windows.Forms.CheckBox
    Public WithEvents ChkRepertory As System.Windows.Forms.CheckBox
    Public WithEvents ChkRRelationships As System.Windows.Forms.CheckBox
    Public WithEvents ChkRKeynotes As System.Windows.Forms.CheckBox
    Public WithEvents ChkRelationship As System.Windows.Forms.CheckBox
    Public WithEvents ChkKeynote As System.Windows.Forms.CheckBox
    Public WithEvents ChkRCases As System.Windows.Forms.CheckBox
    Public WithEvents ChkRNotes As System.Windows.Forms.CheckBox
    Public WithEvents ChkRMM As System.Windows.Forms.CheckBox
    Public WithEvents ChkCases As System.Windows.Forms.CheckBox
    Public WithEvents ChkNotes As System.Windows.Forms.CheckBox
    Public WithEvents ChkImages As System.Windows.Forms.CheckBox
    Public WithEvents CmdRestore As System.Windows.Forms.Button
    Public WithEvents CmdBackup As System.Windows.Forms.Button
    Public WithEvents ChkRConfig As System.Windows.Forms.CheckBox
    Public WithEvents ChkConfig As System.Windows.Forms.CheckBox
    Public WithEvents ChkRepChanges As System.Windows.Forms.CheckBox
    Public WithEvents ChkRRepChanges As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkRCasesVisits = New System.Windows.Forms.CheckBox()
        Me.ChkCasesVisits = New System.Windows.Forms.CheckBox()
        Me.ChkRSynonyms = New System.Windows.Forms.CheckBox()
        Me.ChkSynonyms = New System.Windows.Forms.CheckBox()
        Me.ChkRConfig = New System.Windows.Forms.CheckBox()
        Me.ChkConfig = New System.Windows.Forms.CheckBox()
        Me.ChkRepChanges = New System.Windows.Forms.CheckBox()
        Me.ChkRRepChanges = New System.Windows.Forms.CheckBox()
        Me.ChkRRepertory = New System.Windows.Forms.CheckBox()
        Me.ChkRepertory = New System.Windows.Forms.CheckBox()
        Me.ChkRRelationships = New System.Windows.Forms.CheckBox()
        Me.ChkRKeynotes = New System.Windows.Forms.CheckBox()
        Me.ChkRelationship = New System.Windows.Forms.CheckBox()
        Me.ChkKeynote = New System.Windows.Forms.CheckBox()
        Me.ChkRCases = New System.Windows.Forms.CheckBox()
        Me.ChkRNotes = New System.Windows.Forms.CheckBox()
        Me.ChkRMM = New System.Windows.Forms.CheckBox()
        Me.ChkCases = New System.Windows.Forms.CheckBox()
        Me.ChkNotes = New System.Windows.Forms.CheckBox()
        Me.ChkImages = New System.Windows.Forms.CheckBox()
        Me.CmdRestore = New System.Windows.Forms.Button()
        Me.CmdBackup = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ChkRCasesVisits
        '
        Me.ChkRCasesVisits.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRCasesVisits.Checked = True
        Me.ChkRCasesVisits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRCasesVisits.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRCasesVisits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRCasesVisits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRCasesVisits.Location = New System.Drawing.Point(182, 257)
        Me.ChkRCasesVisits.Name = "ChkRCasesVisits"
        Me.ChkRCasesVisits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRCasesVisits.Size = New System.Drawing.Size(144, 30)
        Me.ChkRCasesVisits.TabIndex = 18
        Me.ChkRCasesVisits.Text = "Patient records"
        Me.ToolTip1.SetToolTip(Me.ChkRCasesVisits, "Synonyms, Connections, Book Orders")
        Me.ChkRCasesVisits.UseVisualStyleBackColor = False
        '
        'ChkCasesVisits
        '
        Me.ChkCasesVisits.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCasesVisits.Checked = True
        Me.ChkCasesVisits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCasesVisits.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCasesVisits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCasesVisits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCasesVisits.Location = New System.Drawing.Point(182, 94)
        Me.ChkCasesVisits.Name = "ChkCasesVisits"
        Me.ChkCasesVisits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCasesVisits.Size = New System.Drawing.Size(144, 29)
        Me.ChkCasesVisits.TabIndex = 8
        Me.ChkCasesVisits.Text = "Patient Records"
        Me.ToolTip1.SetToolTip(Me.ChkCasesVisits, "Patient records")
        Me.ChkCasesVisits.UseVisualStyleBackColor = False
        '
        'ChkRSynonyms
        '
        Me.ChkRSynonyms.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRSynonyms.Checked = True
        Me.ChkRSynonyms.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRSynonyms.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRSynonyms.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRSynonyms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRSynonyms.Location = New System.Drawing.Point(182, 230)
        Me.ChkRSynonyms.Name = "ChkRSynonyms"
        Me.ChkRSynonyms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRSynonyms.Size = New System.Drawing.Size(144, 29)
        Me.ChkRSynonyms.TabIndex = 17
        Me.ChkRSynonyms.Text = "My Synonyms, etc"
        Me.ToolTip1.SetToolTip(Me.ChkRSynonyms, "Synonyms, Connections, Book Orders")
        Me.ChkRSynonyms.UseVisualStyleBackColor = False
        '
        'ChkSynonyms
        '
        Me.ChkSynonyms.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSynonyms.Checked = True
        Me.ChkSynonyms.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSynonyms.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSynonyms.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSynonyms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSynonyms.Location = New System.Drawing.Point(182, 66)
        Me.ChkSynonyms.Name = "ChkSynonyms"
        Me.ChkSynonyms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSynonyms.Size = New System.Drawing.Size(144, 30)
        Me.ChkSynonyms.TabIndex = 7
        Me.ChkSynonyms.Text = "My Synonyms, etc"
        Me.ToolTip1.SetToolTip(Me.ChkSynonyms, "Synonyms, Connections, Book Orders")
        Me.ChkSynonyms.UseVisualStyleBackColor = False
        '
        'ChkRConfig
        '
        Me.ChkRConfig.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRConfig.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRConfig.Location = New System.Drawing.Point(10, 284)
        Me.ChkRConfig.Name = "ChkRConfig"
        Me.ChkRConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRConfig.Size = New System.Drawing.Size(144, 30)
        Me.ChkRConfig.TabIndex = 14
        Me.ChkRConfig.Text = "Configuration files"
        Me.ToolTip1.SetToolTip(Me.ChkRConfig, "DRAVIRIO.ini etc")
        Me.ChkRConfig.UseVisualStyleBackColor = False
        '
        'ChkConfig
        '
        Me.ChkConfig.BackColor = System.Drawing.SystemColors.Control
        Me.ChkConfig.Checked = True
        Me.ChkConfig.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkConfig.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkConfig.Location = New System.Drawing.Point(10, 121)
        Me.ChkConfig.Name = "ChkConfig"
        Me.ChkConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkConfig.Size = New System.Drawing.Size(144, 29)
        Me.ChkConfig.TabIndex = 4
        Me.ChkConfig.Text = "Configuration files"
        Me.ToolTip1.SetToolTip(Me.ChkConfig, "DRAVIRIO.ini etc")
        Me.ChkConfig.UseVisualStyleBackColor = False
        '
        'ChkRepChanges
        '
        Me.ChkRepChanges.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRepChanges.Checked = True
        Me.ChkRepChanges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRepChanges.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRepChanges.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRepChanges.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRepChanges.Location = New System.Drawing.Point(182, 121)
        Me.ChkRepChanges.Name = "ChkRepChanges"
        Me.ChkRepChanges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRepChanges.Size = New System.Drawing.Size(144, 29)
        Me.ChkRepChanges.TabIndex = 9
        Me.ChkRepChanges.Text = "Rep Changes"
        Me.ToolTip1.SetToolTip(Me.ChkRepChanges, "User changes to rubrics")
        Me.ChkRepChanges.UseVisualStyleBackColor = False
        '
        'ChkRRepChanges
        '
        Me.ChkRRepChanges.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRRepChanges.Checked = True
        Me.ChkRRepChanges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRRepChanges.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRRepChanges.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRRepChanges.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRRepChanges.Location = New System.Drawing.Point(182, 284)
        Me.ChkRRepChanges.Name = "ChkRRepChanges"
        Me.ChkRRepChanges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRRepChanges.Size = New System.Drawing.Size(144, 30)
        Me.ChkRRepChanges.TabIndex = 19
        Me.ChkRRepChanges.Text = "Rep Changes"
        Me.ToolTip1.SetToolTip(Me.ChkRRepChanges, "User changes to rubrics")
        Me.ChkRRepChanges.UseVisualStyleBackColor = False
        '
        'ChkRRepertory
        '
        Me.ChkRRepertory.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRRepertory.Checked = True
        Me.ChkRRepertory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRRepertory.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRRepertory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRRepertory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRRepertory.Location = New System.Drawing.Point(182, 203)
        Me.ChkRRepertory.Name = "ChkRRepertory"
        Me.ChkRRepertory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRRepertory.Size = New System.Drawing.Size(144, 29)
        Me.ChkRRepertory.TabIndex = 16
        Me.ChkRRepertory.Text = "My Repertory"
        Me.ChkRRepertory.UseVisualStyleBackColor = False
        '
        'ChkRepertory
        '
        Me.ChkRepertory.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRepertory.Checked = True
        Me.ChkRepertory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRepertory.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRepertory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRepertory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRepertory.Location = New System.Drawing.Point(182, 38)
        Me.ChkRepertory.Name = "ChkRepertory"
        Me.ChkRepertory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRepertory.Size = New System.Drawing.Size(144, 30)
        Me.ChkRepertory.TabIndex = 6
        Me.ChkRepertory.Text = "My Repertory"
        Me.ChkRepertory.UseVisualStyleBackColor = False
        '
        'ChkRRelationships
        '
        Me.ChkRRelationships.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRRelationships.Checked = True
        Me.ChkRRelationships.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRRelationships.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRRelationships.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRRelationships.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRRelationships.Location = New System.Drawing.Point(182, 176)
        Me.ChkRRelationships.Name = "ChkRRelationships"
        Me.ChkRRelationships.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRRelationships.Size = New System.Drawing.Size(144, 29)
        Me.ChkRRelationships.TabIndex = 15
        Me.ChkRRelationships.Text = "My Relationships"
        Me.ChkRRelationships.UseVisualStyleBackColor = False
        '
        'ChkRKeynotes
        '
        Me.ChkRKeynotes.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRKeynotes.Checked = True
        Me.ChkRKeynotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRKeynotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRKeynotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRKeynotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRKeynotes.Location = New System.Drawing.Point(10, 257)
        Me.ChkRKeynotes.Name = "ChkRKeynotes"
        Me.ChkRKeynotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRKeynotes.Size = New System.Drawing.Size(144, 30)
        Me.ChkRKeynotes.TabIndex = 13
        Me.ChkRKeynotes.Text = "My Keynotes"
        Me.ChkRKeynotes.UseVisualStyleBackColor = False
        '
        'ChkRelationship
        '
        Me.ChkRelationship.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRelationship.Checked = True
        Me.ChkRelationship.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRelationship.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRelationship.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRelationship.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRelationship.Location = New System.Drawing.Point(182, 10)
        Me.ChkRelationship.Name = "ChkRelationship"
        Me.ChkRelationship.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRelationship.Size = New System.Drawing.Size(144, 29)
        Me.ChkRelationship.TabIndex = 5
        Me.ChkRelationship.Text = "My Relationships"
        Me.ChkRelationship.UseVisualStyleBackColor = False
        '
        'ChkKeynote
        '
        Me.ChkKeynote.BackColor = System.Drawing.SystemColors.Control
        Me.ChkKeynote.Checked = True
        Me.ChkKeynote.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkKeynote.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkKeynote.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkKeynote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkKeynote.Location = New System.Drawing.Point(10, 94)
        Me.ChkKeynote.Name = "ChkKeynote"
        Me.ChkKeynote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkKeynote.Size = New System.Drawing.Size(144, 29)
        Me.ChkKeynote.TabIndex = 3
        Me.ChkKeynote.Text = "My Keynotes"
        Me.ChkKeynote.UseVisualStyleBackColor = False
        '
        'ChkRCases
        '
        Me.ChkRCases.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRCases.Checked = True
        Me.ChkRCases.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRCases.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRCases.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRCases.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRCases.Location = New System.Drawing.Point(10, 230)
        Me.ChkRCases.Name = "ChkRCases"
        Me.ChkRCases.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRCases.Size = New System.Drawing.Size(144, 29)
        Me.ChkRCases.TabIndex = 12
        Me.ChkRCases.Text = "My Cases"
        Me.ChkRCases.UseVisualStyleBackColor = False
        '
        'ChkRNotes
        '
        Me.ChkRNotes.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRNotes.Checked = True
        Me.ChkRNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRNotes.Location = New System.Drawing.Point(10, 203)
        Me.ChkRNotes.Name = "ChkRNotes"
        Me.ChkRNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRNotes.Size = New System.Drawing.Size(144, 29)
        Me.ChkRNotes.TabIndex = 11
        Me.ChkRNotes.Text = "My Notes"
        Me.ChkRNotes.UseVisualStyleBackColor = False
        '
        'ChkRMM
        '
        Me.ChkRMM.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRMM.Checked = True
        Me.ChkRMM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRMM.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRMM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRMM.Location = New System.Drawing.Point(10, 176)
        Me.ChkRMM.Name = "ChkRMM"
        Me.ChkRMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRMM.Size = New System.Drawing.Size(144, 29)
        Me.ChkRMM.TabIndex = 10
        Me.ChkRMM.Text = "My Multimedia"
        Me.ChkRMM.UseVisualStyleBackColor = False
        '
        'ChkCases
        '
        Me.ChkCases.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCases.Checked = True
        Me.ChkCases.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCases.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCases.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCases.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCases.Location = New System.Drawing.Point(10, 66)
        Me.ChkCases.Name = "ChkCases"
        Me.ChkCases.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCases.Size = New System.Drawing.Size(144, 30)
        Me.ChkCases.TabIndex = 2
        Me.ChkCases.Text = "My Cases"
        Me.ChkCases.UseVisualStyleBackColor = False
        '
        'ChkNotes
        '
        Me.ChkNotes.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNotes.Checked = True
        Me.ChkNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNotes.Location = New System.Drawing.Point(10, 38)
        Me.ChkNotes.Name = "ChkNotes"
        Me.ChkNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNotes.Size = New System.Drawing.Size(144, 30)
        Me.ChkNotes.TabIndex = 1
        Me.ChkNotes.Text = "My Notes"
        Me.ChkNotes.UseVisualStyleBackColor = False
        '
        'ChkImages
        '
        Me.ChkImages.BackColor = System.Drawing.SystemColors.Control
        Me.ChkImages.Checked = True
        Me.ChkImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkImages.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkImages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkImages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkImages.Location = New System.Drawing.Point(10, 10)
        Me.ChkImages.Name = "ChkImages"
        Me.ChkImages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkImages.Size = New System.Drawing.Size(144, 29)
        Me.ChkImages.TabIndex = 0
        Me.ChkImages.Text = "My Multimedia"
        Me.ChkImages.UseVisualStyleBackColor = False
        '
        'CmdRestore
        '
        Me.CmdRestore.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRestore.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRestore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRestore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRestore.Location = New System.Drawing.Point(340, 280)
        Me.CmdRestore.Name = "CmdRestore"
        Me.CmdRestore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRestore.Size = New System.Drawing.Size(87, 37)
        Me.CmdRestore.TabIndex = 21
        Me.CmdRestore.Text = "&Restore"
        Me.CmdRestore.UseVisualStyleBackColor = False
        '
        'CmdBackup
        '
        Me.CmdBackup.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBackup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBackup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBackup.Location = New System.Drawing.Point(340, 114)
        Me.CmdBackup.Name = "CmdBackup"
        Me.CmdBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBackup.Size = New System.Drawing.Size(87, 36)
        Me.CmdBackup.TabIndex = 20
        Me.CmdBackup.Text = "&Backup"
        Me.CmdBackup.UseVisualStyleBackColor = False
        '
        'FrmBackup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 18)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(532, 393)
        Me.Controls.Add(Me.ChkRRepChanges)
        Me.Controls.Add(Me.ChkRepChanges)
        Me.Controls.Add(Me.ChkConfig)
        Me.Controls.Add(Me.ChkRCasesVisits)
        Me.Controls.Add(Me.ChkCasesVisits)
        Me.Controls.Add(Me.ChkRSynonyms)
        Me.Controls.Add(Me.ChkSynonyms)
        Me.Controls.Add(Me.ChkRRepertory)
        Me.Controls.Add(Me.ChkRepertory)
        Me.Controls.Add(Me.ChkRRelationships)
        Me.Controls.Add(Me.ChkRKeynotes)
        Me.Controls.Add(Me.ChkRelationship)
        Me.Controls.Add(Me.ChkKeynote)
        Me.Controls.Add(Me.ChkRCases)
        Me.Controls.Add(Me.ChkRNotes)
        Me.Controls.Add(Me.ChkRMM)
        Me.Controls.Add(Me.ChkCases)
        Me.Controls.Add(Me.ChkNotes)
        Me.Controls.Add(Me.ChkImages)
        Me.Controls.Add(Me.ChkRConfig)
        Me.Controls.Add(Me.CmdRestore)
        Me.Controls.Add(Me.CmdBackup)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBackup"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Backup/Restore"
        Me.ResumeLayout(False)

    End Sub
End Class
