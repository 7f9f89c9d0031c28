' Stand-in for the ASCOM Platform's ASCOM.DeviceInterface, which no package registry serves.
' On Windows the ASCOM Platform takes its place.

Namespace ASCOM.DeviceInterface

    ''' <summary>
    ''' The ASCOM Focuser interface, version 2, as the driver implements it.
    ''' </summary>
    Public Interface IFocuserV2
        Sub SetupDialog()
        ReadOnly Property SupportedActions As ArrayList
        Function Action(ByVal ActionName As String, ByVal ActionParameters As String) As String
        Sub CommandBlind(ByVal Command As String, Optional ByVal Raw As Boolean = False)
        Function CommandBool(ByVal Command As String, Optional ByVal Raw As Boolean = False) As Boolean
        Function CommandString(ByVal Command As String, Optional ByVal Raw As Boolean = False) As String
        Property Connected As Boolean
        ReadOnly Property DriverVersion As String
        ReadOnly Property InterfaceVersion As Short
        ReadOnly Property Description As String
        ReadOnly Property DriverInfo As String
        ReadOnly Property Name As String
        ReadOnly Property Absolute As Boolean
        Sub Dispose()
        Sub Halt()
        ReadOnly Property IsMoving As Boolean
        Property Link As Boolean
        ReadOnly Property MaxIncrement As Integer
        ReadOnly Property MaxStep As Integer
        Sub Move(ByVal Position As Integer)
        ReadOnly Property Position As Integer
        ReadOnly Property StepSize As Double
        Property TempComp As Boolean
        ReadOnly Property TempCompAvailable As Boolean
        ReadOnly Property Temperature As Double
    End Interface

End Namespace
