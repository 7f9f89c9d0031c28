' Edits the focuser driver's settings, held in shared Focuser fields. It loads and saves them per
' numbered profile and sends some of them to a connected controller through Config. On load the
' profile is read, and setting the profile index drives cmbProfile_SelectedIndexChanged, which
' reloads the profile and fills the controls via Update_Controls. Each text box is checked when
' focus leaves it: a regex limits the format, a numeric range check follows, and a rejected entry
' restores the last accepted field value and throws. OK copies all controls back, saves the
' profile and uploads when connected. Handlers wrap each Config call in the shared b_USB_busy
' flag.
Imports ASCOM.Utilities
Imports System.Text.RegularExpressions

Partial Public Class SetupDialogForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Each box's text is converted implicitly to the field's type. Each box holds either its
        ' loaded value or the last value its Leave handler accepted, because every rejection first
        ' resets the text.
        Focuser.m_MaxPosition = txtMaxPosition.Text
        Focuser.m_MaxIncrement = txtMaxIncrement.Text
        Focuser.m_StepSize = txtStepSize.Text
        Focuser.m_DirectionInverted = ckDirectionInverted.Checked
        Focuser.m_HasZeroSwitch = ckHasZeroSwitch.Checked
        Focuser.m_HasTemperatureProbe = ckHasTemperatureProbe.Checked
        ' The steps-per-degree and hold-current boxes are copied even while disabled, so the value
        ' shown in them is what gets saved.
        Focuser.m_StepsEachDegree = txtStepsEachDegree.Text
        Focuser.m_HoldInPosition = ckHoldInPosition.Checked
        Focuser.m_HoldCurrentPercent = txtHoldCurrentPercent.Text
        Focuser.m_FullCurrentPercent = txtFullCurrentPercentage.Text
        ' The forced initial position becomes the absolute position only here, on OK. It uses the
        ' value last accepted by txtInitialPosition_Leave. Unforced, a connected controller keeps
        ' the position it has, not the one the profile saved at the last disconnect.
        If Focuser.m_SetInitialPosition = True Then
            Focuser.m_AbsolutePosition = Focuser.m_InitialPosition
        ElseIf Focuser.m_connected = True Then
            ' Pumps UI messages while another handler holds the busy flag, then claims the flag
            ' for this read and releases it right after.
            While Focuser.b_USB_busy = True
                Application.DoEvents()
            End While
            Focuser.b_USB_busy = True
            Dim position As Integer = Config.J_get_Absolute_Position()
            Focuser.b_USB_busy = False
            ' A reading of 999999 is not stored, so m_AbsolutePosition keeps its previous value in
            ' that case.
            If position <> 999999 Then Focuser.m_AbsolutePosition = position
        End If
        ' Microstepping is stored as a code from 1 to 4, not as a divisor: eighth step is 4 and
        ' quarter step is 3, matching the radio button handlers below.
        If rbMicroStepFull.Checked = True Then Focuser.m_Microstepping = 1
        If rbMicroStepHalf.Checked = True Then Focuser.m_Microstepping = 2
        If rbMicroStepQuarter.Checked = True Then Focuser.m_Microstepping = 3
        If rbMicroStepHeighth.Checked = True Then Focuser.m_Microstepping = 4
        Focuser.m_MotorStep = txtMotorSteps.Text
        ' Speed is likewise a code: low 1, mid 2, high 3.
        If rbLowSpeed.Checked = True Then Focuser.m_Speed = 1
        If rbMidSpeed.Checked = True Then Focuser.m_Speed = 2
        If rbHighSpeed.Checked = True Then Focuser.m_Speed = 3
        Focuser.m_SpeedMax = txtSpeedMax.Text
        ' The combo index is zero-based and profile numbers are one-based, so index 0 saves as
        ' profile 1.
        Focuser.m_CurrentProfile = cmbProfile.SelectedIndex + 1
        Focuser.m_CurrentProfileDescription = txtProfileDescription.Text
        Focuser.m_EnableLog = ckEnableLog.Checked
        ' The profile is saved whether or not a controller is connected; the upload to the device
        ' runs only when one is.
        Focuser.SaveProfileSettings()
        If Focuser.m_connected = True Then
            Focuser.upload_device_values()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the standards web page through the system's default handler when the picture is
    ''' clicked.
    ''' </summary>
    Private Sub ShowAscomWebPage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox1.DoubleClick
        Try
            System.Diagnostics.Process.Start("http://ascom-standards.org/")
        Catch noBrowser As System.ComponentModel.Win32Exception
            ' Of the Win32Exceptions, only one with this exact error code is reported; any other
            ' Win32Exception is ignored, while exceptions of other types are shown.
            If (noBrowser.ErrorCode = -2147467259) Then MessageBox.Show(noBrowser.Message)
        Catch other As System.Exception
            MessageBox.Show(other.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a web page from the label using the same error handling as the picture.
    ''' </summary>
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click, Label9.DoubleClick
        Try
            System.Diagnostics.Process.Start("http://www.ralrorio.net/")
        Catch noBrowser As System.ComponentModel.Win32Exception
            If (noBrowser.ErrorCode = -2147467259) Then MessageBox.Show(noBrowser.Message)
        Catch other As System.Exception
            MessageBox.Show(other.Message)
        End Try
    End Sub

    Private Sub SetupDialogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AssemblyVersion As System.Version
        ' The profile must be read before the combo index is set, since that index is computed
        ' from m_CurrentProfile.
        Focuser.LoadProfileSettings()

        AssemblyVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version
        lblVersion.Text = "Ver. " & AssemblyVersion.Major.ToString & "." & AssemblyVersion.Minor.ToString & "." & AssemblyVersion.Revision.ToString
        ' Assigning a different index raises SelectedIndexChanged, which reloads the profile and
        ' fills every control through Update_Controls.
        cmbProfile.SelectedIndex = Focuser.m_CurrentProfile - 1
    End Sub

    Private Sub txtMaxPosition_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxPosition.Leave
        ' One to five digits only, with no sign, spaces or decimal point, so the numeric
        ' conversion below cannot fail.
        Dim Pattern As String = "^[0-9]{1,5}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtMaxPosition.Text)
        If matches.Count > 0 Then
            ' "70000" passes the pattern but fails the upper bound. "1" fails the lower bound, so
            ' the accepted range is 2 to 65535.
            If txtMaxPosition.Text > 1 And txtMaxPosition.Text < 65536 Then
                Focuser.m_MaxPosition = txtMaxPosition.Text
            Else
                txtMaxPosition.Text = Focuser.m_MaxPosition.ToString
                Throw New InvalidValueException("Valid range is 2 ~ 65535")
            End If
        Else
            txtMaxPosition.Text = Focuser.m_MaxPosition.ToString
            Throw New InvalidValueException("Valid range is 2 ~ 65535")
        End If
    End Sub

    Private Sub txtInitialPosition_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInitialPosition.Leave
        Dim Pattern As String = "^[0-9]{1,5}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtInitialPosition.Text)
        ' The upper bound is the current m_MaxPosition, which is the last value accepted above.
        ' With a maximum of 5000, "6000" is rejected, so the maximum should be raised first.
        If matches.Count > 0 AndAlso txtInitialPosition.Text >= 0 AndAlso txtInitialPosition.Text <= Focuser.m_MaxPosition Then
            Focuser.m_InitialPosition = txtInitialPosition.Text
        Else
            txtInitialPosition.Text = Focuser.m_InitialPosition.ToString
            Throw New InvalidValueException("Valid range is 0 ~ " & Focuser.m_MaxPosition.ToString)
        End If
    End Sub

    Private Sub txtMaxIncrement_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxIncrement.Leave
        Dim Pattern As String = "^[0-9]{1,5}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtMaxIncrement.Text)
        ' Accepts 1 to 10000; "0" passes the pattern but is rejected by the range check.
        If matches.Count > 0 AndAlso Not (txtMaxIncrement.Text < 1 Or txtMaxIncrement.Text > 10000) Then
            Focuser.m_MaxIncrement = txtMaxIncrement.Text
        Else
            txtMaxIncrement.Text = Focuser.m_MaxIncrement.ToString
            Throw New InvalidValueException("Valid range is 1 ~ 10000")
        End If
    End Sub

    Private Sub txtSpeedMax_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpeedMax.Leave
        ' At most four digits, so "10000" fails here before the range check. "99" passes the
        ' pattern but is below 100.
        Dim Pattern As String = "^[0-9]{1,4}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtSpeedMax.Text)
        If matches.Count > 0 AndAlso Not (txtSpeedMax.Text < 100 Or txtSpeedMax.Text > 1000) Then
            Focuser.m_SpeedMax = txtSpeedMax.Text
        Else
            txtSpeedMax.Text = Focuser.m_SpeedMax.ToString
            Throw New InvalidValueException("Valid range is 100 ~ 1000")
        End If
    End Sub

    Private Sub ckDirectionInverted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckDirectionInverted.Click
        Focuser.m_DirectionInverted = ckDirectionInverted.Checked
        If Focuser.m_connected = True Then
            While Focuser.b_USB_busy = True
                Application.DoEvents()
            End While
            Focuser.b_USB_busy = True
            ' The direction flag is sent to the controller at once, without waiting for OK.
            Config.J_set_Inverted(Focuser.m_DirectionInverted)
            Focuser.b_USB_busy = False
        End If
    End Sub

    Private Sub ckHasZeroSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckHasZeroSwitch.Click
        Focuser.m_HasZeroSwitch = ckHasZeroSwitch.Checked
        ' Zero search is offered only while a zero switch is declared.
        If ckHasZeroSwitch.Checked = True Then
            btnSearchZero.Enabled = True
        Else
            btnSearchZero.Enabled = False
        End If
        If Focuser.m_connected = True Then
            While Focuser.b_USB_busy = True
                Application.DoEvents()
            End While
            Focuser.b_USB_busy = True
            ' Like direction, the zero-switch flag reaches a connected controller immediately.
            Config.J_set_Has_Zero_Switch(Focuser.m_HasZeroSwitch)
            Focuser.b_USB_busy = False
        End If
    End Sub

    Private Sub btnSearchZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchZero.Click
        ' Connection is checked before the switch, so a disconnected device raises
        ' NotConnectedException even without a switch.
        If Focuser.m_connected = True Then
            If Focuser.m_HasZeroSwitch = True Then
                While Focuser.b_USB_busy = True
                    Application.DoEvents()
                End While
                Focuser.b_USB_busy = True
                Config.J_FindZero()  'Move to zero switch
                Focuser.b_USB_busy = False
            Else
                Throw New ASCOM.NotImplementedException("Search zero - no zero switch present")
            End If
        Else
            Throw New ASCOM.NotConnectedException("Search zero - device not connected")
        End If
    End Sub

    Private Sub ckHasTempertureProbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckHasTemperatureProbe.Click
        ' Only the field and the box's enabled state change here; the probe setting reaches the
        ' device through OK's upload.
        Focuser.m_HasTemperatureProbe = ckHasTemperatureProbe.Checked
        If ckHasTemperatureProbe.Checked = True Then
            txtStepsEachDegree.Enabled = True
        Else
            txtStepsEachDegree.Enabled = False
        End If
    End Sub

    Private Sub txtStepSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStepSize.Leave
        ' Up to three integer digits, then an optional dot with up to two decimals. "12." and
        ' "0.5" match, and "0.005" does not. "0.00" matches but fails the 0.01 lower bound.
        Dim Pattern As String = "^[0-9]{1,3}(\.[0-9]{0,2})?$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtStepSize.Text)
        If matches.Count > 0 Then
            If txtStepSize.Text < 0.01 Or txtStepSize.Text > 100 Then
                txtStepSize.Text = Focuser.m_StepSize.ToString
                Throw New InvalidValueException("Valid range is 0.01 ~ 100" & vbCrLf & "Check that dot is used as decimal separator")
            End If
            Focuser.m_StepSize = txtStepSize.Text
        Else
            txtStepSize.Text = Focuser.m_StepSize.ToString
            Throw New InvalidValueException("Valid range is 0.01 ~ 100" & vbCrLf & "Check that dot is used as decimal separator")
        End If
    End Sub

    Private Sub txtStepsEachDegree_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStepsEachDegree.Leave
        ' The box is validated only while a probe is declared; otherwise leaving it changes
        ' nothing.
        If Focuser.m_HasTemperatureProbe = True Then
            ' Same shape as step size but with an optional leading minus, so "-12.5" matches and
            ' is within ±100.
            Dim Pattern As String = "^\-?[0-9]{1,3}(\.[0-9]{0,2})?$"
            Dim rgx As New Regex(Pattern)
            Dim matches As MatchCollection = rgx.Matches(txtStepsEachDegree.Text)
            If matches.Count > 0 Then
                If txtStepsEachDegree.Text < -100 Or txtStepsEachDegree.Text > 100 Then
                    txtStepsEachDegree.Text = Focuser.m_StepsEachDegree.ToString
                    Throw New InvalidValueException("Valid range is ±100" & vbCrLf & "Check that dot is used as decimal separator")
                End If
                Focuser.m_StepsEachDegree = txtStepsEachDegree.Text
            Else
                txtStepsEachDegree.Text = Focuser.m_StepsEachDegree.ToString
                Throw New InvalidValueException("Valid range is ±100" & vbCrLf & "Check that dot is used as decimal separator")
            End If
        End If
    End Sub

    Private Sub ckHoldInPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckHoldInPosition.Click
        Focuser.m_HoldInPosition = ckHoldInPosition.Checked
        If ckHoldInPosition.Checked = True Then
            txtHoldCurrentPercent.Enabled = True
        Else
            txtHoldCurrentPercent.Enabled = False
        End If
    End Sub

    Private Sub txtHoldCurrentPercent_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHoldCurrentPercent.Leave
        If Focuser.m_HoldInPosition = True Then
            ' Two digits with a nonzero first digit, which alone gives 10 to 99. "9", "05" and
            ' "100" are rejected, so no numeric comparison is needed.
            Dim Pattern As String = "^([1-9][0-9])$"
            Dim rgx As New Regex(Pattern)
            Dim matches As MatchCollection = rgx.Matches(txtHoldCurrentPercent.Text)
            If matches.Count > 0 Then
                Focuser.m_HoldCurrentPercent = txtHoldCurrentPercent.Text
            Else
                txtHoldCurrentPercent.Text = Focuser.m_HoldCurrentPercent.ToString
                Throw New InvalidValueException("Valid range is 10 ~ 99")
            End If
        End If
    End Sub

    Private Sub txtFullCurrentPercentage_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFullCurrentPercentage.Leave
        Dim Pattern As String = "^[0-9]{1,3}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtFullCurrentPercentage.Text)
        ' Accepts 50 to 100; "45" passes the pattern but fails the range check.
        If matches.Count > 0 AndAlso Not (txtFullCurrentPercentage.Text < 50 Or txtFullCurrentPercentage.Text > 100) Then
            Focuser.m_FullCurrentPercent = txtFullCurrentPercentage.Text
        Else
            txtFullCurrentPercentage.Text = Focuser.m_FullCurrentPercent.ToString
            Throw New InvalidValueException("Valid range is 50 ~ 100")
        End If
    End Sub

    Private Sub rbMicroStepFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMicroStepFull.Click
        Focuser.m_Microstepping = 1
    End Sub

    Private Sub rbMicroStepHalf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMicroStepHalf.Click
        Focuser.m_Microstepping = 2
    End Sub

    Private Sub rbMicroStepHeighth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMicroStepHeighth.Click
        Focuser.m_Microstepping = 4
    End Sub

    Private Sub rbMicroStepQuarter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMicroStepQuarter.Click
        ' Quarter step uses code 3, the same code OK and Update_Controls use.
        Focuser.m_Microstepping = 3
    End Sub

    Private Sub txtMotorSteps_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMotorSteps.Leave
        Dim Pattern As String = "^[0-9]{1,3}$"
        Dim rgx As New Regex(Pattern)
        Dim matches As MatchCollection = rgx.Matches(txtMotorSteps.Text)
        ' The pattern caps input at 999 before the 2 to 400 range check.
        If matches.Count > 0 AndAlso Not (txtMotorSteps.Text < 2 Or txtMotorSteps.Text > 400) Then
            Focuser.m_MotorStep = txtMotorSteps.Text
        Else
            txtMotorSteps.Text = Focuser.m_MotorStep.ToString
            Throw New InvalidValueException("Valid range is 2 ~ 400")
        End If
    End Sub

    Private Sub rbLowSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLowSpeed.Click
        Focuser.m_Speed = 1
    End Sub

    Private Sub rbMidSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMidSpeed.Click
        Focuser.m_Speed = 2
    End Sub

    Private Sub rbHighSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHighSpeed.Click
        Focuser.m_Speed = 3
    End Sub

    Private Sub ckEnableLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckEnableLog.Click
        ' Stored only in the field; it is saved with the profile on OK.
        Focuser.m_EnableLog = ckEnableLog.Checked
    End Sub

    ''' <summary>
    ''' Copies every field into its control and sets the enabled states that follow from the check
    ''' boxes. It runs after each profile load.
    ''' </summary>
    Private Sub Update_Controls()
        txtMaxPosition.Text = Focuser.m_MaxPosition.ToString
        txtMaxIncrement.Text = Focuser.m_MaxIncrement.ToString
        txtStepSize.Text = Focuser.m_StepSize.ToString
        If Focuser.m_DirectionInverted = True Then ckDirectionInverted.Checked = True Else ckDirectionInverted.Checked = False
        If Focuser.m_HasZeroSwitch = True Then
            ckHasZeroSwitch.Checked = True
            btnSearchZero.Enabled = True
        Else
            ckHasZeroSwitch.Checked = False
            btnSearchZero.Enabled = False
        End If
        If Focuser.m_HasTemperatureProbe = True Then
            ckHasTemperatureProbe.Checked = True
            txtStepsEachDegree.Enabled = True
        Else
            ckHasTemperatureProbe.Checked = False
            txtStepsEachDegree.Enabled = False
        End If
        txtStepsEachDegree.Text = Focuser.m_StepsEachDegree.ToString
        If Focuser.m_HoldInPosition = True Then
            ckHoldInPosition.Checked = True
            txtHoldCurrentPercent.Enabled = True
        Else
            ckHoldInPosition.Checked = False
            txtHoldCurrentPercent.Enabled = False
        End If
        txtHoldCurrentPercent.Text = Focuser.m_HoldCurrentPercent.ToString
        txtFullCurrentPercentage.Text = Focuser.m_FullCurrentPercent.ToString
        ' A code outside 1 to 4 checks no button, leaving whichever was checked before.
        If Focuser.m_Microstepping = 1 Then rbMicroStepFull.Checked = True
        If Focuser.m_Microstepping = 2 Then rbMicroStepHalf.Checked = True
        If Focuser.m_Microstepping = 3 Then rbMicroStepQuarter.Checked = True
        If Focuser.m_Microstepping = 4 Then rbMicroStepHeighth.Checked = True
        txtMotorSteps.Text = Focuser.m_MotorStep.ToString
        If Focuser.m_Speed = 1 Then rbLowSpeed.Checked = True
        If Focuser.m_Speed = 2 Then rbMidSpeed.Checked = True
        If Focuser.m_Speed = 3 Then rbHighSpeed.Checked = True
        txtSpeedMax.Text = Focuser.m_SpeedMax.ToString
        txtProfileDescription.Text = Focuser.m_CurrentProfileDescription
        ckEnableLog.Checked = Focuser.m_EnableLog
        ckSetInitialPosition.Checked = Focuser.m_SetInitialPosition
        ' The box shows the absolute position, not m_InitialPosition. If the absolute position is
        ' 1200 and the user tabs through the box, Leave stores 1200 as the initial position,
        ' provided 1200 does not exceed the maximum.
        txtInitialPosition.Text = Focuser.m_AbsolutePosition.ToString
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        ' Switching profiles reloads the fields from storage and rewrites all controls, so unsaved
        ' edits made in the dialog are replaced.
        Focuser.m_CurrentProfile = cmbProfile.SelectedIndex + 1
        Focuser.LoadProfileSettings()
        Update_Controls()
    End Sub

    Private Sub ckSetInitialPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckSetInitialPosition.Click
        ' OK reads this flag to decide whether the initial position overrides the absolute
        ' position.
        Focuser.m_SetInitialPosition = ckSetInitialPosition.Checked
    End Sub

End Class
