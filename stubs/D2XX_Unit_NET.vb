' Stand-in for FTDI's D2XX module (calls into ftd2xx.dll, a Windows DLL), for the FT232R USB
' serial adapter it reaches, and for the BravaRo focuser controller behind that adapter. On
' Windows, FTDI's module takes its place, with the adapter and the controller.

Public Module D2XX_Unit_NET

    Public Const FT_OK As Integer = 0
    Private Const FT_INVALID_HANDLE As Integer = 1
    Private Const FT_DEVICE_NOT_FOUND As Integer = 2

    Public FT_Status As Integer
    Public FT_Handle As Integer
    Public FT_Device_Count As Integer
    Public FT_Description As String
    Public FT_Serial_Number As String
    Public FT_RxQ_Bytes As Integer

    ' The adapter: one attached; a test unplugs it by clearing Plugged, or lists before it
    ' SilentAdapters more of its kind, with nothing behind them that answers.
    Public Plugged As Boolean = True
    Public SilentAdapters As Integer = 0
    Public Const AdapterDescription As String = "FT232R USB UART"
    Public Const AdapterSerialNumber As String = "BR000001"
    Private Const AdapterHandle As Integer = 1001
    Private Const SilentHandle As Integer = 2000
    Private OpenHandle As Integer = -1
    Private Reply As String = ""

    ' The controller: powered or not (switched off, it answers nothing), the commands it received,
    ' its probe reading in tenths of a kelvin, and its motor, which goes StepsEachPoll steps
    ' towards the target at each status or position query.
    Public Powered As Boolean = True
    Public Commands As New List(Of String)
    Public ProbeReading As Integer = 2931
    Private Const Firmware As String = "102034"
    Private Const StepsEachPoll As Integer = 500
    Private Position, Target As Integer

    Public Function FT_GetNumberOfDevices(ByRef NumDevs As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
        NumDevs = If(Plugged, 1 + SilentAdapters, 0)
        Return FT_OK
    End Function

    ''' <summary>Flags ending in 1 ask for the serial number, ending in 2 for the description.</summary>
    Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Buffer As String, ByVal Flags As Integer) As Integer
        If Not Plugged Or Index < 0 Or Index > SilentAdapters Then Return FT_DEVICE_NOT_FOUND
        Buffer = If((Flags And 3) = 2, AdapterDescription, If(Index = SilentAdapters, AdapterSerialNumber, "SILENT" & Index)) + Chr(0)
        Return FT_OK
    End Function

    Public Function FT_OpenBySerialNumber(ByVal SerialNumber As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Return Open(SerialNumber, Flags, Handle)
    End Function

    Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Return Open(Description, Flags, Handle)
    End Function

    ''' <summary>Flags 1 opens by serial number, 2 by description; a silent adapter's handle counts from SilentHandle.</summary>
    Private Function Open(ByVal Name As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Dim silent As Integer
        If Plugged AndAlso Flags = 1 AndAlso Name.StartsWith("SILENT") AndAlso Integer.TryParse(Mid(Name, 7), silent) AndAlso silent < SilentAdapters Then
            OpenHandle = SilentHandle + silent
        ElseIf Plugged AndAlso Name = If(Flags = 1, AdapterSerialNumber, AdapterDescription) Then
            OpenHandle = AdapterHandle
        Else
            Return FT_DEVICE_NOT_FOUND
        End If
        Handle = OpenHandle
        Return FT_OK
    End Function

    Private Function Status(ByVal Handle As Integer) As Integer
        Return If(Plugged AndAlso Handle = OpenHandle, FT_OK, FT_INVALID_HANDLE)
    End Function

    Public Function FT_ResetDevice(ByVal Handle As Integer) As Integer
        Reply = ""
        Return Status(Handle)
    End Function

    Public Function FT_SetTimeouts(ByVal Handle As Integer, ByVal ReadTimeout As Integer, ByVal WriteTimeout As Integer) As Integer
        Return Status(Handle)
    End Function

    Public Function FT_SetBaudRate(ByVal Handle As Integer, ByVal BaudRate As Integer) As Integer
        Return Status(Handle)
    End Function

    Public Function FT_SetDataCharacteristics(ByVal Handle As Integer, ByVal WordLength As Integer, ByVal StopBits As Integer, ByVal Parity As Integer) As Integer
        Return Status(Handle)
    End Function

    Public Function FT_SetFlowControl(ByVal Handle As Integer, ByVal FlowControl As Integer, ByVal XOn As Integer, ByVal XOff As Integer) As Integer
        Return Status(Handle)
    End Function

    Public Function FT_Close(ByVal Handle As Integer) As Integer
        If Handle <> OpenHandle Then Return FT_INVALID_HANDLE
        OpenHandle = -1
        Return FT_OK
    End Function

    Public Sub Purge_USB_Device_In()
        Reply = ""
    End Sub

    ''' <summary>Commands are answered as they are written, so nothing waits to go out.</summary>
    Public Sub Purge_USB_Device_Out()
    End Sub

    Public Function FT_Write_String(ByVal Handle As Integer, ByVal Data As String, ByVal Length As Integer, ByRef Written As Integer) As Integer
        If Status(Handle) <> FT_OK Then Return Status(Handle)
        Written = Length
        If Powered And Handle = AdapterHandle Then Reply = Answer(Left(Data, Length).TrimEnd(ControlChars.Cr)) + vbCr
        Return FT_OK
    End Function

    ''' <summary>Hands the controller's reply back in Buffer, over its first characters.</summary>
    Public Function FT_Read_String(ByVal Handle As Integer, ByRef Buffer As String, ByVal Count As Integer, ByRef Read As Integer) As Integer
        If Status(Handle) <> FT_OK Then Return Status(Handle)
        Read = Math.Min(Count, Len(Reply))
        Mid(Buffer, 1, Read) = Reply
        Reply = ""
        Return FT_OK
    End Function

    Private Sub Advance()
        Position += Math.Max(-StepsEachPoll, Math.Min(StepsEachPoll, Target - Position))
    End Sub

    ''' <summary>The controller's answer to one command, a 10-character field.</summary>
    Private Function Answer(ByVal Command As String) As String
        Commands.Add(Command)
        Dim number As Integer
        Dim hasNumber As Boolean = Integer.TryParse(Mid(Command, 4), number)
        If Command = "FSDEVTYPE " Then Return "FSJSFOK   "
        If Command = "FSVERSION " Then Return "FSV" + Firmware + " "
        If Command = "FTP       " Then Return "FTP" + ProbeReading.ToString("0000") + "   "
        If Command = "FSP       " Then
            Advance()
            Return "FSP" + Position.ToString("0000000")
        End If
        If Command = "FSSTATUS? " Then
            Advance()
            If Position = Target Then Return "FSSTOPPED "
            Return If(Target < Position, "FSI", "FSO") + "MOVING "
        End If
        If Command.StartsWith("FSW") And hasNumber Then
            Position = number
            Target = number
            Return "FSW" + Position.ToString("0000000")
        End If
        If (Command.StartsWith("FMA") And hasNumber) Or Command = "FMZ       " Then
            Target = If(Command = "FMZ       ", 0, number)
            Return "FMMOVING  "
        End If
        If Command = "FMHALTMOVE" Then
            Target = Position
            Return "FMSTOPPED "
        End If
        If Command.StartsWith("FPW") Or Command.StartsWith("FBBW") Or Command.StartsWith("FBMW") Or Command.StartsWith("FTW") Then Return "A" + Right(Command, 9)
        Return "ERROR     "
    End Function

End Module
