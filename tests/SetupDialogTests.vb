''' <summary>The setup dialog, a real form opened by the driver's SetupDialog and driven through its controls.</summary>
Public Class SetupDialogTests
    Inherits DriverTest

    <Fact>
    Public Sub The_dialog_shows_the_profile_and_OK_saves_and_uploads_it_while_Cancel_discards_the_settings()
        ' Profile 1 keeps 20000 and profile 2 gets 30000, so switching the combo must reload the
        ' field from the other profile.
        WriteSetting("Max position", "20000")
        WriteSetting("Max position", "30000", 2)
        ' The move to 1500 makes the later upload end with a command that carries this position.
        Connected().Move(1500)
        WaitWhileMoving()
        ASCOM.BravaRo.My.MySettings.Default.CommPort = "COM7"
        WithSetupDialog(Sub(form)
                            Assert.Equal("20000", Field(Of TextBox)(form, "txtMaxPosition").Text)
                            ' Index 1 is the profile written with number 2: it shows 30000 here
                            ' and becomes m_CurrentProfile 2 below.
                            Field(Of ComboBox)(form, "cmbProfile").SelectedIndex = 1
                            Assert.Equal("30000", Field(Of TextBox)(form, "txtMaxPosition").Text)
                            Field(Of TextBox)(form, "txtMaxIncrement").Text = "500"
                            Field(Of Button)(form, "OK_Button").PerformClick()
                        End Sub)
        ' The edit from 17 is saved under profile 2, the profile selected when OK was pressed.
        Assert.Equal("500", ReadSetting("Max increment", "Profile 2"))
        Assert.Equal(2, Focuser.m_CurrentProfile)
        ' Each command is padded to ten characters, so "500" becomes "FPWI500" plus three spaces.
        Assert.Contains("FPWI500   ", Commands)
        Assert.Contains("FPWE30000 ", Commands)
        Assert.Equal("FSW1500   ", Commands.Last())
        Assert.Equal("COM7", ReadSetting("CommPort", ""))

        ' The in-memory setting is changed so that Cancel can be shown to bring back the saved
        ' COM7.
        ASCOM.BravaRo.My.MySettings.Default.CommPort = "COM9"
        WithSetupDialog(Sub(form) Field(Of Button)(form, "Cancel_Button").PerformClick())
        Assert.Equal("COM7", ASCOM.BravaRo.My.MySettings.Default.CommPort)
    End Sub

    ''' <summary>
    ''' Each row is either out of the field's range or not a number, so each must be refused when
    ''' the field loses focus.
    ''' </summary>
    <Theory>
    <InlineData("txtMaxPosition", "70000")>
    <InlineData("txtMaxPosition", "1a")>
    <InlineData("txtInitialPosition", "10001")>
    <InlineData("txtMaxIncrement", "0")>
    <InlineData("txtSpeedMax", "1001")>
    <InlineData("txtStepSize", "0.001")>
    <InlineData("txtStepSize", "0")>
    <InlineData("txtStepsEachDegree", "-101")>
    <InlineData("txtHoldCurrentPercent", "100")>
    <InlineData("txtFullCurrentPercentage", "49")>
    <InlineData("txtMotorSteps", "401")>
    Public Sub A_field_left_out_of_range_is_refused_and_shows_its_last_good_value(ByVal name As String, ByVal value As String)
        ' Both options are written before NewDriver so the new driver, and its dialog, start with
        ' them on.
        WriteSetting("Has temperature probe", "True")
        WriteSetting("Hold current when in position", "True")
        NewDriver()
        WithSetupDialog(Sub(form)
                            Dim box As TextBox = Field(Of TextBox)(form, name)
                            ' The value loaded when the dialog opened is the last good value the
                            ' field must return to.
                            Dim good As String = box.Text
                            box.Text = value
                            ' Validation runs in the Leave handler, so raising Leave is what makes
                            ' the bad text get refused.
                            Assert.Throws(Of InvalidValueException)(Sub() Raise(box, "Leave"))
                            Assert.Equal(good, box.Text)
                            form.Close()
                        End Sub)
    End Sub

    <Fact>
    Public Sub Invert_direction_and_Has_zero_switch_reach_the_controller_at_once_and_Find_zero_moves_to_the_switch()
        WriteSetting("Position", "1000")
        Dim driver As Focuser = NewDriver()
        WithSetupDialog(Sub(form)
                            Dim findZero As Button = Field(Of Button)(form, "btnSearchZero")
                            ' The button checks the connection first, so it fails before the zero
                            ' switch is considered.
                            Assert.Throws(Of NotConnectedException)(Sub() Raise(findZero, "Click"))
                            driver.Connected = True
                            ' Once connected it still refuses, because Has zero switch is not yet
                            ' ticked.
                            Assert.Throws(Of ASCOM.NotImplementedException)(Sub() Raise(findZero, "Click"))
                            ' Each checkbox click sends its command at once, without pressing OK.
                            Raise(Field(Of CheckBox)(form, "ckDirectionInverted"), "Click")
                            Assert.Equal("FPWDY     ", Commands.Last())
                            Raise(Field(Of CheckBox)(form, "ckHasZeroSwitch"), "Click")
                            Assert.Equal("FPWZY     ", Commands.Last())
                            Raise(findZero, "Click")
                            ' With the switch enabled, Find zero sends its move command.
                            Assert.Equal("FMZ       ", Commands.Last())
                            form.Close()
                        End Sub)
        WaitWhileMoving()
        Assert.Equal(0, driver.Position)
    End Sub

    <Fact>
    Public Sub The_logo_and_the_web_address_go_to_the_shell_and_a_failure_shows_a_message_box()
        ' Mono's shell here opens no web page, so each click ends in the message box.
        Dim boxes As Integer = 0
        NewDriver()
        WithSetupDialog(Sub(form)
                            ' Each message box blocks the click that opened it, so this timer
                            ' closes every open message box and counts it.
                            Dim closer As New Timer With {.Interval = 50}
                            AddHandler closer.Tick, Sub()
                                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                            boxes += 1
                                                            box.Close()
                                                        Next
                                                    End Sub
                            closer.Start()
                            Raise(Field(Of PictureBox)(form, "PictureBox1"), "Click")
                            Raise(Field(Of Label)(form, "Label9"), "Click")
                            ' The timer is stopped before the form closes, so it can't count boxes
                            ' from later tests.
                            closer.Dispose()
                            form.Close()
                        End Sub)
        ' One box from the logo and one from the label gives two.
        Assert.Equal(2, boxes)
    End Sub

    <Fact>
    Public Sub After_Enable_log_a_new_driver_writes_its_calls_to_the_trace_log()
        NewDriver()
        WithSetupDialog(Sub(form)
                            Raise(Field(Of CheckBox)(form, "ckEnableLog"), "Click")
                            Field(Of Button)(form, "OK_Button").PerformClick()
                        End Sub)
        ' Logging is read when a driver is made, so a fresh driver is needed after OK saves the
        ' setting.
        Dim driver As Focuser = NewDriver()
        driver.Connected = True
        ' Setting Connected is logged as "set Connected True".
        Assert.Contains("set Connected True", File.ReadAllText(Focuser.log.LogFileName))
    End Sub

End Class
