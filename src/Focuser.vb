Imports ASCOM.Utilities
Imports ASCOM.DeviceInterface
Imports System.Collections
Imports System.Runtime.InteropServices

''' <summary>
''' This is the COM-registered ASCOM focuser driver. All state is Shared, so every instance
''' created by client programs uses the same connection, busy flag and settings.
''' </summary>
<Guid("e103bb89-bfd3-40e6-af60-318bf28a1a3c"), ClassInterface(ClassInterfaceType.None)> Public Class Focuser
    Implements IFocuserV2

    ' The Guid attribute sets the CLSID for ASCOM.BravaRo.Focuser
    ' The ClassInterface/None addribute prevents an empty interface called
    ' _Focuser from being created and used as the [default] interface
    Public Shared driverID As String = "ASCOM.BravaRo.Focuser"
    Public Shared driverDescription As String = "BravaRo Focuser"
    Private Shared m_driver_version As String
    Public Shared m_EnableLog As Boolean = False

    Friend Shared m_connected As Boolean = False
    Friend Shared log As TraceLogger


    ''' <summary>
    ''' The valid profile numbers are 1 to 4. Load and Save reset anything else to 1 before
    ''' building the subkey name.
    ''' </summary>
    Public Shared m_CurrentProfile As Integer = 1
    Public Shared LastInputBuffer As String
    Public Shared ReadStringData As String
    ''' <summary>
    ''' Every exchange with the controller waits in a DoEvents loop until this flag is clear,
    ''' sets it, makes the J_ calls, then clears it. Each set must be paired with a clear on the
    ''' same path, or every later caller spins in its wait loop.
    ''' </summary>
    Friend Shared b_USB_busy As Boolean = False ' Flag that indicate if USB is busy or not
    Public Shared m_AbsolutePosition As Integer = 0 ' keep Current Absolute Position
    ' General settings
    Public Shared m_DriverInfo As String = Space(32)
    Private Shared m_DeviceSerialNumber As String = Space(32)

    ' Controller reset initial setting
    Public Shared m_InitialPosition As Integer = 0
    Public Shared m_SetInitialPosition As Boolean = False

    ' Focuser properties
    Public Shared m_MaxPosition As Integer
    Public Shared m_MaxIncrement As Integer
    Public Shared m_StepSize As Double
    Public Shared m_DirectionInverted As Boolean
    Public Shared m_HasZeroSwitch As Boolean
    Public Shared m_HasTemperatureProbe As Boolean
    Public Shared m_TemperatureCompensation As Boolean
    Public Shared m_StepsEachDegree As Double


    ' Controller variables
    Public Shared m_HoldInPosition As Boolean
    Public Shared m_HoldCurrentPercent As Integer
    Public Shared m_FullCurrentPercent As Integer
    Public Shared m_Microstepping As Integer
    Public Shared m_MotorStep As Integer


    ' Additional rates
    Public Shared m_Speed As Integer
    Public Shared m_SpeedMax As Integer

    ' Current profile description
    Public Shared m_CurrentProfileDescription As String

    ' Temperature
    Friend Shared m_Temperature As Double = 0

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Focuser"/> class.
    ''' Must be public to be registered by COM.
    ''' </summary>
    Public Sub New()
        Dim assemblyVersion As Version
        assemblyVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        m_driver_version = "BravaRo " + assemblyVersion.Major.ToString + "." + assemblyVersion.Minor.ToString + "." + assemblyVersion.Revision.ToString

        'Load all settings and take the controller to standard values (AbsolutePosition=0)
        LoadProfileSettings()

        ' init trace log, releasing the one an earlier instance made
        If log IsNot Nothing Then log.Dispose()
        log = New TraceLogger(Nothing, "BravaRo log file")
        log.Enabled = m_EnableLog
        log.LogMessage("Constructor", "Done")
    End Sub

    ''' <summary>
    ''' Register or unregister the driver with the ASCOM Platform.
    ''' This is harmless if the driver is already registered/unregistered.
    ''' </summary>
    ''' <param name="bRegister">If <c>true</c>, registers the driver, otherwise unregisters it.</param>
    Private Shared Sub RegUnregASCOM(ByVal bRegister As Boolean)

        Using P As New Profile() With {.DeviceType = "Focuser"}
            If bRegister Then
                P.Register(driverID, driverDescription)
            Else
                P.Unregister(driverID)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' This function registers the driver with the ASCOM Chooser and
    ''' is called automatically whenever this class is registered for COM Interop.
    ''' </summary>
    ''' <param name="T">Type of the class being registered, not used.</param>
    ''' <remarks>
    ''' This method typically runs in two distinct situations:
    ''' <list type="numbered">
    ''' <item>
    ''' In Visual Studio, when the project is successfully built.
    ''' For this to work correctly, the option <c>Register for COM Interop</c>
    ''' must be enabled in the project settings.
    ''' </item>
    ''' <item>During setup, when the installer registers the assembly for COM Interop.</item>
    ''' </list>
    ''' This technique should mean that it is never necessary to manually register a driver with ASCOM.
    ''' </remarks>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterASCOM(ByVal T As Type)
        RegUnregASCOM(True)
    End Sub

    ''' <summary>
    ''' This function unregisters the driver from the ASCOM Chooser and
    ''' is called automatically whenever this class is unregistered from COM Interop.
    ''' </summary>
    ''' <param name="T">Type of the class being registered, not used.</param>
    ''' <remarks>
    ''' This method typically runs in two distinct situations:
    ''' <list type="numbered">
    ''' <item>
    ''' In Visual Studio, when the project is cleaned or prior to rebuilding.
    ''' For this to work correctly, the option <c>Register for COM Interop</c>
    ''' must be enabled in the project settings.
    ''' </item>
    ''' <item>During uninstall, when the installer unregisters the assembly from COM Interop.</item>
    ''' </list>
    ''' This technique should mean that it is never necessary to manually unregister a driver from ASCOM.
    ''' </remarks>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterASCOM(ByVal T As Type)
        RegUnregASCOM(False)
    End Sub


#Region "Common properties and methods (mandatory)"

    Public Sub SetupDialog() Implements IFocuserV2.SetupDialog
        Using F As SetupDialogForm = New SetupDialogForm()
            Dim result As System.Windows.Forms.DialogResult = F.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                ' On OK the settings the form changed are kept. Otherwise Reload discards
                ' them.
                My.MySettings.Default.Save()
            Else
                My.MySettings.Default.Reload()
            End If
        End Using
    End Sub


    Public ReadOnly Property SupportedActions() As ArrayList Implements IFocuserV2.SupportedActions
        Get
            ' The list is empty because Action is not supported and always throws.
            Return New ArrayList()
        End Get
    End Property


    Public Function Action(ByVal ActionName As String, ByVal ActionParameters As String) As String Implements IFocuserV2.Action
        Throw New ASCOM.MethodNotImplementedException("Action")
    End Function

    Public Sub CommandBlind(ByVal Command As String, Optional ByVal Raw As Boolean = False) Implements IFocuserV2.CommandBlind
        Throw New ASCOM.MethodNotImplementedException("CommandBlind")
    End Sub

    Public Function CommandBool(ByVal Command As String, Optional ByVal Raw As Boolean = False) As Boolean Implements IFocuserV2.CommandBool
        Throw New ASCOM.MethodNotImplementedException("CommandBool")
    End Function

    Public Function CommandString(ByVal Command As String, Optional ByVal Raw As Boolean = False) As String Implements IFocuserV2.CommandString
        Throw New ASCOM.MethodNotImplementedException("CommandString")
    End Function

    Public Property Connected() As Boolean Implements IFocuserV2.Connected
        Get
            If m_EnableLog Then log.LogMessage("Connected", "get Connected " + m_connected.ToString)
            Return m_connected

        End Get
        Set(ByVal value As Boolean)
            If m_EnableLog Then log.LogMessage("Connected", "set Connected " + value.ToString)

            ' Connected and Link share one implementation, so both report and change the same
            ' state.
            Link = value

        End Set
    End Property

    Public ReadOnly Property DriverVersion() As String Implements IFocuserV2.DriverVersion
        Get
            ' Get our own assembly and report its version number

            If m_EnableLog Then log.LogMessage("DriverVersion", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version().ToString(2))
            Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version().ToString(2)
        End Get
    End Property


    Public ReadOnly Property InterfaceVersion() As Short Implements IFocuserV2.InterfaceVersion
        Get
            If m_EnableLog Then log.LogMessage("InterfaceVersion", "2")
            Return 2
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IFocuserV2.Description
        Get

            If m_EnableLog Then log.LogMessage("Description", driverDescription)

            Return driverDescription
        End Get
    End Property

    Public ReadOnly Property DriverInfo() As String Implements IFocuserV2.DriverInfo
        Get
            If m_EnableLog Then log.LogMessage("DriverInfo", m_DriverInfo)
            Return m_DriverInfo
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IFocuserV2.Name
        Get
            If m_EnableLog Then log.LogMessage("Name", m_driver_version)

            Return m_driver_version
        End Get
    End Property

#End Region

#Region "IFocuser Implementation"

    ''' <summary>
    ''' Are we connected to the controller
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This read only property is used to check if we are connected to the controller</remarks>
    Private ReadOnly Property IsConnected() As Boolean

        Get
            Return m_connected

        End Get

    End Property

    ''' <summary>
    ''' Throws a NotConnectedException if the controller is not connected
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub CheckConnected(ByVal message As String)
        If Not IsConnected Then
            Throw New NotConnectedException(message)
        End If
    End Sub

    ''' <summary>
    ''' Check this focuser is able to use the Absolute() property
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property Absolute() As Boolean Implements IFocuserV2.Absolute
        Get
            If m_EnableLog Then log.LogMessage("Absolute", "True")
            ' This is always True, because positions are only ever sent as absolute targets.
            Return True ' This focuser only supports Absolute mode
        End Get
    End Property

    ''' <summary>
    ''' Check on dispose to avoid to stay connected
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IFocuserV2.Dispose
        ' DeviceDisconnect also closes the port and saves the profile, so disposing while
        ' connected persists the position.
        If m_connected Then
            If m_EnableLog Then log.LogMessage("Dispose", "Disposed")
            DeviceDisconnect()
        End If
    End Sub

    ''' <summary>
    ''' This method is used to stop if the focuser has not automatic stop function
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Halt() Implements IFocuserV2.Halt
        Dim ret As Boolean
        If m_EnableLog Then log.LogMessage("Halt", "Halt")

        If Not m_connected Then

            Throw New NotConnectedException("Not connected exception")

        End If

        ' DoEvents keeps pumping Windows messages while waiting. So a call arriving through
        ' the message loop during a pending exchange queues here instead of interleaving its
        ' bytes with the other command.
        While (b_USB_busy)
            System.Windows.Forms.Application.DoEvents()
        End While

        b_USB_busy = True
        ' A False result from the controller becomes an exception after the busy flag is
        ' cleared.
        ret = J_Halt()
        b_USB_busy = False

        If Not ret Then
            Throw New ValueNotSetException("Cannot Halt the device")
        End If

    End Sub

    ''' <summary>
    ''' Indicates if the controller is moving
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property IsMoving() As Boolean Implements IFocuserV2.IsMoving
        Get

            If Not m_connected Then

                Throw New NotConnectedException("Not connected exception")

            Else

                Dim is_moving_flag As Boolean

                While (b_USB_busy)
                    System.Windows.Forms.Application.DoEvents()
                End While
                b_USB_busy = True
                is_moving_flag = J_Is_Moving()
                b_USB_busy = False

                If m_EnableLog Then log.LogMessage("IsMoving", is_moving_flag.ToString)

                Return is_moving_flag

            End If

        End Get

    End Property

    ''' <summary>
    ''' Connect or disconnect for the focuser
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public Property Link() As Boolean Implements IFocuserV2.Link
        Get
            If m_EnableLog Then log.LogMessage("Link", "get Link " + m_connected.ToString)

            Link = m_connected
        End Get
        Set(ByVal value As Boolean)

            If m_EnableLog Then log.LogMessage("Link", "set Link " + value.ToString)

            ' Setting the current state again does nothing, so no port is opened twice and no
            ' profile is saved twice.
            If value = m_connected Then Exit Property

            If value Then

                Try

                    m_connected = DeviceConnect()
                    If m_EnableLog Then log.LogMessage("Link", "Device Connect " + m_connected.ToString)

                Catch
                    Throw New NotConnectedException("DeviceConnect failed in Link")

                End Try

                If m_connected Then

                    If m_EnableLog Then log.LogMessage("Link", "Uploading parameters")
                    ' All profile settings are pushed to the controller only after a
                    ' successful connect.
                    upload_device_values()

                End If

            Else
                Dim y As Integer
                Try
                    y = CInt(DeviceDisconnect())
                    If m_EnableLog Then log.LogMessage("Link", "Disconnected " + y.ToString)
                Catch ex As Exception
                    Throw New NotConnectedException("DeviceDisconnect failed in Link")
                End Try
                ' Not on an Integer is bitwise. When DeviceDisconnect returns True, y is -1
                ' and Not -1 is 0, so m_connected becomes False. A 0 would give -1, which is
                ' True.
                m_connected = Not y


            End If
        End Set
    End Property

    ''' <summary>
    ''' Read the controller limit for step increment
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property MaxIncrement() As Integer Implements IFocuserV2.MaxIncrement
        Get
            If m_connected Then

                If m_EnableLog Then log.LogMessage("MaxIncrement", m_MaxIncrement.ToString)
                Return m_MaxIncrement
            Else
                Throw New NotConnectedException("Can't read MaxIncrement while not connected")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read the controller Maximum Position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property MaxStep() As Integer Implements IFocuserV2.MaxStep
        Get

            If m_connected Then

                If m_EnableLog Then log.LogMessage("MaxPosition", m_MaxPosition.ToString)
                Return m_MaxPosition

            Else
                Throw New NotConnectedException("Can't read MaxPosition while not connected")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Start the focuser motion
    ''' </summary>
    ''' <param name="Position"></param>
    ''' <remarks>Modified with BravaRo120104</remarks>
    Public Sub Move(ByVal Position As Integer) Implements IFocuserV2.Move

        If Not m_connected Then

            Throw New NotConnectedException("Not connected exception")

        Else

            ' Moves are refused while compensation is on, even when the position is valid.
            If m_TemperatureCompensation Then
                Throw (New InvalidOperationException("Cannot move when Temperature Compensation is active"))
            End If

            ' Check if move is possible
            If Position < 0 Or Position > m_MaxPosition Then
                If m_EnableLog Then log.LogMessage("Move", "Invalid value " + Position.ToString)
                Throw New InvalidValueException("Invalid Position")
            End If


            If m_EnableLog Then log.LogMessage("Move", "Move to " + Position.ToString)
            While (b_USB_busy)
                System.Windows.Forms.Application.DoEvents()
            End While

            b_USB_busy = True
            ' Move returns once the command is sent. IsMoving reports when the motor has
            ' stopped.
            J_Move_To_Absolute(Position)
            b_USB_busy = False

        End If

    End Sub

    ''' <summary>
    ''' Read the perceived absolute position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property Position() As Integer Implements IFocuserV2.Position
        Get
            If m_connected Then

                While (b_USB_busy)
                    System.Windows.Forms.Application.DoEvents()
                End While

                b_USB_busy = True
                ' The position is read back from the controller on every get and cached.
                ' DeviceDisconnect reads it once more before SaveProfileSettings writes it to the
                ' registry, and the next connect uploads it again.
                m_AbsolutePosition = J_get_Absolute_Position
                b_USB_busy = False

                If m_EnableLog Then log.LogMessage("Position", "Position " + m_AbsolutePosition.ToString)
                Return m_AbsolutePosition
            Else
                Throw New NotConnectedException("Can't read Position while not connected")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read the focuser step size in micron
    ''' </summary>
    ''' <value></value>
    ''' <returns>Double</returns>
    ''' <remarks>Modified with BravaRo120104</remarks>
    Public ReadOnly Property StepSize() As Double Implements IFocuserV2.StepSize
        Get
            If m_connected Then

                If m_EnableLog Then log.LogMessage("StepSize", "StepSize " + m_StepSize.ToString)
                Return m_StepSize
            Else
                Throw New NotConnectedException("Can't get MicronPerStep while not connected")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read if the temperature compensation is active
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo121604</remarks>
    Public Property TempComp() As Boolean Implements IFocuserV2.TempComp
        Get
            Dim temp_compensation_val As Boolean
            ' This get needs no connection. It reports False whenever no probe is configured,
            ' whatever the stored flag says.
            If Not m_HasTemperatureProbe Then
                temp_compensation_val = False
            Else
                temp_compensation_val = m_TemperatureCompensation
            End If
            If m_EnableLog Then log.LogMessage("TempComp", "get value " + temp_compensation_val.ToString)

            Return temp_compensation_val
        End Get
        Set(ByVal value As Boolean)
            If m_connected Then

                If Not m_HasTemperatureProbe Then
                    Throw New ASCOM.PropertyNotImplementedException("TempCompAvailable is FALSE")
                Else

                    ' The flag is stored before the command is sent, so a later
                    ' upload_device_values repeats this choice.
                    m_TemperatureCompensation = value


                    If m_EnableLog Then log.LogMessage("TempComp", "set value " + value.ToString)

                    While (b_USB_busy)
                        System.Windows.Forms.Application.DoEvents()
                    End While

                    b_USB_busy = True

                    If value Then
                        ' A nonzero steps-per-degree turns compensation on. Sending 0 turns it
                        ' off.
                        J_set_Temperature_Compensation(m_StepsEachDegree)
                    Else
                        J_set_Temperature_Compensation(0)
                    End If

                    b_USB_busy = False

                End If
            Else
                Throw New NotConnectedException("Can't set TemperatureCompensation while not connected")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read the temperature compensation availability
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property TempCompAvailable() As Boolean Implements IFocuserV2.TempCompAvailable

        Get
            If m_connected Then
                If m_EnableLog Then log.LogMessage("TempCompAvailable", "TempCompAvailable = " + m_HasTemperatureProbe.ToString)
                Return m_HasTemperatureProbe

            Else

                Throw New NotConnectedException("Not connected exception")

            End If

        End Get

    End Property


    ''' <summary>
    ''' Read the current temperture if the controller has a temperature compensation probe installed
    ''' </summary>
    ''' <value></value>
    ''' <returns>Double</returns>
    ''' <remarks>modified with BravaRo120104</remarks>
    Public ReadOnly Property Temperature() As Double Implements IFocuserV2.Temperature
        Get
            If m_connected Then

                While (b_USB_busy)
                    System.Windows.Forms.Application.DoEvents()
                End While
                b_USB_busy = True
                m_Temperature = J_get_Probe_Temperature()
                b_USB_busy = False
                If m_EnableLog Then log.LogMessage("Temperature", "Temperature " + m_Temperature.ToString)

                Return m_Temperature

            Else
                Throw New NotConnectedException("Not connected exception")
            End If


        End Get
    End Property

#Region "Controller support functions"

    Public Shared Sub LoadProfileSettings()

        ' A value outside 1..4 falls back to 1. The subkey becomes "Profile 1" through
        ' "Profile 4".
        If m_CurrentProfile < 1 Or m_CurrentProfile > 4 Then m_CurrentProfile = 1

        Dim saveprofile As String = "Profile " + m_CurrentProfile.ToString

        ' Loads all saved settings from Windows registries
        Using Profile As New Profile() With {.DeviceType = "Focuser"}

            ' Get info about the current profile
            m_CurrentProfileDescription = Profile.GetValue(driverID, "Profile description", saveprofile, saveprofile)

            ' Load focuser's properties from the last used profile
            m_MaxPosition = CInt(Profile.GetValue(driverID, "Max position", saveprofile, "10000"))
            m_MaxIncrement = CInt(Profile.GetValue(driverID, "Max increment", saveprofile, "1000"))
            m_StepSize = CDbl(Profile.GetValue(driverID, "Step size", saveprofile, "2"))
            m_DirectionInverted = CBool(Profile.GetValue(driverID, "Direction inverted", saveprofile, "False"))
            m_HasZeroSwitch = CBool(Profile.GetValue(driverID, "Has zero switch", saveprofile, "False"))
            m_HasTemperatureProbe = CBool(Profile.GetValue(driverID, "Has temperature probe", saveprofile, "False"))
            m_StepsEachDegree = CDbl(Profile.GetValue(driverID, "Steps each °C", saveprofile, "2"))

            ' Controller's variables
            m_HoldInPosition = CBool(Profile.GetValue(driverID, "Hold current when in position", saveprofile, "False"))
            m_HoldCurrentPercent = CInt(Profile.GetValue(driverID, "Hold current percentage", saveprofile, "30"))
            m_FullCurrentPercent = CInt(Profile.GetValue(driverID, "Full current percentage", saveprofile, "70"))
            m_Microstepping = CInt(Profile.GetValue(driverID, "Microstepping", saveprofile, "2"))
            m_MotorStep = CInt(Profile.GetValue(driverID, "Motor steps per revolution", saveprofile, "200"))

            ' Motor secondary speed
            m_Speed = CInt(Profile.GetValue(driverID, "Speed", saveprofile, "2"))
            m_SpeedMax = CInt(Profile.GetValue(driverID, "Max speed", saveprofile, "500"))

            ' Focuser's absolute position
            m_AbsolutePosition = CInt(Profile.GetValue(driverID, "Position", saveprofile, "0"))
            ' The initial position starts equal to the last saved position.
            m_InitialPosition = m_AbsolutePosition

        End Using

    End Sub

    Public Shared Sub SaveProfileSettings()

        If m_CurrentProfile < 1 Or m_CurrentProfile > 4 Then m_CurrentProfile = 1

        Dim saveprofile As String = "Profile " + m_CurrentProfile.ToString

        ' If the profile is saved for the first time then create a default name
        If m_CurrentProfileDescription = "" Then m_CurrentProfileDescription = saveprofile

        ' Saves all the current settings in the Windows registries
        Using P As New Profile() With {.DeviceType = "Focuser"}

            ' Save info about the current profile
            P.WriteValue(driverID, "Profile description", m_CurrentProfileDescription, saveprofile)

            ' Saves the focuser's properties 
            P.WriteValue(driverID, "Max position", m_MaxPosition.ToString, saveprofile)
            P.WriteValue(driverID, "Max increment", m_MaxIncrement.ToString, saveprofile)
            P.WriteValue(driverID, "Step size", m_StepSize.ToString, saveprofile)
            P.WriteValue(driverID, "Direction inverted", m_DirectionInverted.ToString, saveprofile)
            P.WriteValue(driverID, "Has zero switch", m_HasZeroSwitch.ToString, saveprofile)
            P.WriteValue(driverID, "Has temperature probe", m_HasTemperatureProbe.ToString, saveprofile)
            P.WriteValue(driverID, "Steps each °C", m_StepsEachDegree.ToString, saveprofile)

            ' Saves the controller's variables
            P.WriteValue(driverID, "Hold current when in position", m_HoldInPosition.ToString, saveprofile)
            P.WriteValue(driverID, "Full current percentage", m_FullCurrentPercent.ToString, saveprofile)
            P.WriteValue(driverID, "Hold current percentage", m_HoldCurrentPercent.ToString, saveprofile)
            P.WriteValue(driverID, "Microstepping", m_Microstepping.ToString, saveprofile)
            P.WriteValue(driverID, "Motor steps per revolution", m_MotorStep.ToString, saveprofile)

            ' Motor secondary speed
            P.WriteValue(driverID, "Speed", m_Speed.ToString, saveprofile)
            P.WriteValue(driverID, "Max speed", m_SpeedMax.ToString, saveprofile)

            ' Saves the current position to the Windows registries
            P.WriteValue(driverID, "Position", m_AbsolutePosition.ToString, saveprofile)

        End Using

    End Sub

    Public Shared Sub upload_device_values()

        While (b_USB_busy)
            System.Windows.Forms.Application.DoEvents()
        End While

        b_USB_busy = True
        ' controller set method are here
        J_set_Backlash(0)
        J_set_Enhanced_Backlash_Mode(False)

        J_set_Has_Zero_Switch(m_HasZeroSwitch)
        J_set_Torque(m_HoldInPosition, m_FullCurrentPercent, m_HoldCurrentPercent)
        J_set_Inverted(m_DirectionInverted)
        ' The controller range 0..m_MaxPosition is the same range that Move checks before
        ' sending a target.
        J_set_Max_Absolute_Position(m_MaxPosition)
        J_set_Min_Absolute_Position(0)
        J_set_Max_Increment(m_MaxIncrement)
        ' The controller takes a whole number of microns per step. CInt rounds halves to even,
        ' so a step size of 2.5 is sent as 2 and 3.5 as 4.
        J_set_MicronPerSteps(CInt(m_StepSize))
        J_set_Microstepping(m_Microstepping)
        J_set_Min_Absolute_Position(0)
        J_set_Rate(m_Speed)
        ' The three rate speeds are fractions of the maximum. With m_SpeedMax 500 they are
        ' 125, 250 and 500. CInt rounds halves to even, so m_SpeedMax 10 gives 2, 5 and 10.
        J_set_Rate_Speed(1, CInt(m_SpeedMax / 4))
        J_set_Rate_Speed(2, CInt(m_SpeedMax / 2))
        J_set_Rate_Speed(3, m_SpeedMax)
        ' Compensation is sent only when a probe exists and the flag is on.
        ' LoadProfileSettings never reads m_TemperatureCompensation, so it stays False on
        ' connect unless something set it earlier in this process.
        If m_HasTemperatureProbe And m_TemperatureCompensation Then
            J_set_Temperature_Compensation(m_StepsEachDegree)
        Else
            J_set_Temperature_Compensation(0)
        End If
        ' This is sent last and writes the position saved in the profile as the controller's
        ' current position. It is what makes positions survive a disconnect and reconnect.
        J_set_Absolute_Position(m_AbsolutePosition)
        b_USB_busy = False

    End Sub

    Public Shared Function DeviceDisconnect() As Boolean

        ' turn off the sensor
        If m_EnableLog Then log.LogMessage("DeviceDisconnect", "Disconnecting")
        ' The controller is only addressed while connected. Compensation and holding current
        ' are switched off before the halt so the motor is left idle.
        If m_connected Then
            While (b_USB_busy)
                System.Windows.Forms.Application.DoEvents()
            End While

            b_USB_busy = True
            J_set_Temperature_Compensation(0)
            J_set_Torque(False, m_FullCurrentPercent, m_HoldCurrentPercent)

            ' Halt device
            J_Halt()
            ' The position saved below is the one the motor stopped at, not the last one read
            ' through Position. A failed read (999999) keeps the cached one.
            Dim stopped_position As Integer = J_get_Absolute_Position()
            If stopped_position <> 999999 Then m_AbsolutePosition = stopped_position
            b_USB_busy = False

        End If
        ' Close Com port if opened
        FT_Status = FT_Close(FT_Handle)

        If FT_Status <> FT_OK Then
            ' If the close fails, the profile is not saved and m_connected keeps its value.
            Throw New ASCOM.DriverException("FT_Close failed in DeviceDisconnect")
        End If

        ' Save Profile Settings
        SaveProfileSettings()

        If m_EnableLog Then log.LogMessage("DeviceDisconnect", "Device disconnected")
        m_connected = False

        Return True

    End Function

    Public Shared Function USB_WRITE_DATA_STRING(ByVal WriteStringData As String) As Integer

        Dim dwBytesWriteToDevice As Integer
        Dim lpdwBytesWriteToDevice As Integer

        ' Both FTDI buffers are emptied before each command, which discards any unread reply
        ' to an earlier one. A caller must read its answer before the next write.
        Purge_USB_Device_In()
        Purge_USB_Device_Out()

        dwBytesWriteToDevice = Len(WriteStringData)
        FT_Status = FT_Write_String(FT_Handle,
                                    WriteStringData,
                                    dwBytesWriteToDevice,
                                    lpdwBytesWriteToDevice)

        If FT_Status <> FT_OK Then
            MsgBox("FT_Write_String failed in USB_WRITE_DATA_STRING")
            ' The function returns Integer, so False is returned as 0 and True as -1.
            Return False
        End If

        Return True

    End Function

    Public Shared Function USB_READ_DATA_STRING() As String

        Dim ReadStr As String
        Dim lpdwBytesReadFromDevice As Integer

        ' The buffer is 12 characters but only 11 bytes are requested. The full padded buffer
        ' is returned, so callers get trailing spaces to strip.
        ReadStr = Space(12)
        FT_RxQ_Bytes = 11

        FT_Status = FT_Read_String(FT_Handle,
                                   ReadStr,
                                   FT_RxQ_Bytes,
                                   lpdwBytesReadFromDevice)

        If FT_Status <> FT_OK Then
            MsgBox("FT_Read_String failed in USB_READ_DATA_STRING")
            ' An empty string is the only failure signal, after the message box.
            Return ""
        End If

        Return ReadStr

    End Function

    Public Shared Function DeviceConnect() As Boolean

        Dim bFound As Boolean
        Dim bOpen As Boolean
        Dim i As Integer
        Dim pvSerialBuffer As String = Space(16)
        Dim pvDescriptionBuffer As String = Space(64)
        Dim ser_num As String = Space(64)

        bFound = False

        If m_EnableLog Then log.LogMessage("DeviceConnect", "Searching device(s)...")

        Try

            ' Search D2XX device
            FT_Status = FT_GetNumberOfDevices(FT_Device_Count, Chr(0), &H80000000)

            If FT_Status <> FT_OK Or FT_Device_Count = 0 Then

                If m_EnableLog Then log.LogMessage("DeviceConnect", "No device(s) found.")

                Throw New ASCOM.DriverException("FT_GetNumberOfDevices failed in DeviceConnect")

            End If

            If m_EnableLog Then log.LogMessage("DeviceConnect", "Found " + FT_Device_Count.ToString + " device(s).")

            Using P As New Profile
                P.DeviceType = "Focuser"
                ' The serial number is read from the driver's root key, not from a "Profile n"
                ' subkey, so all four setting profiles share one controller.
                ser_num = P.GetValue(driverID, "Device Serial Number")
            End Using

            ' if controller serial number is saved in the Windows registries
            If ser_num <> "" Then

                ' bOpen collects the result of every configuration step below. A failing step
                ' clears it, but the remaining steps still run, and the port is closed only
                ' after all of them.
                bOpen = True

                If m_EnableLog Then log.LogMessage("DeviceConnect", "Try to open device by SN " + ser_num)

                ' then try to open it by using serial number

                FT_Status = FT_OpenBySerialNumber(ser_num, 1, FT_Handle)

                If FT_Status <> FT_OK Then

                    If m_EnableLog Then log.LogMessage("DeviceConnect", "Failed to open device by SN " + ser_num)

                Else
                    ' Configure serial device
                    If m_EnableLog Then log.LogMessage("DeviceConnect", "Configuring device by SN " + ser_num)

                    FT_Status = FT_ResetDevice(FT_Handle)

                    If FT_Status <> FT_OK Then

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_ResetDevice failed in configuring device by SN " + ser_num)

                        bOpen = False

                    End If

                    ' The same reset, timeout, baud, framing and flow settings are applied on
                    ' both open paths. The controller must see identical line settings either
                    ' way.
                    FT_Status = FT_SetTimeouts(FT_Handle, 0, 0)

                    If FT_Status <> FT_OK Then

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetTimeouts failed in configuring device by SN " + ser_num)
                        bOpen = False

                    End If

                    FT_Status = FT_SetBaudRate(FT_Handle, 9600)

                    If FT_Status <> FT_OK Then

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetBaudRate failed in configuring device by SN " + ser_num)
                        bOpen = False

                    End If

                    FT_Status = FT_SetDataCharacteristics(FT_Handle, 8, 2, 0)

                    If FT_Status <> FT_OK Then

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetDataCharacteristics failed in configuring device by SN " + ser_num)
                        bOpen = False

                    End If

                    FT_Status = FT_SetFlowControl(FT_Handle, 0, 0, 0)

                    If FT_Status <> FT_OK Then

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetFlowControl failed in configuring device by SN " + ser_num)
                        bOpen = False

                    End If

                    If Not bOpen Then
                        If FT_Handle <> 1 Then
                            FT_Close(FT_Handle)
                        End If

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "Failed to open by serial neumber")

                    Else

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "Port correctly opened")

                        While (b_USB_busy)
                            System.Windows.Forms.Application.DoEvents()
                        End While

                        b_USB_busy = True
                        ' A successful open only proves the adapter is there. J_CheckPresence
                        ' checks that the controller behind it answers.
                        bOpen = J_CheckPresence()
                        b_USB_busy = False

                        If m_EnableLog Then
                            If bOpen Then
                                log.LogMessage("DeviceConnect", "Device present")
                            Else
                                log.LogMessage("DeviceConnect", "Device NOT present")
                            End If

                        End If

                        If Not bOpen Then

                            If FT_Handle <> 1 Then

                                FT_Close(FT_Handle)

                            End If

                        Else

                            ' This is the only early exit. Any failure on the serial-number
                            ' path falls through to the scan of all adapters below.
                            Return True

                        End If

                    End If
                End If
            End If

            ' Open failed during setup, try another way. Look all devices
        Catch e As Exception
            Dim innerText As String = ""
            If e.InnerException IsNot Nothing Then innerText = e.InnerException.ToString
            If m_EnableLog Then log.LogMessage("DeviceConnect", innerText + " " + e.Message)
            Throw New ASCOM.DriverException(innerText + " " + e.Message)
        End Try

        If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_OpenBySerialNumber failed or no Serial Number present.")

        If m_EnableLog Then log.LogMessage("DeviceConnect", "Scan available devices.")

        ' Search for open Controllers
        For i = 0 To FT_Device_Count - 1

            Try

                bOpen = True

                If m_EnableLog Then log.LogMessage("DeviceConnect", "Try device " + i.ToString)

                FT_Status = FT_GetDeviceString(i, pvDescriptionBuffer, &H40000002)

                If FT_Status <> FT_OK Then

                    If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_GetDeviceString failed for device " + i.ToString)
                    ' Skips straight to the loop end so the next device index is tried.
                    GoTo free_init

                End If

                ' The description is cut at the first NUL. If the buffer holds none, InStr
                ' gives 0 and Left gets a length of -1, which throws. The catch below reports
                ' that as a DriverException.
                FT_Description = Left(pvDescriptionBuffer, InStr(1, pvDescriptionBuffer, Chr(0)) - 1)

                If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_Description " + FT_Description.ToString)

                FT_Status = FT_GetDeviceString(i, pvSerialBuffer, &H40000001)

                If FT_Status <> FT_OK Then

                    If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_GetDeviceString failed for device " + i.ToString)
                    GoTo free_init

                End If

                FT_Serial_Number = Left(pvSerialBuffer, InStr(1, pvSerialBuffer, Chr(0)) - 1)

                If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_Serial_Number " + FT_Serial_Number.ToString)

                ' Only adapters reporting exactly this description string are opened. Every
                ' other device in the list is skipped.
                If (FT_Description = "FT232R USB UART") Then

                    FT_Status = FT_OpenByDescription(FT_Serial_Number, 1, FT_Handle)

                    If m_EnableLog Then log.LogMessage("DeviceConnect", "Open device by description " + FT_Serial_Number.ToString)

                    If FT_Status = FT_OK Then

                        ' Configure serial device

                        If m_EnableLog Then log.LogMessage("DeviceConnect", "Try configuring the device")

                        FT_Status = FT_ResetDevice(FT_Handle)

                        If FT_Status <> FT_OK Then

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_ResetDevice failed for device " + i.ToString)
                            bOpen = False

                        End If

                        FT_Status = FT_SetTimeouts(FT_Handle, 0, 0)

                        If FT_Status <> FT_OK Then

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetTimeouts failed for device " + i.ToString)
                            bOpen = False

                        End If

                        FT_Status = FT_SetBaudRate(FT_Handle, 9600)

                        If FT_Status <> FT_OK Then

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetBaudRate failed for device " + i.ToString)
                            bOpen = False

                        End If

                        FT_Status = FT_SetDataCharacteristics(FT_Handle, 8, 2, 0)

                        If FT_Status <> FT_OK Then

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetDataCharacteristics failed for device " + i.ToString)
                            bOpen = False

                        End If

                        FT_Status = FT_SetFlowControl(FT_Handle, 0, 0, 0)

                        If FT_Status <> FT_OK Then

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "FT_SetFlowControl failed for device " + i.ToString)
                            bOpen = False

                        End If

                        If Not bOpen Then

                            If FT_Handle <> 1 Then

                                FT_Close(FT_Handle)

                            End If

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "Failed to open device " + i.ToString)

                            GoTo free_init

                        Else

                            If m_EnableLog Then log.LogMessage("DeviceConnect", "Device " + i.ToString + " opened")

                            While (b_USB_busy)
                                System.Windows.Forms.Application.DoEvents()
                            End While
                            b_USB_busy = True
                            bOpen = J_CheckPresence()
                            b_USB_busy = False
                            If m_EnableLog Then
                                If bOpen Then
                                    log.LogMessage("DeviceConnect", "Device found")
                                Else
                                    log.LogMessage("DeviceConnect", "Device NOT found")
                                End If
                            End If

                            If Not bOpen Then

                                If FT_Handle <> 1 Then

                                    FT_Close(FT_Handle)

                                End If

                            End If

                            ' bFound becomes True only once the controller behind a matching
                            ' adapter answers, so the scan goes on past a silent one.
                            bFound = bOpen
                        End If

                    Else

                        ' Trouble opening device

                        If (FT_Handle <> 1) Then

                            FT_Close(FT_Handle)

                        End If

                    End If

                End If

            Catch e As Exception
                Throw New ASCOM.DriverException(e.Message)
            End Try

free_init:

            ' The label is reached both by GoTo on a failed step and by normal flow, so every
            ' device ends here. The loop stops as soon as bFound is set.
            If bFound Then Exit For

        Next

        If m_EnableLog Then log.LogMessage("DeviceConnect", "Device connected")

        Using P As New Profile
            P.DeviceType = "Focuser"
            ' Stores the serial of the adapter whose controller answered, at the profile
            ' root. The next DeviceConnect then tries FT_OpenBySerialNumber with it before
            ' scanning again.
            If bFound Then P.WriteValue(driverID, "Device Serial Number", FT_Serial_Number)
        End Using

        ' Link stores this result as the connection state: True only when a matching adapter
        ' was opened and the controller behind it answered.
        Return bFound And bOpen

    End Function

#End Region

#End Region

End Class
