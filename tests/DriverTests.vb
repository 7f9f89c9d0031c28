''' <summary>The driver's jobs, through Focuser as a client program calls it.</summary>
Public Class DriverTests
    Inherits DriverTest

    <Fact>
    Public Sub RegisterASCOM_records_the_driver_and_UnregisterASCOM_removes_it()
        ' Registration writes the descriptive name under an empty name and an empty subkey, which
        ' is why ReadSetting is called with two empty strings; after unregistering, GetValue falls
        ' back to its default "".
        Focuser.RegisterASCOM(GetType(Focuser))
        Assert.Equal("BravaRo Focuser", ReadSetting("", ""))
        Focuser.UnregisterASCOM(GetType(Focuser))
        Assert.Equal("", ReadSetting("", ""))
    End Sub

    <Fact>
    Public Sub A_new_driver_loads_the_current_profile_and_describes_itself()
        ' Profile 3 has to be chosen before the driver is created, because its constructor is what
        ' loads the current profile's values.
        WriteSetting("Max position", "20000", 3)
        Focuser.m_CurrentProfile = 3
        Dim driver As Focuser = NewDriver()
        Assert.Equal(20000, Focuser.m_MaxPosition)
        Assert.StartsWith("BravaRo ", driver.Name)
        Assert.Equal("BravaRo Focuser", driver.Description)
        Assert.Equal("1.0", driver.DriverVersion)
        Assert.Equal(2S, driver.InterfaceVersion)
        Assert.True(driver.Absolute)
        Assert.Empty(driver.SupportedActions)
    End Sub

    <Fact>
    Public Sub Connect_finds_the_adapter_reads_the_firmware_and_uploads_the_profile()
        WriteSetting("Max position", "20000")
        WriteSetting("Position", "700")
        Dim driver As Focuser = Connected()
        Assert.True(driver.Connected)
        ' D2XX_Unit_NET answers FSVERSION with "102034", which becomes major 1, minor 02, revision
        ' 03 and build 4.
        Assert.Equal("ver. 1.02.03 build 4", driver.DriverInfo)
        Assert.Contains("FPWE20000 ", Commands)
        ' The stored position 700 is written last, as "FSW" and the number padded to ten
        ' characters, so the controller starts out at 700.
        Assert.Equal("FSW700    ", Commands.Last())
        Assert.Equal(700, driver.Position)
        Assert.Equal(D2XX_Unit_NET.AdapterSerialNumber, ReadSetting("Device Serial Number", ""))
    End Sub

    <Fact>
    Public Sub Connect_opens_the_adapter_by_the_stored_serial_number_else_scans_for_it()
        ' Logging is turned on before the driver is created, and the log file is deleted so that
        ' only this connect's lines are checked; opening by the stored serial number must not
        ' start a scan.
        Focuser.m_EnableLog = True
        WriteSetting("Device Serial Number", D2XX_Unit_NET.AdapterSerialNumber)
        NewDriver()
        File.Delete(Focuser.log.LogFileName)
        Driver.Connected = True
        Assert.Contains("Port correctly opened", File.ReadAllText(Focuser.log.LogFileName))
        Assert.DoesNotContain("Scan available devices", File.ReadAllText(Focuser.log.LogFileName))
        Driver.Connected = False

        ' With an unknown serial number stored and one silent adapter listed first, the scan has
        ' to pass over "SILENT0", which opens but never answers, reach the real adapter at index 1
        ' and store its serial number.
        WriteSetting("Device Serial Number", "GONE0001")
        D2XX_Unit_NET.SilentAdapters = 1
        Driver.Connected = True
        Assert.True(Driver.Connected)
        Assert.Contains("Scan available devices", File.ReadAllText(Focuser.log.LogFileName))
        Assert.Equal(D2XX_Unit_NET.AdapterSerialNumber, ReadSetting("Device Serial Number", ""))
    End Sub

    <Fact>
    Public Sub Connect_fails_without_the_adapter_or_an_answering_controller()
        Dim driver As Focuser = NewDriver()
        ' An unplugged adapter makes connecting throw, while a plugged adapter whose controller is
        ' off leaves Connected False without throwing.
        D2XX_Unit_NET.Plugged = False
        Assert.Throws(Of NotConnectedException)(Sub() driver.Connected = True)
        Assert.False(driver.Connected)

        D2XX_Unit_NET.Plugged = True
        D2XX_Unit_NET.Powered = False
        driver.Connected = True
        Assert.False(driver.Connected)
    End Sub

    <Fact>
    Public Sub MaxStep_MaxIncrement_and_StepSize_give_the_profile_values_only_while_connected()
        WriteSetting("Max position", "20000")
        WriteSetting("Max increment", "300")
        WriteSetting("Step size", "1.5")
        Dim driver As Focuser = NewDriver()
        ' Console.Write only forces the getter to run inside a Sub lambda.
        Assert.Throws(Of NotConnectedException)(Sub() Console.Write(driver.MaxStep))
        Assert.Throws(Of NotConnectedException)(Sub() Console.Write(driver.MaxIncrement))
        Assert.Throws(Of NotConnectedException)(Sub() Console.Write(driver.StepSize))
        driver.Connected = True
        Assert.Equal(20000, driver.MaxStep)
        Assert.Equal(300, driver.MaxIncrement)
        Assert.Equal(1.5, driver.StepSize)
    End Sub

    <Fact>
    Public Sub Move_goes_to_the_target_while_IsMoving_reports_the_motion()
        Dim driver As Focuser = Connected()
        ' The motor advances 500 steps at each status or position query, so the first IsMoving
        ' poll takes it from 0 to 500 and reports motion, and the third reaches 1500.
        driver.Move(1500)
        Assert.True(driver.IsMoving)
        WaitWhileMoving()
        Assert.Equal(1500, driver.Position)
    End Sub

    <Fact>
    Public Sub Move_is_refused_out_of_range_unconnected_or_under_temperature_compensation()
        Dim driver As Focuser = NewDriver()
        Assert.Throws(Of NotConnectedException)(Sub() driver.Move(100))
        driver.Connected = True
        Assert.Throws(Of InvalidValueException)(Sub() driver.Move(driver.MaxStep + 1))
        Assert.Throws(Of InvalidValueException)(Sub() driver.Move(-1))
        ' The probe flag is set on the shared field directly; none of the refused moves may send
        ' an "FMA" command.
        Focuser.m_HasTemperatureProbe = True
        driver.TempComp = True
        Assert.Throws(Of InvalidOperationException)(Sub() driver.Move(100))
        Assert.DoesNotContain(Commands, Function(c) c.StartsWith("FMA"))
    End Sub

    <Fact>
    Public Sub Halt_stops_a_move_short_of_its_target_and_a_refused_halt_raises()
        Dim driver As Focuser = Connected()
        driver.Move(3000)
        Assert.True(driver.IsMoving)
        ' The IsMoving poll has already moved the motor 500 steps, and Halt sets the target to
        ' where the motor is, so it stops between 1 and 2999; with the controller off there is no
        ' "FMSTOPPED" reply and Halt raises.
        driver.Halt()
        WaitWhileMoving()
        Assert.InRange(driver.Position, 1, 2999)

        D2XX_Unit_NET.Powered = False
        Assert.Throws(Of ValueNotSetException)(Sub() driver.Halt())
    End Sub

    <Fact>
    Public Sub Temperature_gives_the_probe_reading_in_Celsius_and_0_for_an_invalid_one()
        Dim driver As Focuser = Connected()
        ' 2931 tenths of a kelvin is 293.1 K, and 293.1 - 273.15 = 19.95 °C; 3500, that is 76.85
        ' °C, counts as invalid and gives 0.
        D2XX_Unit_NET.ProbeReading = 2931
        Assert.Equal(19.95, driver.Temperature, 2)
        D2XX_Unit_NET.ProbeReading = 3500
        Assert.Equal(0.0, driver.Temperature)
    End Sub

    <Fact>
    Public Sub TempComp_sends_the_steps_per_degree_or_0_and_needs_a_probe()
        ' 1.5 steps each °C goes out as hundredths, "FTW150"; without a probe, setting TempComp
        ' throws instead of sending anything.
        WriteSetting("Steps each °C", "1.5")
        Dim driver As Focuser = Connected()
        Assert.False(driver.TempCompAvailable)
        Assert.Throws(Of PropertyNotImplementedException)(Sub() driver.TempComp = True)

        Focuser.m_HasTemperatureProbe = True
        driver.TempComp = True
        Assert.True(driver.TempComp)
        Assert.Equal("FTW150    ", Commands.Last())
        driver.TempComp = False
        Assert.Equal("FTW0      ", Commands.Last())
    End Sub

    <Fact>
    Public Sub Disconnect_idles_the_motor_and_saves_the_position_that_the_next_connect_restores()
        Dim driver As Focuser = Connected()
        driver.Move(1500)
        WaitWhileMoving()
        Commands.Clear()
        driver.Connected = False
        Assert.False(driver.Connected)
        ' Disconnecting turns compensation off, sends "FPWHN07030" (hold off, full 70, hold 30),
        ' halts the motor, then reads the position and saves 1500 to the profile for the next
        ' connect to write back.
        Assert.Equal({"FTW0      ", "FPWHN07030", "FMHALTMOVE", "FSP       "}, Commands)
        Assert.Equal("1500", ReadSetting("Position"))

        driver = Connected()
        Assert.Equal("FSW1500   ", Commands.Last())
        driver.Dispose()
        Assert.False(driver.Connected)
    End Sub

    <Fact>
    Public Sub Action_and_the_Command_methods_are_not_implemented()
        Dim driver As Focuser = NewDriver()
        ' These throw even on a driver that was never connected.
        Assert.Throws(Of MethodNotImplementedException)(Function() driver.Action("a", ""))
        Assert.Throws(Of MethodNotImplementedException)(Sub() driver.CommandBlind("a"))
        Assert.Throws(Of MethodNotImplementedException)(Sub() driver.CommandBool("a"))
        Assert.Throws(Of MethodNotImplementedException)(Sub() driver.CommandString("a"))
    End Sub

End Class
