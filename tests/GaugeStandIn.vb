''' <summary>
''' Starts the gauge stand-in on its own port in the program's working folder.
''' </summary>
Public Class GaugeStandIn
    Implements IDisposable

    Private ReadOnly _process As Process

    Public Sub New(ParamArray args As String())
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gauge.exe")
        Dim start As New ProcessStartInfo("mono", """" & exe & """ --port COM7 --folder """ & Environment.CurrentDirectory & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        _process = Process.Start(start)
        _process.StandardOutput.ReadLine()
    End Sub

    ''' <summary>Presses the gauge's Print key while it shows this reading.</summary>
    Public Sub PressPrint(reading As String)
        _process.StandardInput.WriteLine(reading)
        _process.StandardInput.Flush()
    End Sub

    ''' <summary>Makes the gauge fall silent, as one that hangs or whose cable is pulled, or speak again.</summary>
    Public Sub Pause(Optional silent As Boolean = True)
        Process.Start("kill", If(silent, "-STOP ", "-CONT ") & _process.Id).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _process.Kill()
        _process.WaitForExit()
        IO.File.Delete(IO.Path.Combine(Environment.CurrentDirectory, "COM7"))
    End Sub
End Class
