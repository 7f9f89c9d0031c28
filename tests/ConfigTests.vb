''' <summary>The controller protocol in Config, over a connected adapter.</summary>
Public Class ConfigTests
    Inherits DriverTest

    ''' <summary>
    ''' Each test starts connected, then empties the command record, so that each assertion on
    ''' Commands sees only what the test itself sends and not the profile upload done while
    ''' connecting.
    ''' </summary>
    Public Sub New()
        Connected()
        Commands.Clear()
    End Sub

    <Fact>
    Public Sub J_Save_To_Profile_stores_in_controller_profile_n_plus_1_for_n_from_0_to_7()
        ' Profile numbers 0 to 7 go out as controller profiles 1 to 8, so 0 gives "FPWP1" and 7
        ' gives "FPWP8"; 8 and -1 are refused before anything is written, so the count stays at 2.
        Assert.True(Config.J_Save_To_Profile(0))
        Assert.True(Config.J_Save_To_Profile(7))
        Assert.Equal({"FPWP1     ", "FPWP8     "}, Commands)
        Assert.False(Config.J_Save_To_Profile(8))
        Assert.False(Config.J_Save_To_Profile(-1))
        Assert.Equal(2, Commands.Count)
    End Sub

    <Fact>
    Public Sub A_setting_without_its_acknowledgement_gives_False()
        Assert.True(Config.J_set_Inverted(True))
        ' With the controller switched off, FT_Write_String stores no reply, so no acknowledgement
        ' comes back and even a setting that was accepted a moment before now gives False.
        D2XX_Unit_NET.Powered = False
        Assert.False(Config.J_set_Inverted(True))
        Assert.False(Config.J_Save_To_Profile(0))
    End Sub

    <Theory>
    <InlineData(True, 80, 30, "FPWHY08030")>
    <InlineData(False, 100, 99, "FPWHN10099")>
    <InlineData(True, 49, 30, Nothing)>
    <InlineData(True, 101, 30, Nothing)>
    <InlineData(True, 80, 9, Nothing)>
    <InlineData(True, 100, 100, Nothing)>
    <InlineData(True, 60, 70, Nothing)>
    Public Sub J_set_Torque_takes_full_50_to_100_and_hold_10_to_99_not_above_full(ByVal hold As Boolean, ByVal full As Integer, ByVal holdPercent As Integer, ByVal command As String)
        ' For example, hold on with full 80 and hold 30 gives "FPWHY08030": Y for hold on, full
        ' torque in three digits, then hold in two; 100 with 100 fails because hold is above 99,
        ' and 60 with 70 fails because hold is above full.
        Assert.Equal(command IsNot Nothing, Config.J_set_Torque(hold, full, holdPercent))
        Assert.Equal(If(command Is Nothing, New String() {}, {command}), Commands)
    End Sub

    <Fact>
    Public Sub J_set_Absolute_Position_takes_0_to_65535_as_the_controller_echoes_it()
        ' 65535 is echoed back as the position; both out-of-range values are refused without a
        ' command, so the record holds only what the accepted call and the read sent.
        Assert.True(Config.J_set_Absolute_Position(65535))
        Assert.Equal(65535, Config.J_get_Absolute_Position())
        Assert.False(Config.J_set_Absolute_Position(65536))
        Assert.False(Config.J_set_Absolute_Position(-1))
        Assert.Equal(2, Commands.Count)
    End Sub

End Class
