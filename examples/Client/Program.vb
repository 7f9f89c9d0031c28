' Example client: plays the host's part, as an ASCOM client program would. It creates one focuser
' driver, then reads lines such as "Connected True", "Move 1500" or "Position" from standard
' input, calls that member of the driver with the argument if there is one, and prints what it
' returns or the error it raises. At the end of input it disposes the driver.

Imports System.Reflection

Module Program

    Sub Main()
        Dim driver As New ASCOM.BravaRo.Focuser()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Dim words() As String = line.Trim().Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then
                Dim args() As Object = If(words.Length > 1, New Object() {words(1)}, New Object() {})
                Dim kind As CallType = CallType.Method
                If driver.GetType().GetProperty(words(0), BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance) IsNot Nothing Then
                    kind = If(args.Length > 0, CallType.Let, CallType.Get)
                End If
                Try
                    Dim result As Object = CallByName(driver, words(0), kind, args)
                    If result IsNot Nothing Then Console.WriteLine(result)
                Catch ex As Exception
                    While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                        ex = ex.InnerException
                    End While
                    Console.WriteLine(ex.GetType().Name + ": " + ex.Message)
                End Try
            End If
            line = Console.ReadLine()
        End While
        driver.Dispose()
    End Sub

End Module
