' Stand-in for the ASCOM Platform's ASCOM.Utilities (Profile, TraceLogger), which no package
' registry serves. On Windows the ASCOM Platform takes its place.

Imports System.IO

Namespace ASCOM.Utilities

    ''' <summary>
    ''' The ASCOM profile: values stored by device type, driver id, subkey and name, kept in one
    ''' plain file so that what one run writes the next run reads.
    ''' </summary>
    Public Class Profile
        Implements IDisposable

        ''' <summary>The folder of the profile file; a test can point it at a folder of its own.</summary>
        Public Shared Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ASCOM")

        Public Property DeviceType As String = ""

        Private Shared ReadOnly Property FileName As String
            Get
                Return Path.Combine(Folder, "Profile.txt")
            End Get
        End Property

        Private Function Key(ByVal DriverID As String, ByVal Name As String, ByVal SubKey As String) As String
            Return DeviceType + "\" + DriverID + "\" + SubKey + "\" + Name
        End Function

        Private Shared Function Load() As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            If File.Exists(FileName) Then
                For Each line As String In File.ReadAllLines(FileName)
                    Dim tab As Integer = line.IndexOf(vbTab)
                    values(line.Substring(0, tab)) = line.Substring(tab + 1)
                Next
            End If
            Return values
        End Function

        Private Shared Sub Store(ByVal values As Dictionary(Of String, String))
            Directory.CreateDirectory(Folder)
            File.WriteAllLines(FileName, values.Select(Function(v) v.Key + vbTab + v.Value))
        End Sub

        Public Sub Register(ByVal DriverID As String, ByVal DescriptiveName As String)
            WriteValue(DriverID, "", DescriptiveName)
        End Sub

        Public Sub Unregister(ByVal DriverID As String)
            Dim values As Dictionary(Of String, String) = Load()
            Dim prefix As String = DeviceType + "\" + DriverID + "\"
            For Each k As String In values.Keys.Where(Function(n) n.StartsWith(prefix)).ToList()
                values.Remove(k)
            Next
            Store(values)
        End Sub

        Public Function GetValue(ByVal DriverID As String, ByVal Name As String) As String
            Return GetValue(DriverID, Name, "", "")
        End Function

        Public Function GetValue(ByVal DriverID As String, ByVal Name As String, ByVal SubKey As String, ByVal DefaultValue As String) As String
            Dim value As String = Nothing
            If Load().TryGetValue(Key(DriverID, Name, SubKey), value) Then Return value
            Return DefaultValue
        End Function

        Public Sub WriteValue(ByVal DriverID As String, ByVal Name As String, ByVal Value As String)
            WriteValue(DriverID, Name, Value, "")
        End Sub

        Public Sub WriteValue(ByVal DriverID As String, ByVal Name As String, ByVal Value As String, ByVal SubKey As String)
            Dim values As Dictionary(Of String, String) = Load()
            values(Key(DriverID, Name, SubKey)) = Value
            Store(values)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Appends time-stamped lines to a log file under the user's Documents/ASCOM folder while
    ''' Enabled.
    ''' </summary>
    Public Class TraceLogger
        Implements IDisposable

        Public Property Enabled As Boolean
        Public ReadOnly Property LogFileName As String

        Public Sub New(ByVal LogFileName As String, ByVal LogFileType As String)
            If String.IsNullOrEmpty(LogFileName) Then LogFileName = LogFileType + " " + Date.Now.ToString("yyyyMMdd-HHmmss") + ".txt"
            Me.LogFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ASCOM", LogFileName)
        End Sub

        Public Sub LogMessage(ByVal Identifier As String, ByVal Message As String)
            If Not Enabled Then Return
            Directory.CreateDirectory(Path.GetDirectoryName(LogFileName))
            File.AppendAllText(LogFileName, Date.Now.ToString("HH:mm:ss.fff") + " " + Identifier + " " + Message + Environment.NewLine)
        End Sub

        ''' <summary>Each line opens and closes the file, so nothing stays open to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
