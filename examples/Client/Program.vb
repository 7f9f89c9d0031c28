' Example client: plays the host's part, as an ASCOM client program would. It creates one focuser
' driver, then reads lines such as "Connected True", "Move 1500" or "Position" from standard
' input, calls that member of the driver with the arguments if there are any, and prints what it
' returns or the error it raises, also an error raised in the setup dialog's event handlers, as a
' Windows Forms host would show it. At the end of input it disposes the driver.

Imports System.Reflection

Module Program

    Sub Main()
        Dim driver As New ASCOM.BravaRo.Focuser()
        AddHandler System.Windows.Forms.Application.ThreadException,
            Sub(sender As Object, e As System.Threading.ThreadExceptionEventArgs) Console.WriteLine(e.Exception.GetType().Name + ": " + e.Exception.Message)
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Dim words() As String = line.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then
                Dim args() As Object = words.Skip(1).ToArray()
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
