' Runs the device stand-in from stubs/ on a loopback address of its own and keeps what it prints.
Public Class Device
    Implements IDisposable

    Private Shared lastHost As Integer = 0
    Public ReadOnly Address As String
    ' The address less its last part, "127.0.1." for 127.0.1.5.
    Public ReadOnly Network As String
    Private ReadOnly stub As New Process()
    Private ReadOnly lines As New List(Of String)

    Public Sub New(ByVal ParamArray args() As String)
        lastHost += 1
        Network = "127.0.1."
        Address = Network & lastHost
        Dim exe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Device).Assembly.Location), "DeviceStub.exe")
        stub.StartInfo = New ProcessStartInfo("mono", """" & exe & """ --address " & Address & " " & String.Join(" ", args))
        stub.StartInfo.UseShellExecute = False
        stub.StartInfo.RedirectStandardOutput = True
        AddHandler stub.OutputDataReceived, Sub(sender, e)
                                                If e.Data IsNot Nothing Then
                                                    SyncLock lines
                                                        lines.Add(e.Data)
                                                    End SyncLock
                                                End If
                                            End Sub
        stub.Start()
        stub.BeginOutputReadLine()
        Try
            WaitFor("listening")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ' Everything the stand-in has printed so far, a line each.
    Public Function Log() As String
        SyncLock lines
            Return String.Join(vbLf, lines)
        End SyncLock
    End Function

    ' Keeps the forms running until the stand-in prints a line with the text, 10 seconds at most.
    Public Sub WaitFor(ByVal text As String)
        Dim start As DateTime = Now
        While Not Log().Contains(text)
            Assert.True((Now - start).TotalSeconds < 10, "the device stand-in never printed " & text & ":" & vbLf & Log())
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not stub.HasExited Then stub.Kill()
        stub.WaitForExit()
    End Sub
End Class
