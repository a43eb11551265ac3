''' <summary>
''' Stand-in for Windows' serial events under Mono, compiled into the program only when it is built
''' off Windows: Mono's SerialPort never raises DataReceived, so from Load on this raises it on a
''' background thread whenever bytes wait on the open port, as Windows does.
''' </summary>
Partial Class Form1
    Private Sub Raise_DataReceived_under_Mono(sender As Object, e As EventArgs) Handles Me.Load
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim received As Object = Activator.CreateInstance(GetType(IO.Ports.SerialDataReceivedEventArgs), flags, Nothing, New Object() {IO.Ports.SerialData.Chars}, Nothing)
        Dim raise As Reflection.MethodInfo = GetType(IO.Ports.SerialPort).GetMethod("OnDataReceived", flags, Nothing, {GetType(IO.Ports.SerialDataReceivedEventArgs)}, Nothing)
        Dim port As IO.Ports.SerialPort = SerialPort
        Dim watcher As New Threading.Thread(
            Sub()
                Do Until IsDisposed
                    Try
                        If port.IsOpen AndAlso port.BytesToRead > 0 Then
                            raise.Invoke(port, {received})
                            Continue Do
                        End If
                    Catch ex As Exception
                        ' The port closed while it was looked at: wait until it opens again.
                    End Try
                    Threading.Thread.Sleep(10)
                Loop
            End Sub) With {.IsBackground = True}
        watcher.Start()
    End Sub
End Class
