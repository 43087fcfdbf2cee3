<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAutoDimension
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents TextOffSet As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents CheckDimAllCavities As System.Windows.Forms.CheckBox
	Public WithEvents CmdFaceOrigin As System.Windows.Forms.Button
	Public WithEvents CmdStartAutoDimensioning As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents LabelStatus2 As System.Windows.Forms.Label
	Public WithEvents LabelStatus1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.TextOffSet = New System.Windows.Forms.TextBox()
        Me.CheckDimAllCavities = New System.Windows.Forms.CheckBox()
        Me.CmdFaceOrigin = New System.Windows.Forms.Button()
        Me.CmdStartAutoDimensioning = New System.Windows.Forms.Button()
        Me.btnConfigOptions = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me._Frame8_1 = New System.Windows.Forms.GroupBox()
        Me._Frame3_0 = New System.Windows.Forms.GroupBox()
        Me.OptAYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptAYLeft = New System.Windows.Forms.RadioButton()
        Me.OptAYRight = New System.Windows.Forms.RadioButton()
        Me._Frame9_2 = New System.Windows.Forms.GroupBox()
        Me.OptAXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptAXTop = New System.Windows.Forms.RadioButton()
        Me.OptAXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame8_2 = New System.Windows.Forms.GroupBox()
        Me._Frame9_3 = New System.Windows.Forms.GroupBox()
        Me.OptBXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptBXTop = New System.Windows.Forms.RadioButton()
        Me.OptBXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame3_1 = New System.Windows.Forms.GroupBox()
        Me.OptBYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptBYLeft = New System.Windows.Forms.RadioButton()
        Me.OptBYRight = New System.Windows.Forms.RadioButton()
        Me._Frame8_3 = New System.Windows.Forms.GroupBox()
        Me._Frame3_2 = New System.Windows.Forms.GroupBox()
        Me.OptCYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptCYLeft = New System.Windows.Forms.RadioButton()
        Me.OptCYRight = New System.Windows.Forms.RadioButton()
        Me._Frame9_4 = New System.Windows.Forms.GroupBox()
        Me.OptCXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptCXTop = New System.Windows.Forms.RadioButton()
        Me.OptCXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame8_4 = New System.Windows.Forms.GroupBox()
        Me._Frame3_3 = New System.Windows.Forms.GroupBox()
        Me.OptDYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptDYLeft = New System.Windows.Forms.RadioButton()
        Me.OptDYRight = New System.Windows.Forms.RadioButton()
        Me._Frame9_5 = New System.Windows.Forms.GroupBox()
        Me.OptDXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptDXTop = New System.Windows.Forms.RadioButton()
        Me.OptDXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame8_5 = New System.Windows.Forms.GroupBox()
        Me._Frame9_6 = New System.Windows.Forms.GroupBox()
        Me.OptEXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptEXTop = New System.Windows.Forms.RadioButton()
        Me.OptEXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame3_4 = New System.Windows.Forms.GroupBox()
        Me.OptEYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptEYLeft = New System.Windows.Forms.RadioButton()
        Me.OptEYRight = New System.Windows.Forms.RadioButton()
        Me._Frame8_0 = New System.Windows.Forms.GroupBox()
        Me._Frame9_0 = New System.Windows.Forms.GroupBox()
        Me.OptFXBothsides = New System.Windows.Forms.RadioButton()
        Me.OptFXTop = New System.Windows.Forms.RadioButton()
        Me.OptFXBottom = New System.Windows.Forms.RadioButton()
        Me._Frame3_5 = New System.Windows.Forms.GroupBox()
        Me.OptFYBothsides = New System.Windows.Forms.RadioButton()
        Me.OptFYLeft = New System.Windows.Forms.RadioButton()
        Me.OptFYRight = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelStatus2 = New System.Windows.Forms.Label()
        Me.LabelStatus1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Frame1.SuspendLayout
        Me._Frame8_1.SuspendLayout
        Me._Frame3_0.SuspendLayout
        Me._Frame9_2.SuspendLayout
        Me._Frame8_2.SuspendLayout
        Me._Frame9_3.SuspendLayout
        Me._Frame3_1.SuspendLayout
        Me._Frame8_3.SuspendLayout
        Me._Frame3_2.SuspendLayout
        Me._Frame9_4.SuspendLayout
        Me._Frame8_4.SuspendLayout
        Me._Frame3_3.SuspendLayout
        Me._Frame9_5.SuspendLayout
        Me._Frame8_5.SuspendLayout
        Me._Frame9_6.SuspendLayout
        Me._Frame3_4.SuspendLayout
        Me._Frame8_0.SuspendLayout
        Me._Frame9_0.SuspendLayout
        Me._Frame3_5.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(165, 88)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(60, 25)
        Me.CmdCancel.TabIndex = 2
        Me.CmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, "Close")
        Me.CmdCancel.UseVisualStyleBackColor = true
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = false
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(567, 445)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(65, 25)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.TabStop = false
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Help")
        Me.cmdHelp.UseVisualStyleBackColor = true
        Me.cmdHelp.Visible = false
        '
        'TextOffSet
        '
        Me.TextOffSet.AcceptsReturn = true
        Me.TextOffSet.BackColor = System.Drawing.SystemColors.Window
        Me.TextOffSet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextOffSet.Enabled = false
        Me.TextOffSet.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextOffSet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextOffSet.Location = New System.Drawing.Point(458, 399)
        Me.TextOffSet.MaxLength = 5
        Me.TextOffSet.Name = "TextOffSet"
        Me.TextOffSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextOffSet.Size = New System.Drawing.Size(41, 20)
        Me.TextOffSet.TabIndex = 0
        Me.TextOffSet.TabStop = false
        Me.TextOffSet.Text = "0.2"
        Me.ToolTip1.SetToolTip(Me.TextOffSet, "Dimension text offset from view edge")
        Me.TextOffSet.Visible = false
        '
        'CheckDimAllCavities
        '
        Me.CheckDimAllCavities.BackColor = System.Drawing.SystemColors.Control
        Me.CheckDimAllCavities.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckDimAllCavities.Enabled = false
        Me.CheckDimAllCavities.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckDimAllCavities.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckDimAllCavities.Location = New System.Drawing.Point(336, 425)
        Me.CheckDimAllCavities.Name = "CheckDimAllCavities"
        Me.CheckDimAllCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckDimAllCavities.Size = New System.Drawing.Size(143, 16)
        Me.CheckDimAllCavities.TabIndex = 1
        Me.CheckDimAllCavities.TabStop = false
        Me.CheckDimAllCavities.Text = "Dimension All Cavities"
        Me.ToolTip1.SetToolTip(Me.CheckDimAllCavities, "Dimension all cavities of footprint")
        Me.CheckDimAllCavities.UseVisualStyleBackColor = true
        Me.CheckDimAllCavities.Visible = false
        '
        'CmdFaceOrigin
        '
        Me.CmdFaceOrigin.BackColor = System.Drawing.SystemColors.Control
        Me.CmdFaceOrigin.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdFaceOrigin.Enabled = false
        Me.CmdFaceOrigin.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdFaceOrigin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdFaceOrigin.Location = New System.Drawing.Point(638, 445)
        Me.CmdFaceOrigin.Name = "CmdFaceOrigin"
        Me.CmdFaceOrigin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdFaceOrigin.Size = New System.Drawing.Size(104, 25)
        Me.CmdFaceOrigin.TabIndex = 5
        Me.CmdFaceOrigin.Text = "Set Face Origin"
        Me.ToolTip1.SetToolTip(Me.CmdFaceOrigin, "Start Auto-dimensioning")
        Me.CmdFaceOrigin.UseVisualStyleBackColor = true
        Me.CmdFaceOrigin.Visible = false
        '
        'CmdStartAutoDimensioning
        '
        Me.CmdStartAutoDimensioning.BackColor = System.Drawing.SystemColors.Control
        Me.CmdStartAutoDimensioning.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdStartAutoDimensioning.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdStartAutoDimensioning.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdStartAutoDimensioning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdStartAutoDimensioning.Location = New System.Drawing.Point(45, 88)
        Me.CmdStartAutoDimensioning.Name = "CmdStartAutoDimensioning"
        Me.CmdStartAutoDimensioning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdStartAutoDimensioning.Size = New System.Drawing.Size(114, 25)
        Me.CmdStartAutoDimensioning.TabIndex = 1
        Me.CmdStartAutoDimensioning.Text = "Create Dimensions"
        Me.ToolTip1.SetToolTip(Me.CmdStartAutoDimensioning, "Create Dimensions")
        Me.CmdStartAutoDimensioning.UseVisualStyleBackColor = true
        '
        'btnConfigOptions
        '
        Me.btnConfigOptions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnConfigOptions.Location = New System.Drawing.Point(14, 22)
        Me.btnConfigOptions.Name = "btnConfigOptions"
        Me.btnConfigOptions.Size = New System.Drawing.Size(188, 25)
        Me.btnConfigOptions.TabIndex = 0
        Me.btnConfigOptions.Text = "Configure Dimensioning Options..."
        Me.ToolTip1.SetToolTip(Me.btnConfigOptions, "Configure Auto Dimensioning Options")
        Me.btnConfigOptions.UseVisualStyleBackColor = true
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me._Frame8_1)
        Me.Frame1.Controls.Add(Me._Frame8_2)
        Me.Frame1.Controls.Add(Me._Frame8_3)
        Me.Frame1.Controls.Add(Me._Frame8_4)
        Me.Frame1.Controls.Add(Me._Frame8_5)
        Me.Frame1.Controls.Add(Me._Frame8_0)
        Me.Frame1.Enabled = false
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.Location = New System.Drawing.Point(324, 9)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(441, 384)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = false
        Me.Frame1.Text = "Dimension Orientation"
        Me.Frame1.Visible = false
        '
        '_Frame8_1
        '
        Me._Frame8_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_1.Controls.Add(Me._Frame3_0)
        Me._Frame8_1.Controls.Add(Me._Frame9_2)
        Me._Frame8_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_1.Location = New System.Drawing.Point(8, 11)
        Me._Frame8_1.Name = "_Frame8_1"
        Me._Frame8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_1.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_1.TabIndex = 0
        Me._Frame8_1.TabStop = false
        Me._Frame8_1.Text = "Face A"
        '
        '_Frame3_0
        '
        Me._Frame3_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_0.Controls.Add(Me.OptAYBothsides)
        Me._Frame3_0.Controls.Add(Me.OptAYLeft)
        Me._Frame3_0.Controls.Add(Me.OptAYRight)
        Me._Frame3_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_0.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_0.Name = "_Frame3_0"
        Me._Frame3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_0.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_0.TabIndex = 1
        Me._Frame3_0.TabStop = false
        Me._Frame3_0.Text = "Y-Dimension"
        '
        'OptAYBothsides
        '
        Me.OptAYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptAYBothsides.Checked = true
        Me.OptAYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAYBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptAYBothsides.Name = "OptAYBothsides"
        Me.OptAYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAYBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptAYBothsides.TabIndex = 0
        Me.OptAYBothsides.TabStop = true
        Me.OptAYBothsides.Text = "Bothsides"
        Me.OptAYBothsides.UseVisualStyleBackColor = true
        '
        'OptAYLeft
        '
        Me.OptAYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptAYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptAYLeft.Name = "OptAYLeft"
        Me.OptAYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAYLeft.Size = New System.Drawing.Size(44, 16)
        Me.OptAYLeft.TabIndex = 1
        Me.OptAYLeft.Text = "Left"
        Me.OptAYLeft.UseVisualStyleBackColor = true
        '
        'OptAYRight
        '
        Me.OptAYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptAYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptAYRight.Name = "OptAYRight"
        Me.OptAYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAYRight.Size = New System.Drawing.Size(49, 16)
        Me.OptAYRight.TabIndex = 2
        Me.OptAYRight.Text = "Right"
        Me.OptAYRight.UseVisualStyleBackColor = true
        '
        '_Frame9_2
        '
        Me._Frame9_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_2.Controls.Add(Me.OptAXBothsides)
        Me._Frame9_2.Controls.Add(Me.OptAXTop)
        Me._Frame9_2.Controls.Add(Me.OptAXBottom)
        Me._Frame9_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_2.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_2.Name = "_Frame9_2"
        Me._Frame9_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_2.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_2.TabIndex = 0
        Me._Frame9_2.TabStop = false
        Me._Frame9_2.Text = "X-Dimension"
        '
        'OptAXBothsides
        '
        Me.OptAXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptAXBothsides.Checked = true
        Me.OptAXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptAXBothsides.Name = "OptAXBothsides"
        Me.OptAXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptAXBothsides.TabIndex = 0
        Me.OptAXBothsides.TabStop = true
        Me.OptAXBothsides.Text = "Bothsides"
        Me.OptAXBothsides.UseVisualStyleBackColor = true
        '
        'OptAXTop
        '
        Me.OptAXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptAXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAXTop.Location = New System.Drawing.Point(85, 15)
        Me.OptAXTop.Name = "OptAXTop"
        Me.OptAXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptAXTop.TabIndex = 1
        Me.OptAXTop.Text = "Top"
        Me.OptAXTop.UseVisualStyleBackColor = true
        '
        'OptAXBottom
        '
        Me.OptAXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptAXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptAXBottom.Name = "OptAXBottom"
        Me.OptAXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptAXBottom.TabIndex = 2
        Me.OptAXBottom.Text = "Bottom"
        Me.OptAXBottom.UseVisualStyleBackColor = true
        '
        '_Frame8_2
        '
        Me._Frame8_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_2.Controls.Add(Me._Frame9_3)
        Me._Frame8_2.Controls.Add(Me._Frame3_1)
        Me._Frame8_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_2.Location = New System.Drawing.Point(8, 72)
        Me._Frame8_2.Name = "_Frame8_2"
        Me._Frame8_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_2.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_2.TabIndex = 2
        Me._Frame8_2.TabStop = false
        Me._Frame8_2.Text = "Face B"
        '
        '_Frame9_3
        '
        Me._Frame9_3.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_3.Controls.Add(Me.OptBXBothsides)
        Me._Frame9_3.Controls.Add(Me.OptBXTop)
        Me._Frame9_3.Controls.Add(Me.OptBXBottom)
        Me._Frame9_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_3.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_3.Name = "_Frame9_3"
        Me._Frame9_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_3.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_3.TabIndex = 0
        Me._Frame9_3.TabStop = false
        Me._Frame9_3.Text = "X-Dimension"
        '
        'OptBXBothsides
        '
        Me.OptBXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptBXBothsides.Checked = true
        Me.OptBXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptBXBothsides.Name = "OptBXBothsides"
        Me.OptBXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptBXBothsides.TabIndex = 0
        Me.OptBXBothsides.TabStop = true
        Me.OptBXBothsides.Text = "Bothsides"
        Me.OptBXBothsides.UseVisualStyleBackColor = true
        '
        'OptBXTop
        '
        Me.OptBXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptBXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBXTop.Location = New System.Drawing.Point(84, 15)
        Me.OptBXTop.Name = "OptBXTop"
        Me.OptBXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptBXTop.TabIndex = 1
        Me.OptBXTop.Text = "Top"
        Me.OptBXTop.UseVisualStyleBackColor = true
        '
        'OptBXBottom
        '
        Me.OptBXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptBXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptBXBottom.Name = "OptBXBottom"
        Me.OptBXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptBXBottom.TabIndex = 2
        Me.OptBXBottom.Text = "Bottom"
        Me.OptBXBottom.UseVisualStyleBackColor = true
        '
        '_Frame3_1
        '
        Me._Frame3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_1.Controls.Add(Me.OptBYBothsides)
        Me._Frame3_1.Controls.Add(Me.OptBYLeft)
        Me._Frame3_1.Controls.Add(Me.OptBYRight)
        Me._Frame3_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_1.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_1.Name = "_Frame3_1"
        Me._Frame3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_1.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_1.TabIndex = 1
        Me._Frame3_1.TabStop = false
        Me._Frame3_1.Text = "Y-Dimension"
        '
        'OptBYBothsides
        '
        Me.OptBYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptBYBothsides.Checked = true
        Me.OptBYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBYBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptBYBothsides.Name = "OptBYBothsides"
        Me.OptBYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBYBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptBYBothsides.TabIndex = 0
        Me.OptBYBothsides.TabStop = true
        Me.OptBYBothsides.Text = "Bothsides"
        Me.OptBYBothsides.UseVisualStyleBackColor = true
        '
        'OptBYLeft
        '
        Me.OptBYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptBYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptBYLeft.Name = "OptBYLeft"
        Me.OptBYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBYLeft.Size = New System.Drawing.Size(44, 16)
        Me.OptBYLeft.TabIndex = 1
        Me.OptBYLeft.Text = "Left"
        Me.OptBYLeft.UseVisualStyleBackColor = true
        '
        'OptBYRight
        '
        Me.OptBYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptBYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptBYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptBYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptBYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptBYRight.Name = "OptBYRight"
        Me.OptBYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptBYRight.Size = New System.Drawing.Size(49, 16)
        Me.OptBYRight.TabIndex = 2
        Me.OptBYRight.Text = "Right"
        Me.OptBYRight.UseVisualStyleBackColor = true
        '
        '_Frame8_3
        '
        Me._Frame8_3.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_3.Controls.Add(Me._Frame3_2)
        Me._Frame8_3.Controls.Add(Me._Frame9_4)
        Me._Frame8_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_3.Location = New System.Drawing.Point(8, 134)
        Me._Frame8_3.Name = "_Frame8_3"
        Me._Frame8_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_3.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_3.TabIndex = 2
        Me._Frame8_3.TabStop = false
        Me._Frame8_3.Text = "Face C"
        '
        '_Frame3_2
        '
        Me._Frame3_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_2.Controls.Add(Me.OptCYBothsides)
        Me._Frame3_2.Controls.Add(Me.OptCYLeft)
        Me._Frame3_2.Controls.Add(Me.OptCYRight)
        Me._Frame3_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_2.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_2.Name = "_Frame3_2"
        Me._Frame3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_2.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_2.TabIndex = 1
        Me._Frame3_2.TabStop = false
        Me._Frame3_2.Text = "Y-Dimension"
        '
        'OptCYBothsides
        '
        Me.OptCYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptCYBothsides.Checked = true
        Me.OptCYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCYBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptCYBothsides.Name = "OptCYBothsides"
        Me.OptCYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCYBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptCYBothsides.TabIndex = 0
        Me.OptCYBothsides.TabStop = true
        Me.OptCYBothsides.Text = "Bothsides"
        Me.OptCYBothsides.UseVisualStyleBackColor = true
        '
        'OptCYLeft
        '
        Me.OptCYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptCYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptCYLeft.Name = "OptCYLeft"
        Me.OptCYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCYLeft.Size = New System.Drawing.Size(44, 16)
        Me.OptCYLeft.TabIndex = 1
        Me.OptCYLeft.Text = "Left"
        Me.OptCYLeft.UseVisualStyleBackColor = true
        '
        'OptCYRight
        '
        Me.OptCYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptCYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptCYRight.Name = "OptCYRight"
        Me.OptCYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCYRight.Size = New System.Drawing.Size(49, 16)
        Me.OptCYRight.TabIndex = 2
        Me.OptCYRight.Text = "Right"
        Me.OptCYRight.UseVisualStyleBackColor = true
        '
        '_Frame9_4
        '
        Me._Frame9_4.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_4.Controls.Add(Me.OptCXBothsides)
        Me._Frame9_4.Controls.Add(Me.OptCXTop)
        Me._Frame9_4.Controls.Add(Me.OptCXBottom)
        Me._Frame9_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_4.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_4.Name = "_Frame9_4"
        Me._Frame9_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_4.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_4.TabIndex = 0
        Me._Frame9_4.TabStop = false
        Me._Frame9_4.Text = "X-Dimension"
        '
        'OptCXBothsides
        '
        Me.OptCXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptCXBothsides.Checked = true
        Me.OptCXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptCXBothsides.Name = "OptCXBothsides"
        Me.OptCXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptCXBothsides.TabIndex = 0
        Me.OptCXBothsides.TabStop = true
        Me.OptCXBothsides.Text = "Bothsides"
        Me.OptCXBothsides.UseVisualStyleBackColor = true
        '
        'OptCXTop
        '
        Me.OptCXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptCXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCXTop.Location = New System.Drawing.Point(84, 15)
        Me.OptCXTop.Name = "OptCXTop"
        Me.OptCXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptCXTop.TabIndex = 1
        Me.OptCXTop.Text = "Top"
        Me.OptCXTop.UseVisualStyleBackColor = true
        '
        'OptCXBottom
        '
        Me.OptCXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptCXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptCXBottom.Name = "OptCXBottom"
        Me.OptCXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptCXBottom.TabIndex = 0
        Me.OptCXBottom.Text = "Bottom"
        Me.OptCXBottom.UseVisualStyleBackColor = true
        '
        '_Frame8_4
        '
        Me._Frame8_4.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_4.Controls.Add(Me._Frame3_3)
        Me._Frame8_4.Controls.Add(Me._Frame9_5)
        Me._Frame8_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_4.Location = New System.Drawing.Point(8, 195)
        Me._Frame8_4.Name = "_Frame8_4"
        Me._Frame8_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_4.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_4.TabIndex = 3
        Me._Frame8_4.TabStop = false
        Me._Frame8_4.Text = "Face D"
        '
        '_Frame3_3
        '
        Me._Frame3_3.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_3.Controls.Add(Me.OptDYBothsides)
        Me._Frame3_3.Controls.Add(Me.OptDYLeft)
        Me._Frame3_3.Controls.Add(Me.OptDYRight)
        Me._Frame3_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_3.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_3.Name = "_Frame3_3"
        Me._Frame3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_3.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_3.TabIndex = 1
        Me._Frame3_3.TabStop = false
        Me._Frame3_3.Text = "Y-Dimension"
        '
        'OptDYBothsides
        '
        Me.OptDYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptDYBothsides.Checked = true
        Me.OptDYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDYBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptDYBothsides.Name = "OptDYBothsides"
        Me.OptDYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDYBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptDYBothsides.TabIndex = 0
        Me.OptDYBothsides.TabStop = true
        Me.OptDYBothsides.Text = "Bothsides"
        Me.OptDYBothsides.UseVisualStyleBackColor = true
        '
        'OptDYLeft
        '
        Me.OptDYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptDYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptDYLeft.Name = "OptDYLeft"
        Me.OptDYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDYLeft.Size = New System.Drawing.Size(44, 16)
        Me.OptDYLeft.TabIndex = 1
        Me.OptDYLeft.Text = "Left"
        Me.OptDYLeft.UseVisualStyleBackColor = true
        '
        'OptDYRight
        '
        Me.OptDYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptDYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptDYRight.Name = "OptDYRight"
        Me.OptDYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDYRight.Size = New System.Drawing.Size(49, 16)
        Me.OptDYRight.TabIndex = 2
        Me.OptDYRight.Text = "Right"
        Me.OptDYRight.UseVisualStyleBackColor = true
        '
        '_Frame9_5
        '
        Me._Frame9_5.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_5.Controls.Add(Me.OptDXBothsides)
        Me._Frame9_5.Controls.Add(Me.OptDXTop)
        Me._Frame9_5.Controls.Add(Me.OptDXBottom)
        Me._Frame9_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_5.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_5.Name = "_Frame9_5"
        Me._Frame9_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_5.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_5.TabIndex = 0
        Me._Frame9_5.TabStop = false
        Me._Frame9_5.Text = "X-Dimension"
        '
        'OptDXBothsides
        '
        Me.OptDXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptDXBothsides.Checked = true
        Me.OptDXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptDXBothsides.Name = "OptDXBothsides"
        Me.OptDXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptDXBothsides.TabIndex = 0
        Me.OptDXBothsides.TabStop = true
        Me.OptDXBothsides.Text = "Bothsides"
        Me.OptDXBothsides.UseVisualStyleBackColor = true
        '
        'OptDXTop
        '
        Me.OptDXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptDXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDXTop.Location = New System.Drawing.Point(84, 15)
        Me.OptDXTop.Name = "OptDXTop"
        Me.OptDXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptDXTop.TabIndex = 1
        Me.OptDXTop.Text = "Top"
        Me.OptDXTop.UseVisualStyleBackColor = true
        '
        'OptDXBottom
        '
        Me.OptDXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptDXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptDXBottom.Name = "OptDXBottom"
        Me.OptDXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptDXBottom.TabIndex = 2
        Me.OptDXBottom.Text = "Bottom"
        Me.OptDXBottom.UseVisualStyleBackColor = true
        '
        '_Frame8_5
        '
        Me._Frame8_5.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_5.Controls.Add(Me._Frame9_6)
        Me._Frame8_5.Controls.Add(Me._Frame3_4)
        Me._Frame8_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_5.Location = New System.Drawing.Point(8, 256)
        Me._Frame8_5.Name = "_Frame8_5"
        Me._Frame8_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_5.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_5.TabIndex = 4
        Me._Frame8_5.TabStop = false
        Me._Frame8_5.Text = "Face E"
        '
        '_Frame9_6
        '
        Me._Frame9_6.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_6.Controls.Add(Me.OptEXBothsides)
        Me._Frame9_6.Controls.Add(Me.OptEXTop)
        Me._Frame9_6.Controls.Add(Me.OptEXBottom)
        Me._Frame9_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_6.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_6.Name = "_Frame9_6"
        Me._Frame9_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_6.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_6.TabIndex = 0
        Me._Frame9_6.TabStop = false
        Me._Frame9_6.Text = "X-Dimension"
        '
        'OptEXBothsides
        '
        Me.OptEXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptEXBothsides.Checked = true
        Me.OptEXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptEXBothsides.Name = "OptEXBothsides"
        Me.OptEXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptEXBothsides.TabIndex = 0
        Me.OptEXBothsides.TabStop = true
        Me.OptEXBothsides.Text = "Bothsides"
        Me.OptEXBothsides.UseVisualStyleBackColor = true
        '
        'OptEXTop
        '
        Me.OptEXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptEXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEXTop.Location = New System.Drawing.Point(84, 15)
        Me.OptEXTop.Name = "OptEXTop"
        Me.OptEXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptEXTop.TabIndex = 1
        Me.OptEXTop.Text = "Top"
        Me.OptEXTop.UseVisualStyleBackColor = true
        '
        'OptEXBottom
        '
        Me.OptEXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptEXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptEXBottom.Name = "OptEXBottom"
        Me.OptEXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptEXBottom.TabIndex = 2
        Me.OptEXBottom.Text = "Bottom"
        Me.OptEXBottom.UseVisualStyleBackColor = true
        '
        '_Frame3_4
        '
        Me._Frame3_4.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_4.Controls.Add(Me.OptEYBothsides)
        Me._Frame3_4.Controls.Add(Me.OptEYLeft)
        Me._Frame3_4.Controls.Add(Me.OptEYRight)
        Me._Frame3_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_4.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_4.Name = "_Frame3_4"
        Me._Frame3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_4.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_4.TabIndex = 1
        Me._Frame3_4.TabStop = false
        Me._Frame3_4.Text = "Y-Dimension"
        '
        'OptEYBothsides
        '
        Me.OptEYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptEYBothsides.Checked = true
        Me.OptEYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEYBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptEYBothsides.Name = "OptEYBothsides"
        Me.OptEYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEYBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptEYBothsides.TabIndex = 0
        Me.OptEYBothsides.TabStop = true
        Me.OptEYBothsides.Text = "Bothsides"
        Me.OptEYBothsides.UseVisualStyleBackColor = true
        '
        'OptEYLeft
        '
        Me.OptEYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptEYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptEYLeft.Name = "OptEYLeft"
        Me.OptEYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEYLeft.Size = New System.Drawing.Size(44, 16)
        Me.OptEYLeft.TabIndex = 1
        Me.OptEYLeft.Text = "Left"
        Me.OptEYLeft.UseVisualStyleBackColor = true
        '
        'OptEYRight
        '
        Me.OptEYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptEYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptEYRight.Name = "OptEYRight"
        Me.OptEYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEYRight.Size = New System.Drawing.Size(49, 16)
        Me.OptEYRight.TabIndex = 2
        Me.OptEYRight.Text = "Right"
        Me.OptEYRight.UseVisualStyleBackColor = true
        '
        '_Frame8_0
        '
        Me._Frame8_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame8_0.Controls.Add(Me._Frame9_0)
        Me._Frame8_0.Controls.Add(Me._Frame3_5)
        Me._Frame8_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame8_0.Location = New System.Drawing.Point(8, 319)
        Me._Frame8_0.Name = "_Frame8_0"
        Me._Frame8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame8_0.Size = New System.Drawing.Size(425, 56)
        Me._Frame8_0.TabIndex = 5
        Me._Frame8_0.TabStop = false
        Me._Frame8_0.Text = "Face F"
        '
        '_Frame9_0
        '
        Me._Frame9_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame9_0.Controls.Add(Me.OptFXBothsides)
        Me._Frame9_0.Controls.Add(Me.OptFXTop)
        Me._Frame9_0.Controls.Add(Me.OptFXBottom)
        Me._Frame9_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame9_0.Location = New System.Drawing.Point(8, 11)
        Me._Frame9_0.Name = "_Frame9_0"
        Me._Frame9_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame9_0.Size = New System.Drawing.Size(201, 38)
        Me._Frame9_0.TabIndex = 0
        Me._Frame9_0.TabStop = false
        Me._Frame9_0.Text = "X-Dimension"
        '
        'OptFXBothsides
        '
        Me.OptFXBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptFXBothsides.Checked = true
        Me.OptFXBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFXBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFXBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFXBothsides.Location = New System.Drawing.Point(8, 15)
        Me.OptFXBothsides.Name = "OptFXBothsides"
        Me.OptFXBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFXBothsides.Size = New System.Drawing.Size(73, 16)
        Me.OptFXBothsides.TabIndex = 0
        Me.OptFXBothsides.TabStop = true
        Me.OptFXBothsides.Text = "Bothsides"
        Me.OptFXBothsides.UseVisualStyleBackColor = true
        '
        'OptFXTop
        '
        Me.OptFXTop.BackColor = System.Drawing.SystemColors.Control
        Me.OptFXTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFXTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFXTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFXTop.Location = New System.Drawing.Point(84, 15)
        Me.OptFXTop.Name = "OptFXTop"
        Me.OptFXTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFXTop.Size = New System.Drawing.Size(44, 16)
        Me.OptFXTop.TabIndex = 1
        Me.OptFXTop.Text = "Top"
        Me.OptFXTop.UseVisualStyleBackColor = true
        '
        'OptFXBottom
        '
        Me.OptFXBottom.BackColor = System.Drawing.SystemColors.Control
        Me.OptFXBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFXBottom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFXBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFXBottom.Location = New System.Drawing.Point(136, 15)
        Me.OptFXBottom.Name = "OptFXBottom"
        Me.OptFXBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFXBottom.Size = New System.Drawing.Size(58, 16)
        Me.OptFXBottom.TabIndex = 2
        Me.OptFXBottom.Text = "Bottom"
        Me.OptFXBottom.UseVisualStyleBackColor = true
        '
        '_Frame3_5
        '
        Me._Frame3_5.BackColor = System.Drawing.SystemColors.Control
        Me._Frame3_5.Controls.Add(Me.OptFYBothsides)
        Me._Frame3_5.Controls.Add(Me.OptFYLeft)
        Me._Frame3_5.Controls.Add(Me.OptFYRight)
        Me._Frame3_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame3_5.Location = New System.Drawing.Point(216, 11)
        Me._Frame3_5.Name = "_Frame3_5"
        Me._Frame3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_5.Size = New System.Drawing.Size(201, 38)
        Me._Frame3_5.TabIndex = 1
        Me._Frame3_5.TabStop = false
        Me._Frame3_5.Text = "Y-Dimension"
        '
        'OptFYBothsides
        '
        Me.OptFYBothsides.BackColor = System.Drawing.SystemColors.Control
        Me.OptFYBothsides.Checked = true
        Me.OptFYBothsides.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFYBothsides.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFYBothsides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFYBothsides.Location = New System.Drawing.Point(5, 15)
        Me.OptFYBothsides.Name = "OptFYBothsides"
        Me.OptFYBothsides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFYBothsides.Size = New System.Drawing.Size(76, 16)
        Me.OptFYBothsides.TabIndex = 1
        Me.OptFYBothsides.TabStop = true
        Me.OptFYBothsides.Text = "Bothsides"
        Me.OptFYBothsides.UseVisualStyleBackColor = true
        '
        'OptFYLeft
        '
        Me.OptFYLeft.BackColor = System.Drawing.SystemColors.Control
        Me.OptFYLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFYLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFYLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFYLeft.Location = New System.Drawing.Point(86, 15)
        Me.OptFYLeft.Name = "OptFYLeft"
        Me.OptFYLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFYLeft.Size = New System.Drawing.Size(49, 16)
        Me.OptFYLeft.TabIndex = 2
        Me.OptFYLeft.Text = "Left"
        Me.OptFYLeft.UseVisualStyleBackColor = true
        '
        'OptFYRight
        '
        Me.OptFYRight.BackColor = System.Drawing.SystemColors.Control
        Me.OptFYRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFYRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFYRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFYRight.Location = New System.Drawing.Point(139, 15)
        Me.OptFYRight.Name = "OptFYRight"
        Me.OptFYRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFYRight.Size = New System.Drawing.Size(56, 16)
        Me.OptFYRight.TabIndex = 0
        Me.OptFYRight.Text = "Right"
        Me.OptFYRight.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Enabled = false
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(333, 401)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(121, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Dimension Text Offset"
        Me.Label1.Visible = false
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Enabled = false
        Me.Label8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(333, 454)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(41, 16)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Status: "
        Me.Label8.Visible = false
        '
        'LabelStatus2
        '
        Me.LabelStatus2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelStatus2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelStatus2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelStatus2.Location = New System.Drawing.Point(144, 63)
        Me.LabelStatus2.Name = "LabelStatus2"
        Me.LabelStatus2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelStatus2.Size = New System.Drawing.Size(49, 16)
        Me.LabelStatus2.TabIndex = 8
        '
        'LabelStatus1
        '
        Me.LabelStatus1.BackColor = System.Drawing.SystemColors.Control
        Me.LabelStatus1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelStatus1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelStatus1.Location = New System.Drawing.Point(9, 63)
        Me.LabelStatus1.Name = "LabelStatus1"
        Me.LabelStatus1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelStatus1.Size = New System.Drawing.Size(129, 16)
        Me.LabelStatus1.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Enabled = false
        Me.Label2.Location = New System.Drawing.Point(333, 470)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 35)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Click ""Options...""  button to configure dimensioning options."
        Me.Label2.Visible = false
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnConfigOptions)
        Me.GroupBox1.Location = New System.Drawing.Point(7, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 61)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = false
        '
        'FAutoDimension
        '
        Me.AcceptButton = Me.CmdStartAutoDimensioning
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(232, 126)
        Me.Controls.Add(Me.LabelStatus2)
        Me.Controls.Add(Me.LabelStatus1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.TextOffSet)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.CheckDimAllCavities)
        Me.Controls.Add(Me.CmdFaceOrigin)
        Me.Controls.Add(Me.CmdStartAutoDimensioning)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = true
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FAutoDimension"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Auto Dimension"
        Me.ToolTip1.SetToolTip(Me, "Add ordinate dimension to cavities.")
        Me.Frame1.ResumeLayout(false)
        Me._Frame8_1.ResumeLayout(false)
        Me._Frame3_0.ResumeLayout(false)
        Me._Frame9_2.ResumeLayout(false)
        Me._Frame8_2.ResumeLayout(false)
        Me._Frame9_3.ResumeLayout(false)
        Me._Frame3_1.ResumeLayout(false)
        Me._Frame8_3.ResumeLayout(false)
        Me._Frame3_2.ResumeLayout(false)
        Me._Frame9_4.ResumeLayout(false)
        Me._Frame8_4.ResumeLayout(false)
        Me._Frame3_3.ResumeLayout(false)
        Me._Frame9_5.ResumeLayout(false)
        Me._Frame8_5.ResumeLayout(false)
        Me._Frame9_6.ResumeLayout(false)
        Me._Frame3_4.ResumeLayout(false)
        Me._Frame8_0.ResumeLayout(false)
        Me._Frame9_0.ResumeLayout(false)
        Me._Frame3_5.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
	Public WithEvents _Frame8_1 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame3_0 As System.Windows.Forms.GroupBox
	Public WithEvents OptAYBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptAYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptAYRight As System.Windows.Forms.RadioButton
	Public WithEvents _Frame9_2 As System.Windows.Forms.GroupBox
	Public WithEvents OptAXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptAXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptAXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame8_2 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame9_3 As System.Windows.Forms.GroupBox
	Public WithEvents OptBXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptBXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptBXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame3_1 As System.Windows.Forms.GroupBox
	Public WithEvents OptBYBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptBYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptBYRight As System.Windows.Forms.RadioButton
	Public WithEvents _Frame8_3 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame3_2 As System.Windows.Forms.GroupBox
	Public WithEvents OptCYBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptCYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptCYRight As System.Windows.Forms.RadioButton
	Public WithEvents _Frame9_4 As System.Windows.Forms.GroupBox
	Public WithEvents OptCXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptCXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptCXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame8_4 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame3_3 As System.Windows.Forms.GroupBox
	Public WithEvents OptDYBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptDYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptDYRight As System.Windows.Forms.RadioButton
	Public WithEvents _Frame9_5 As System.Windows.Forms.GroupBox
	Public WithEvents OptDXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptDXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptDXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame8_5 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame9_6 As System.Windows.Forms.GroupBox
	Public WithEvents OptEXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptEXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptEXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame3_4 As System.Windows.Forms.GroupBox
	Public WithEvents OptEYBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptEYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptEYRight As System.Windows.Forms.RadioButton
	Public WithEvents _Frame8_0 As System.Windows.Forms.GroupBox
	Public WithEvents _Frame9_0 As System.Windows.Forms.GroupBox
	Public WithEvents OptFXBothsides As System.Windows.Forms.RadioButton
	Public WithEvents OptFXTop As System.Windows.Forms.RadioButton
	Public WithEvents OptFXBottom As System.Windows.Forms.RadioButton
	Public WithEvents _Frame3_5 As System.Windows.Forms.GroupBox
	Public WithEvents OptFYRight As System.Windows.Forms.RadioButton
	Public WithEvents OptFYLeft As System.Windows.Forms.RadioButton
	Public WithEvents OptFYBothsides As System.Windows.Forms.RadioButton
	Friend WithEvents btnConfigOptions As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
#End Region 
End Class
