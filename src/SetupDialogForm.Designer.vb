<Global.System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupDialogForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupDialogForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ckHasZeroSwitch = New System.Windows.Forms.CheckBox
        Me.ckDirectionInverted = New System.Windows.Forms.CheckBox
        Me.label2 = New System.Windows.Forms.Label
        Me.txtStepsEachDegree = New System.Windows.Forms.TextBox
        Me.ckHasTemperatureProbe = New System.Windows.Forms.CheckBox
        Me.ckHoldInPosition = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtHoldCurrentPercent = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtStepSize = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtMaxIncrement = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMaxPosition = New System.Windows.Forms.TextBox
        Me.btnSearchZero = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.rbHighSpeed = New System.Windows.Forms.RadioButton
        Me.txtSpeedMax = New System.Windows.Forms.TextBox
        Me.rbMidSpeed = New System.Windows.Forms.RadioButton
        Me.rbLowSpeed = New System.Windows.Forms.RadioButton
        Me.txtFullCurrentPercentage = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbMicroStepFull = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.rbMicroStepHeighth = New System.Windows.Forms.RadioButton
        Me.txtMotorSteps = New System.Windows.Forms.TextBox
        Me.rbMicroStepHalf = New System.Windows.Forms.RadioButton
        Me.rbMicroStepQuarter = New System.Windows.Forms.RadioButton
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.ckEnableLog = New System.Windows.Forms.CheckBox
        Me.txtProfileDescription = New System.Windows.Forms.TextBox
        Me.cmbProfile = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtInitialPosition = New System.Windows.Forms.TextBox
        Me.ckSetInitialPosition = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(314, 408)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 24
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 25
        Me.Cancel_Button.Text = "Cancel"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.ASCOM
        Me.PictureBox1.Location = New System.Drawing.Point(411, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'ckHasZeroSwitch
        '
        Me.ckHasZeroSwitch.AutoSize = True
        Me.ckHasZeroSwitch.Location = New System.Drawing.Point(15, 46)
        Me.ckHasZeroSwitch.Name = "ckHasZeroSwitch"
        Me.ckHasZeroSwitch.Size = New System.Drawing.Size(101, 17)
        Me.ckHasZeroSwitch.TabIndex = 5
        Me.ckHasZeroSwitch.Text = "Has zero switch"
        Me.ToolTip1.SetToolTip(Me.ckHasZeroSwitch, "Check is the focuser" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "has a home switch")
        Me.ckHasZeroSwitch.UseVisualStyleBackColor = True
        '
        'ckDirectionInverted
        '
        Me.ckDirectionInverted.AutoSize = True
        Me.ckDirectionInverted.Location = New System.Drawing.Point(15, 20)
        Me.ckDirectionInverted.Name = "ckDirectionInverted"
        Me.ckDirectionInverted.Size = New System.Drawing.Size(96, 17)
        Me.ckDirectionInverted.TabIndex = 4
        Me.ckDirectionInverted.Text = "Invert direction"
        Me.ToolTip1.SetToolTip(Me.ckDirectionInverted, "Invert motor direction")
        Me.ckDirectionInverted.UseVisualStyleBackColor = True
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(185, 73)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(50, 13)
        Me.label2.TabIndex = 7
        Me.label2.Text = "Steps/°C"
        '
        'txtStepsEachDegree
        '
        Me.txtStepsEachDegree.Enabled = False
        Me.txtStepsEachDegree.Location = New System.Drawing.Point(138, 69)
        Me.txtStepsEachDegree.Name = "txtStepsEachDegree"
        Me.txtStepsEachDegree.Size = New System.Drawing.Size(42, 20)
        Me.txtStepsEachDegree.TabIndex = 8
        Me.txtStepsEachDegree.Text = "1,8"
        Me.ToolTip1.SetToolTip(Me.txtStepsEachDegree, "Compensation for each" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "variation of temperature" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid r" & _
                "ange is -100 ~ 100")
        '
        'ckHasTemperatureProbe
        '
        Me.ckHasTemperatureProbe.AutoSize = True
        Me.ckHasTemperatureProbe.Location = New System.Drawing.Point(15, 72)
        Me.ckHasTemperatureProbe.Name = "ckHasTemperatureProbe"
        Me.ckHasTemperatureProbe.Size = New System.Drawing.Size(116, 17)
        Me.ckHasTemperatureProbe.TabIndex = 7
        Me.ckHasTemperatureProbe.Text = "Temperature probe"
        Me.ToolTip1.SetToolTip(Me.ckHasTemperatureProbe, "The focuser has a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "temperature sensor")
        Me.ckHasTemperatureProbe.UseVisualStyleBackColor = True
        '
        'ckHoldInPosition
        '
        Me.ckHoldInPosition.AutoSize = True
        Me.ckHoldInPosition.Location = New System.Drawing.Point(15, 223)
        Me.ckHoldInPosition.Name = "ckHoldInPosition"
        Me.ckHoldInPosition.Size = New System.Drawing.Size(134, 17)
        Me.ckHoldInPosition.TabIndex = 22
        Me.ckHoldInPosition.Text = "Hold current in position"
        Me.ToolTip1.SetToolTip(Me.ckHoldInPosition, "Keep the motor powered" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "after positioning")
        Me.ckHoldInPosition.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(59, 249)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Hold current percentage"
        '
        'txtHoldCurrentPercent
        '
        Me.txtHoldCurrentPercent.Enabled = False
        Me.txtHoldCurrentPercent.Location = New System.Drawing.Point(25, 246)
        Me.txtHoldCurrentPercent.Name = "txtHoldCurrentPercent"
        Me.txtHoldCurrentPercent.Size = New System.Drawing.Size(28, 20)
        Me.txtHoldCurrentPercent.TabIndex = 23
        Me.txtHoldCurrentPercent.Text = "30"
        Me.ToolTip1.SetToolTip(Me.txtHoldCurrentPercent, "Percentage of full current" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "after positioning" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid r" & _
                "ange is 10 ~ 99")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtStepSize)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtMaxIncrement)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtMaxPosition)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 100)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(244, 100)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(75, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Step size (µm)"
        '
        'txtStepSize
        '
        Me.txtStepSize.Location = New System.Drawing.Point(15, 70)
        Me.txtStepSize.Name = "txtStepSize"
        Me.txtStepSize.Size = New System.Drawing.Size(51, 20)
        Me.txtStepSize.TabIndex = 3
        Me.txtStepSize.Text = "2"
        Me.ToolTip1.SetToolTip(Me.txtStepSize, "Size in micron of a single step" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid range is 0.01 ~ 100")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(75, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Max increment"
        '
        'txtMaxIncrement
        '
        Me.txtMaxIncrement.Location = New System.Drawing.Point(15, 44)
        Me.txtMaxIncrement.Name = "txtMaxIncrement"
        Me.txtMaxIncrement.Size = New System.Drawing.Size(51, 20)
        Me.txtMaxIncrement.TabIndex = 2
        Me.txtMaxIncrement.Text = "1000"
        Me.ToolTip1.SetToolTip(Me.txtMaxIncrement, "Max size of In/Out movement command" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid range is 1 ~ 1000")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(75, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Max position"
        '
        'txtMaxPosition
        '
        Me.txtMaxPosition.Location = New System.Drawing.Point(15, 18)
        Me.txtMaxPosition.Name = "txtMaxPosition"
        Me.txtMaxPosition.Size = New System.Drawing.Size(51, 20)
        Me.txtMaxPosition.TabIndex = 1
        Me.txtMaxPosition.Text = "50000"
        Me.ToolTip1.SetToolTip(Me.txtMaxPosition, "Max position the focuser can move to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid range is 1 ~ 65535")
        '
        'btnSearchZero
        '
        Me.btnSearchZero.Location = New System.Drawing.Point(138, 43)
        Me.btnSearchZero.Name = "btnSearchZero"
        Me.btnSearchZero.Size = New System.Drawing.Size(81, 21)
        Me.btnSearchZero.TabIndex = 6
        Me.btnSearchZero.Text = "Find zero"
        Me.ToolTip1.SetToolTip(Me.btnSearchZero, "Move the focuser 'IN' until" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the 'HOME' switch is found")
        Me.btnSearchZero.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.ckHoldInPosition)
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.Controls.Add(Me.txtFullCurrentPercentage)
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.txtHoldCurrentPercent)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(262, 100)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 280)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(49, 200)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Full current percentage"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.rbHighSpeed)
        Me.Panel2.Controls.Add(Me.txtSpeedMax)
        Me.Panel2.Controls.Add(Me.rbMidSpeed)
        Me.Panel2.Controls.Add(Me.rbLowSpeed)
        Me.Panel2.Location = New System.Drawing.Point(5, 95)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(190, 90)
        Me.Panel2.TabIndex = 28
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(60, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 13)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Speed max"
        '
        'rbHighSpeed
        '
        Me.rbHighSpeed.AutoSize = True
        Me.rbHighSpeed.Location = New System.Drawing.Point(10, 43)
        Me.rbHighSpeed.Name = "rbHighSpeed"
        Me.rbHighSpeed.Size = New System.Drawing.Size(79, 17)
        Me.rbHighSpeed.TabIndex = 19
        Me.rbHighSpeed.Text = "High speed"
        Me.rbHighSpeed.UseVisualStyleBackColor = True
        '
        'txtSpeedMax
        '
        Me.txtSpeedMax.Location = New System.Drawing.Point(20, 66)
        Me.txtSpeedMax.Name = "txtSpeedMax"
        Me.txtSpeedMax.Size = New System.Drawing.Size(33, 20)
        Me.txtSpeedMax.TabIndex = 20
        Me.txtSpeedMax.Text = "800"
        Me.txtSpeedMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSpeedMax, "Value of High speed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Mid speed is half of it" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Low spee" & _
                "d is quarter of it" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid range is 100 ~ 1000")
        '
        'rbMidSpeed
        '
        Me.rbMidSpeed.AutoSize = True
        Me.rbMidSpeed.Location = New System.Drawing.Point(10, 23)
        Me.rbMidSpeed.Name = "rbMidSpeed"
        Me.rbMidSpeed.Size = New System.Drawing.Size(74, 17)
        Me.rbMidSpeed.TabIndex = 18
        Me.rbMidSpeed.Text = "Mid speed"
        Me.rbMidSpeed.UseVisualStyleBackColor = True
        '
        'rbLowSpeed
        '
        Me.rbLowSpeed.AutoSize = True
        Me.rbLowSpeed.Checked = True
        Me.rbLowSpeed.Location = New System.Drawing.Point(10, 3)
        Me.rbLowSpeed.Name = "rbLowSpeed"
        Me.rbLowSpeed.Size = New System.Drawing.Size(77, 17)
        Me.rbLowSpeed.TabIndex = 17
        Me.rbLowSpeed.TabStop = True
        Me.rbLowSpeed.Text = "Low speed"
        Me.rbLowSpeed.UseVisualStyleBackColor = True
        '
        'txtFullCurrentPercentage
        '
        Me.txtFullCurrentPercentage.Location = New System.Drawing.Point(15, 197)
        Me.txtFullCurrentPercentage.Name = "txtFullCurrentPercentage"
        Me.txtFullCurrentPercentage.Size = New System.Drawing.Size(28, 20)
        Me.txtFullCurrentPercentage.TabIndex = 21
        Me.txtFullCurrentPercentage.Text = "70"
        Me.ToolTip1.SetToolTip(Me.txtFullCurrentPercentage, "Percentage of full current" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "during positioning" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Valid r" & _
                "ange is 50 ~ 100")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbMicroStepFull)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.rbMicroStepHeighth)
        Me.Panel1.Controls.Add(Me.txtMotorSteps)
        Me.Panel1.Controls.Add(Me.rbMicroStepHalf)
        Me.Panel1.Controls.Add(Me.rbMicroStepQuarter)
        Me.Panel1.Location = New System.Drawing.Point(5, 15)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(190, 75)
        Me.Panel1.TabIndex = 27
        '
        'rbMicroStepFull
        '
        Me.rbMicroStepFull.AutoSize = True
        Me.rbMicroStepFull.Location = New System.Drawing.Point(10, 5)
        Me.rbMicroStepFull.Name = "rbMicroStepFull"
        Me.rbMicroStepFull.Size = New System.Drawing.Size(64, 17)
        Me.rbMicroStepFull.TabIndex = 12
        Me.rbMicroStepFull.Text = "Full step"
        Me.ToolTip1.SetToolTip(Me.rbMicroStepFull, "Microstepping")
        Me.rbMicroStepFull.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(49, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Motor steps"
        '
        'rbMicroStepHeighth
        '
        Me.rbMicroStepHeighth.AutoSize = True
        Me.rbMicroStepHeighth.Location = New System.Drawing.Point(95, 25)
        Me.rbMicroStepHeighth.Name = "rbMicroStepHeighth"
        Me.rbMicroStepHeighth.Size = New System.Drawing.Size(85, 17)
        Me.rbMicroStepHeighth.TabIndex = 15
        Me.rbMicroStepHeighth.Text = "Heighth step"
        Me.ToolTip1.SetToolTip(Me.rbMicroStepHeighth, "Microstepping")
        Me.rbMicroStepHeighth.UseVisualStyleBackColor = True
        '
        'txtMotorSteps
        '
        Me.txtMotorSteps.Location = New System.Drawing.Point(10, 50)
        Me.txtMotorSteps.Name = "txtMotorSteps"
        Me.txtMotorSteps.Size = New System.Drawing.Size(33, 20)
        Me.txtMotorSteps.TabIndex = 16
        Me.txtMotorSteps.Text = "200"
        Me.ToolTip1.SetToolTip(Me.txtMotorSteps, "Native number of steps of " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the motor (w/o microstepping)")
        '
        'rbMicroStepHalf
        '
        Me.rbMicroStepHalf.AutoSize = True
        Me.rbMicroStepHalf.Checked = True
        Me.rbMicroStepHalf.Location = New System.Drawing.Point(10, 25)
        Me.rbMicroStepHalf.Name = "rbMicroStepHalf"
        Me.rbMicroStepHalf.Size = New System.Drawing.Size(67, 17)
        Me.rbMicroStepHalf.TabIndex = 13
        Me.rbMicroStepHalf.TabStop = True
        Me.rbMicroStepHalf.Text = "Half step"
        Me.ToolTip1.SetToolTip(Me.rbMicroStepHalf, "Microstepping")
        Me.rbMicroStepHalf.UseVisualStyleBackColor = True
        '
        'rbMicroStepQuarter
        '
        Me.rbMicroStepQuarter.AutoSize = True
        Me.rbMicroStepQuarter.Location = New System.Drawing.Point(95, 5)
        Me.rbMicroStepQuarter.Name = "rbMicroStepQuarter"
        Me.rbMicroStepQuarter.Size = New System.Drawing.Size(83, 17)
        Me.rbMicroStepQuarter.TabIndex = 14
        Me.rbMicroStepQuarter.Text = "Quarter step"
        Me.ToolTip1.SetToolTip(Me.rbMicroStepQuarter, "Microstepping")
        Me.rbMicroStepQuarter.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(12, 7)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 29
        Me.PictureBox2.TabStop = False
        '
        'ckEnableLog
        '
        Me.ckEnableLog.AutoSize = True
        Me.ckEnableLog.Location = New System.Drawing.Point(15, 98)
        Me.ckEnableLog.Name = "ckEnableLog"
        Me.ckEnableLog.Size = New System.Drawing.Size(76, 17)
        Me.ckEnableLog.TabIndex = 11
        Me.ckEnableLog.Text = "Enable log"
        Me.ToolTip1.SetToolTip(Me.ckEnableLog, "Enables the driver to create a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "log file in ../Documents/ASCOM/")
        Me.ckEnableLog.UseVisualStyleBackColor = True
        '
        'txtProfileDescription
        '
        Me.txtProfileDescription.Location = New System.Drawing.Point(66, 51)
        Me.txtProfileDescription.Name = "txtProfileDescription"
        Me.txtProfileDescription.Size = New System.Drawing.Size(164, 20)
        Me.txtProfileDescription.TabIndex = 10
        Me.txtProfileDescription.Text = "Profile 1"
        Me.ToolTip1.SetToolTip(Me.txtProfileDescription, "Profile name")
        '
        'cmbProfile
        '
        Me.cmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfile.FormattingEnabled = True
        Me.cmbProfile.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.cmbProfile.Location = New System.Drawing.Point(15, 50)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Size = New System.Drawing.Size(45, 21)
        Me.cmbProfile.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.cmbProfile, "Profile number")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(106, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 36)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "BravaRo"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(108, 44)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(29, 20)
        Me.lblVersion.TabIndex = 33
        Me.lblVersion.Text = "----"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(108, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(160, 20)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "www.ralrorio.net"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtStepsEachDegree)
        Me.GroupBox5.Controls.Add(Me.ckEnableLog)
        Me.GroupBox5.Controls.Add(Me.btnSearchZero)
        Me.GroupBox5.Controls.Add(Me.label2)
        Me.GroupBox5.Controls.Add(Me.ckHasZeroSwitch)
        Me.GroupBox5.Controls.Add(Me.ckHasTemperatureProbe)
        Me.GroupBox5.Controls.Add(Me.ckDirectionInverted)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 206)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(244, 131)
        Me.GroupBox5.TabIndex = 36
        Me.GroupBox5.TabStop = False
        '
        'txtInitialPosition
        '
        Me.txtInitialPosition.Location = New System.Drawing.Point(138, 17)
        Me.txtInitialPosition.Name = "txtInitialPosition"
        Me.txtInitialPosition.Size = New System.Drawing.Size(51, 20)
        Me.txtInitialPosition.TabIndex = 15
        Me.txtInitialPosition.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtInitialPosition, "Profile name")
        '
        'ckSetInitialPosition
        '
        Me.ckSetInitialPosition.AutoSize = True
        Me.ckSetInitialPosition.Location = New System.Drawing.Point(15, 19)
        Me.ckSetInitialPosition.Name = "ckSetInitialPosition"
        Me.ckSetInitialPosition.Size = New System.Drawing.Size(118, 17)
        Me.ckSetInitialPosition.TabIndex = 14
        Me.ckSetInitialPosition.Text = "Force initial position"
        Me.ToolTip1.SetToolTip(Me.ckSetInitialPosition, "Invert motor direction")
        Me.ckSetInitialPosition.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtProfileDescription)
        Me.GroupBox1.Controls.Add(Me.txtInitialPosition)
        Me.GroupBox1.Controls.Add(Me.ckSetInitialPosition)
        Me.GroupBox1.Controls.Add(Me.cmbProfile)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 343)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(244, 94)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        '
        'SetupDialogForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(472, 449)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupDialogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BravaRo Setup"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ckHasZeroSwitch As System.Windows.Forms.CheckBox
    Friend WithEvents ckDirectionInverted As System.Windows.Forms.CheckBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents txtStepsEachDegree As System.Windows.Forms.TextBox
    Friend WithEvents ckHasTemperatureProbe As System.Windows.Forms.CheckBox
    Friend WithEvents ckHoldInPosition As System.Windows.Forms.CheckBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txtHoldCurrentPercent As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents txtStepSize As System.Windows.Forms.TextBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents txtMaxIncrement As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtMaxPosition As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtMotorSteps As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rbHighSpeed As System.Windows.Forms.RadioButton
    Friend WithEvents rbMidSpeed As System.Windows.Forms.RadioButton
    Friend WithEvents rbLowSpeed As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbMicroStepFull As System.Windows.Forms.RadioButton
    Friend WithEvents rbMicroStepHeighth As System.Windows.Forms.RadioButton
    Friend WithEvents rbMicroStepHalf As System.Windows.Forms.RadioButton
    Friend WithEvents rbMicroStepQuarter As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ckEnableLog As System.Windows.Forms.CheckBox
    Friend WithEvents btnSearchZero As System.Windows.Forms.Button
    Friend WithEvents txtProfileDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmbProfile As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFullCurrentPercentage As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents txtSpeedMax As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtInitialPosition As System.Windows.Forms.TextBox
    Friend WithEvents ckSetInitialPosition As System.Windows.Forms.CheckBox

End Class
