Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts from an empty profile in a folder of its own, the adapter plugged in, the
''' controller on and idle, and the driver's shared state cleared; it ends disconnected.
''' </summary>
Public MustInherit Class DriverTest
    Implements IDisposable

    Protected Driver As Focuser

    Protected Sub New()
        Profile.Folder = Path.Combine(Path.GetTempPath(), "BravaRoTests", Guid.NewGuid().ToString())
        D2XX_Unit_NET.Plugged = True
        D2XX_Unit_NET.Powered = True
        D2XX_Unit_NET.SilentAdapters = 0
        D2XX_Unit_NET.ProbeReading = 2931
        D2XX_Unit_NET.Commands.Clear()
        Focuser.b_USB_busy = False
        Focuser.m_CurrentProfile = 1
        Focuser.m_EnableLog = False
        Focuser.m_TemperatureCompensation = False
        Focuser.m_SetInitialPosition = False
        Focuser.m_DriverInfo = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        D2XX_Unit_NET.Plugged = True
        D2XX_Unit_NET.Powered = True
        If Focuser.m_connected Then Focuser.DeviceDisconnect()
    End Sub

    ''' <summary>Creates the driver, as a client program does, after the test has set the profile.</summary>
    Protected Function NewDriver() As Focuser
        Driver = New Focuser()
        Return Driver
    End Function

    Protected Function Connected() As Focuser
        NewDriver().Connected = True
        Return Driver
    End Function

    Protected Shared Sub WriteSetting(ByVal name As String, ByVal value As String, Optional ByVal profileNumber As Integer = 1)
        Using P As New Profile() With {.DeviceType = "Focuser"}
            P.WriteValue(Focuser.driverID, name, value, If(name = "Device Serial Number", "", "Profile " & profileNumber))
        End Using
    End Sub

    Protected Shared Function ReadSetting(ByVal name As String, Optional ByVal subKey As String = "Profile 1") As String
        Using P As New Profile() With {.DeviceType = "Focuser"}
            Return P.GetValue(Focuser.driverID, name, subKey, "")
        End Using
    End Function

    Protected Shared ReadOnly Property Commands As List(Of String)
        Get
            Return D2XX_Unit_NET.Commands
        End Get
    End Property

    Protected Sub WaitWhileMoving()
        While Driver.IsMoving
        End While
    End Sub

    ''' <summary>
    ''' Opens the driver's setup dialog; once the form shows, act gets it and ends it with OK or
    ''' Cancel. What act throws is thrown here, after the dialog has closed.
    ''' </summary>
    Protected Sub WithSetupDialog(ByVal act As Action(Of SetupDialogForm))
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim form As SetupDialogForm = CType(Application.OpenForms("SetupDialogForm"), SetupDialogForm)
                                   Try
                                       act(form)
                                   Catch ex As Exception
                                       failure = ex
                                       form.Close()
                                   End Try
                               End Sub
        timer.Start()
        Driver.SetupDialog()
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception("In the setup dialog: " & failure.Message, failure)
    End Sub

    Protected Shared Function Field(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Raises a control's own Click or Leave, as the user's click or moving on does.</summary>
    Protected Shared Sub Raise(ByVal control As Control, ByVal eventName As String)
        Try
            GetType(Control).GetMethod("On" & eventName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

End Class
