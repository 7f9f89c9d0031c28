' Drives a focuser through a text command protocol over USB, with one shared function per
' operation. Every exchange goes through Focuser.USB_WRITE_DATA_STRING and then
' Focuser.USB_READ_DATA_STRING, so calls must run one at a time for each reply to match its
' command. Commands are normally ten characters plus a carriage return. Most setters pad the
' command with spaces and accept only a reply equal to the command with its first character
' replaced by "A". Failures are logged through Focuser.log when Focuser.m_EnableLog is set and
' come back as False, 0 or 999999. J_CheckPresence is the one exception: it throws DriverException
' when setting timeouts fails.
Imports ASCOM.Utilities

Public Class Config
    ''' <summary>
    ''' Probes for the device by sending FSDEVTYPE and returns True only when the first ten reply
    ''' characters equal "FSJSFOK   ". On success it also queries FSVERSION and stores a formatted
    ''' string in Focuser.m_DriverInfo, so that field is refreshed only by a successful probe.
    ''' </summary>
    Public Shared Function J_CheckPresence() As Boolean
        Focuser.USB_WRITE_DATA_STRING("FSDEVTYPE " + vbCr)

        ' The read timeout is raised to 2000 ms after the command is written and before the reply
        ' is read, giving the device two seconds to answer. In D2XX FT_SetTimeouts the arguments
        ' are read and write timeouts in milliseconds.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(D2XX_Unit_NET.FT_Handle, 2000, 0)
        If (D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK) Then
            Throw New DriverException("FT_SetTimeouts failed in DeviceConnect")
        End If

        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        ' Cutting the reply to ten characters drops a trailing carriage return or extra bytes, so
        ' the exact comparison below can match.
        StringaF = Left(StringaF, 10)

        ' Both timeouts go back to 0 before the reply is judged, so the FSVERSION read and every
        ' other function here run with zero timeouts.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(D2XX_Unit_NET.FT_Handle, 0, 0)
        If (D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK) Then
            Throw New DriverException("FT_SetTimeouts failed in DeviceConnect")
        End If

        If StringaF = "FSJSFOK   " Then
            Focuser.USB_WRITE_DATA_STRING("FSVERSION " + vbCr)
            StringaF = Focuser.USB_READ_DATA_STRING()
            StringaF = Left(StringaF, 10)
            ' Reads fixed character positions: 4, then 5–6, then 7–8, then 9. For example, a reply
            ' "ABC1020304" gives "ver. 1.02.03 build 4". On a short reply Mid returns short or
            ' empty pieces instead of throwing.
            Focuser.m_DriverInfo = "ver. " + Mid(StringaF, 4, 1) + "." + Mid(StringaF, 5, 2) + "." + Mid(StringaF, 7, 2) + " build " + Mid(StringaF, 9, 1)

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns 0 for an error reply, for text that won't parse, and for results outside the open
    ''' range -50 to 50, so callers cannot tell a reading of exactly 0 from a failure.
    ''' </summary>
    Public Shared Function J_get_Probe_Temperature() As Double
        Focuser.USB_WRITE_DATA_STRING("FTP       " + vbCr)
        Dim Stringa3 As String = Focuser.USB_READ_DATA_STRING()
        If Left(Stringa3, 1) = "E" Then
            Return 0
        End If
        Dim Temp As Double
        Try
            ' Takes the four characters starting at position 4. For example, "2931" gives (2931 -
            ' 2731.5) / 10 = 19.95. If CDbl meets non-numeric text it throws, and the Catch below
            ' turns that into 0.
            Temp = (CDbl(Mid(Stringa3, 4, 4)) - 2731.5) / 10
            ' Both bounds are exclusive, so a result of exactly -50 or 50 falls to the invalid
            ' branch.
            If Temp > -50 And Temp < 50 Then
                Return Temp
            Else
                If Focuser.m_EnableLog Then
                    Focuser.log.LogMessage("J_get_Probe_Temperature", "Invalid value " + Stringa3)
                End If
                Return 0
            End If
        Catch ex As Exception
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_get_Probe_Temperature", "Exception " + ex.Message)
            End If
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Parses reply characters 4 through 10 as the position, so "0012345" gives 12345. An "E" reply
    ''' or a parse failure returns 999999, which callers must treat as failure rather than as a
    ''' position.
    ''' </summary>
    Public Shared Function J_get_Absolute_Position() As Integer
        Focuser.USB_WRITE_DATA_STRING("FSP       " + vbCr)
        Dim Stringa3 As String = Focuser.USB_READ_DATA_STRING()
        If Left(Stringa3, 1) = "E" Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_get_Absolute_Position", "Invalid value " + Stringa3)
            End If
            Return 999999
        End If

        Try
            Return CInt(Mid(Stringa3, 4, 7))

        Catch ex As Exception
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_get_Absolute_Position", "Exception " + ex.Message)
            End If
            Return 999999
        End Try
    End Function

    ''' <summary>
    ''' Sends FSW with the new value and succeeds only when the device echoes the same number back
    ''' in its reply.
    ''' </summary>
    Public Shared Function J_set_Absolute_Position(ByVal Absolute_Position As Integer) As Boolean
        ' Values outside 0 to 65535 are rejected before any USB traffic.
        If Absolute_Position < 0 Or Absolute_Position > 65535 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Absolute_Position", "Invalid value " + Absolute_Position.ToString)
            End If
            Return False
        End If

        ' For example, 1234 builds "FSW1234" (7 characters), which the loop pads to "FSW1234   ".
        Dim StringaX As String = "FSW" + Absolute_Position.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)

        Dim Stringa3 As String = Focuser.USB_READ_DATA_STRING()
        ' A reply under four characters has nothing at position 4 to parse, so it is rejected
        ' before parsing.
        If Len(Stringa3) < 4 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Absolute_Position", "Empty string received")
            End If
            Return False
        End If
        If Left(Stringa3, 1) = "E" Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Absolute_Position", "Received error string " + Stringa3)
            End If
            Return False
        End If

        ' This parse sits outside any Try, unlike the one in J_get_Absolute_Position, so a
        ' non-numeric reply raises the CInt exception to the caller.
        Dim Echoed_Position As Integer = CInt(Mid(Stringa3, 4, 7))

        If Echoed_Position <> Absolute_Position Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Absolute_Position", "Cannot set Absolute Position " + Stringa3)
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as the device acknowledges with "FMMOVING  ", before the move ends;
    ''' completion shows up through J_Is_Moving. Position is not range-checked here.
    ''' </summary>
    Public Shared Function J_Move_To_Absolute(ByVal Position As Integer) As Boolean

        Dim StringaX As String = "FMA" + Position.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaF = Left(StringaF, 10)
        If StringaF = "FMMOVING  " Then
            Return True
        Else
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_Move_To_Absolute", "Ack failed " + StringaF)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' "FMHALTMOVE" is already ten characters, so no padding is needed; success requires the exact
    ''' reply "FMSTOPPED ".
    ''' </summary>
    Public Shared Function J_Halt() As Boolean
        Focuser.USB_WRITE_DATA_STRING("FMHALTMOVE" + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaF = Left(StringaF, 10)
        If StringaF = "FMSTOPPED " Then
            Return True
        Else
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_Halt", "Ack failed " + StringaF)
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' Starts the FMZ zero search and, like J_Move_To_Absolute, returns on the "FMMOVING  "
    ''' acknowledgment rather than on completion.
    ''' </summary>
    Public Shared Function J_FindZero() As Boolean

        Focuser.USB_WRITE_DATA_STRING("FMZ       " + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaF = Left(StringaF, 10)
        If StringaF = "FMMOVING  " Then
            Return True
        Else
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_FindZero", "Ack failed " + StringaF)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' A status reply starting with "FSI" or "FSO" counts as moving. Any other reply, including an
    ''' error or an empty string, reads as not moving.
    ''' </summary>
    Public Shared Function J_Is_Moving() As Boolean
        Focuser.USB_WRITE_DATA_STRING("FSSTATUS? " + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        If (Left(StringaF, 3) = "FSI") Or (Left(StringaF, 3) = "FSO") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Profile is 0-based here but sent 1-based. For example, Profile 2 sends "FPWP3     " and
    ''' expects "APWP3     ".
    ''' </summary>
    Public Shared Function J_Save_To_Profile(ByVal Profile As Integer) As Boolean
        If Profile < 0 Or Profile > 7 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_Save_To_Profile", "Value error " + Profile.ToString)
            End If
            Return False
        End If
        Dim StringaX As String = "FPWP" + (Profile + 1).ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        If Left(StringaF, 1) = "E" Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_Savo_To_Profile", "String error " + StringaF)
            End If
            Return False
        End If
        ' Builds the expected acknowledgment as "A" plus the last nine command characters. For a
        ' ten-character command this just swaps the leading F for A.
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then
            Return True
        Else
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_Save_To_Profile", "Ack failed " + StringaF)
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' An out-of-range rate is silently replaced by 1 rather than rejected. For example, Rate 2
    ''' sends "FPWRATE2  " and expects "APWRATE2  ".
    ''' </summary>
    Public Shared Function J_set_Rate(ByVal Rate As Integer) As Boolean
        If Rate < 1 Or Rate > 3 Then Rate = 1
        Dim StringaX As String = "FPWRATE" + Rate.ToString + "  "
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Rate", "Ack failed " + StringaF)
        End If
        Return False

    End Function


    ''' <summary>
    ''' Max_Increment is not range-checked. For example, 500 sends "FPWI500   " and expects "APWI500
    ''' ".
    ''' </summary>
    Public Shared Function J_set_Max_Increment(ByVal Max_Increment As Integer) As Boolean

        Dim StringaX As String = "FPWI" + Max_Increment.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Max_Increment", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same pad-and-acknowledge exchange with the FPWB prefix and no range check. For
    ''' example, 0 sends "FPWB0     ".
    ''' </summary>
    Public Shared Function J_set_Min_Absolute_Position(ByVal Min_Absolute_Position As Integer) As Boolean
        Dim StringaX As String = "FPWB" + Min_Absolute_Position.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Min_Absolute_Position", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same exchange with the FPWE prefix. For example, 60000 sends "FPWE60000 " and
    ''' expects "APWE60000 ".
    ''' </summary>
    Public Shared Function J_set_Max_Absolute_Position(ByVal Max_Absolute_Position As Integer) As Boolean
        Dim StringaX As String = "FPWE" + Max_Absolute_Position.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Max_Absolute_Position", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' The flag selects one of two fixed ten-character commands, FPWZY or FPWZN, each padded with
    ''' spaces; the expected acknowledgment is APWZY or APWZN.
    ''' </summary>
    Public Shared Function J_set_Has_Zero_Switch(ByVal Has_Zero_Switch As Boolean) As Boolean
        Dim StringaX As String
        If Has_Zero_Switch Then
            StringaX = "FPWZY     "
        Else
            StringaX = "FPWZN     "
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Has_Zero_Switch", "Ack failed " + StringaF)
        End If
        Return False

    End Function

    ''' <summary>
    ''' full must be 50–100 and hold 10–99, and hold may not exceed full. The command is five
    ''' letters, full as three digits and hold as two. For example, hold on with full 80 and hold 40
    ''' gives "FPWHY08040", and the expected acknowledgment is "APWHY08040".
    ''' </summary>
    Public Shared Function J_set_Torque(ByVal Hold_Torque As Boolean, ByVal full As Integer, ByVal hold As Integer) As Boolean
        If full < 50 Or full > 100 Or hold < 10 Or hold > 99 Or hold > full Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Torque", "Value error: full=" + full.ToString + " hold=" + hold.ToString)
            End If
            Return False
        End If

        Dim StringaX As String
        If Hold_Torque Then
            StringaX = "FPWHY"
        Else
            StringaX = "FPWHN"
        End If
        StringaX = String.Concat(StringaX, full.ToString("000"))
        StringaX = String.Concat(StringaX, hold.ToString("00"))
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)

        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Torque", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Works like J_set_Has_Zero_Switch, with the fixed commands FPWDY and FPWDN.
    ''' </summary>
    Public Shared Function J_set_Inverted(ByVal Inverted As Boolean) As Boolean
        Dim StringaX As String
        If Inverted Then
            StringaX = "FPWDY     "
        Else
            StringaX = "FPWDN     "
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Inverted", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike J_set_Rate, an out-of-range rate is rejected here, not clamped, and Value must be 1
    ''' to 1000. For example, Rate 3 with Value 250 sends "FPWS3250  ".
    ''' </summary>
    Public Shared Function J_set_Rate_Speed(ByVal Rate As Integer, ByVal Value As Integer) As Boolean
        If Value < 1 Or Value > 1000 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Rate_Speed", "Value error " + Value.ToString)
            End If
            Return False
        End If

        If Rate < 1 Or Rate > 3 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Rate_Speed", "Rate error " + Rate.ToString)
            End If
            Return False
        End If

        Dim StringaX As String = "FPWS" + Rate.ToString + Value.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Rate_Speed", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Negative values are allowed and keep their sign in the command. For example, -25 sends
    ''' "FPWU-25   " and expects "APWU-25   ".
    ''' </summary>
    Public Shared Function J_set_MicronPerSteps(ByVal Value As Integer) As Boolean
        If Value < -100 Or Value > 100 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_MicronPerSteps", "Value error " + Value.ToString)
            End If
            Return False
        End If
        Dim StringaX As String = "FPWU" + Value.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_MicronPerSteps", "Ack failed " + StringaF)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only 1 to 4 is accepted. For example, 2 sends "FPWQ2     ".
    ''' </summary>
    Public Shared Function J_set_Microstepping(ByVal Value As Integer) As Boolean
        If Value < 1 Or Value > 4 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Microstepping", "Value error " + Value.ToString)
            End If
            Return False
        End If
        Dim StringaX As String = "FPWQ" + Value.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Microstepping", "Ack failed " + StringaF)

        End If
        Return False
    End Function
    ''' <summary>
    ''' The value is sent in hundredths: 1.25 becomes 125 and sends "FTW125    ". CInt rounds halves
    ''' to even, so 0.125 becomes 12. The limits ±100 give "FTW10000  " and "FTW-10000 ".
    ''' </summary>
    Public Shared Function J_set_Temperature_Compensation(ByVal Value As Double) As Boolean
        If Value < -100 Or Value > 100 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Temperature_Compensation", "Value error " + Value.ToString)
            End If
            Return False
        End If
        Dim Hundredths As Integer = CInt(100 * Value)
        Dim StringaX As String = "FTW" + Hundredths.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Temperature_Compensation", "Ack failed " + StringaF)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Accepts -1000 to 1000. The widest value, -1000, gives "FBBW-1000 ", which is exactly ten
    ''' characters, so no padding is added.
    ''' </summary>
    Public Shared Function J_set_Backlash(ByVal Backlash As Integer) As Boolean
        If Backlash < -1000 Or Backlash > 1000 Then
            If Focuser.m_EnableLog Then
                Focuser.log.LogMessage("J_set_Backlash", "Value error " + Backlash.ToString)
            End If
            Return False
        End If
        Dim StringaX As String = "FBBW" + Backlash.ToString
        If Len(StringaX) < 10 Then
            Do
                StringaX = StringaX + " "
            Loop Until Len(StringaX) >= 10
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Backlash", "Ack failed " + StringaF)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Chooses between the fixed commands FBMWE and FBMWN, and the expected acknowledgment is ABMWE
    ''' or ABMWN.
    ''' </summary>
    Public Shared Function J_set_Enhanced_Backlash_Mode(ByVal Enhanced_Backlash_Mode As Boolean) As Boolean
        Dim StringaX As String
        If Enhanced_Backlash_Mode Then
            StringaX = "FBMWE     "
        Else
            StringaX = "FBMWN     "
        End If
        Focuser.USB_WRITE_DATA_STRING(StringaX + vbCr)
        Dim StringaF As String = Focuser.USB_READ_DATA_STRING()
        StringaX = "A" + Right(StringaX, 9)
        StringaF = Left(StringaF, 10)
        If StringaX = StringaF Then Return True
        If Focuser.m_EnableLog Then
            Focuser.log.LogMessage("J_set_Enhanced_Backlash_Mode", "Ack failed " + StringaF)
        End If
        Return False

    End Function

End Class
