' Stand-in for the ASCOM Platform's exceptions, DeviceIdAttribute and SettingsProvider, which no
' package registry serves. On Windows the ASCOM Platform takes its place.

Namespace ASCOM

    ''' <summary>
    ''' Unlike the ASCOM Platform's DriverException, which also carries an error number, this one
    ''' and every exception built on it here hold only a message.
    ''' </summary>
    Public Class DriverException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class NotConnectedException
        Inherits DriverException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ValueNotSetException
        Inherits DriverException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class InvalidValueException
        Inherits DriverException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class NotImplementedException
        Inherits DriverException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class MethodNotImplementedException
        Inherits NotImplementedException
        Public Sub New(ByVal method As String)
            MyBase.New(method + " is not implemented")
        End Sub
    End Class

    Public Class PropertyNotImplementedException
        Inherits NotImplementedException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Names the driver whose profile holds a settings class's values.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)> Public Class DeviceIdAttribute
        Inherits Attribute
        Public ReadOnly DeviceId As String
        Public Sub New(ByVal deviceId As String)
            Me.DeviceId = deviceId
        End Sub
    End Class

    ''' <summary>
    ''' Keeps a settings class's values in the ASCOM profile, under the driver that the class's
    ''' DeviceIdAttribute names.
    ''' </summary>
    Public Class SettingsProvider
        Inherits System.Configuration.SettingsProvider

        Public Overrides Property ApplicationName As String = "ASCOM"

        ''' <summary>Mono's settings classes initialize their provider without a name.</summary>
        Public Overrides Sub Initialize(ByVal name As String, ByVal config As System.Collections.Specialized.NameValueCollection)
            MyBase.Initialize(If(String.IsNullOrEmpty(name), "ASCOM.SettingsProvider", name), config)
        End Sub

        Private Shared Function DeviceId(ByVal context As System.Configuration.SettingsContext) As String
            Dim settingsType As Type = CType(context("SettingsClassType"), Type)
            Return CType(Attribute.GetCustomAttribute(settingsType, GetType(DeviceIdAttribute)), DeviceIdAttribute).DeviceId
        End Function

        Public Overrides Function GetPropertyValues(ByVal context As System.Configuration.SettingsContext, ByVal collection As System.Configuration.SettingsPropertyCollection) As System.Configuration.SettingsPropertyValueCollection
            Dim id As String = DeviceId(context)
            Dim values As New System.Configuration.SettingsPropertyValueCollection()
            Using P As New Utilities.Profile() With {.DeviceType = id.Substring(id.LastIndexOf("."c) + 1)}
                For Each setting As System.Configuration.SettingsProperty In collection
                    Dim value As New System.Configuration.SettingsPropertyValue(setting)
                    value.SerializedValue = P.GetValue(id, setting.Name, "", CStr(setting.DefaultValue))
                    value.IsDirty = False
                    values.Add(value)
                Next
            End Using
            Return values
        End Function

        Public Overrides Sub SetPropertyValues(ByVal context As System.Configuration.SettingsContext, ByVal collection As System.Configuration.SettingsPropertyValueCollection)
            Dim id As String = DeviceId(context)
            Using P As New Utilities.Profile() With {.DeviceType = id.Substring(id.LastIndexOf("."c) + 1)}
                For Each value As System.Configuration.SettingsPropertyValue In collection
                    P.WriteValue(id, value.Name, CStr(value.SerializedValue))
                Next
            End Using
        End Sub
    End Class

End Namespace
