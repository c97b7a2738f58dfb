' Stand-in for the DFS-series force gauge, which is a device that can't be attached here. It plays
' the gauge on a pseudo-terminal linked as a COM port (./COM3 unless told otherwise), answering the
' requests that the program sends, at its own steady pace. Everything it reports comes from its
' command line:
'   --port COM3 --folder . --id "DFS-500 500N 12345678 1.00" --unit N
'   --tests 150,-80        peak of each test started by "r", in turn; negative is compression
'   --memory "T 12.5,C 8.25"  the readings stored in its memory
' A number on its standard input presses its Print key with that reading (negative: compression).
Module Gauge
    <DllImport("libc", SetLastError:=True)> Private Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function read(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function write(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function tcgetattr(fd As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Function tcsetattr(fd As Integer, action As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Sub cfmakeraw(termios As Byte())
    End Sub
    <DllImport("libc")> Private Function symlink(target As String, link As String) As Integer
    End Function

    Private Const ReadWrite As Integer = 2, NoControllingTerminal As Integer = &H100
    ' The gauge reports at most twenty times a second: a request that comes sooner waits for its turn,
    ' and requests that come while one waits are dropped.
    Private ReadOnly Pace As TimeSpan = TimeSpan.FromMilliseconds(50)
    ' A test's force rises to its peak in this time and falls back to 0 in the same time again.
    Private Const RiseSeconds As Double = 1.5

    Private _master As Integer
    Private ReadOnly _lock As New Object
    Private _options As New Dictionary(Of String, String)
    Private _tests As Double()
    Private _testCount As Integer
    Private _peak As Double
    Private _started As Date = Date.MinValue
    Private _lastAnswer As Date = Date.MinValue
    Private _waiting As Char

    Sub Main(args As String())
        For i As Integer = 0 To args.Length - 2 Step 2
            _options(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        _tests = Array.ConvertAll(GetOption("tests", "100").Split(","c), Function(t) Double.Parse(t, Globalization.CultureInfo.InvariantCulture))

        _master = posix_openpt(ReadWrite Or NoControllingTerminal)
        grantpt(_master)
        unlockpt(_master)
        Dim slavePath As String = Marshal.PtrToStringAnsi(ptsname(_master))
        ' Holding the slave side open keeps the master readable while the program has not opened it.
        Dim slave As Integer = open(slavePath, ReadWrite Or NoControllingTerminal)
        Dim termios(255) As Byte
        tcgetattr(slave, termios)
        cfmakeraw(termios)
        tcsetattr(slave, 0, termios)

        Dim keys As New Thread(AddressOf PrintKey) With {.IsBackground = True}
        keys.Start()
        Dim answering As New Thread(AddressOf AnswerInTurn) With {.IsBackground = True}
        answering.Start()
        ' The first answers must come as fast as a gauge's, so their code is made ready before the port opens.
        For Each request As Char In "!vpc"
            Reply(request)
        Next
        Answer("!"c)
        Dim warmUp(255) As Byte
        read(slave, warmUp, New IntPtr(warmUp.Length))
        _lastAnswer = Date.MinValue

        Dim link As String = Path.Combine(GetOption("folder", "."), GetOption("port", "COM3"))
        File.Delete(link)
        symlink(slavePath, link)
        Console.WriteLine("gauge on " & link & " -> " & slavePath)

        Try
            Dim buffer(255) As Byte
            Do
                Dim count As Integer = read(_master, buffer, New IntPtr(buffer.Length)).ToInt32()
                If count <= 0 Then
                    Thread.Sleep(20)
                    Continue Do
                End If
                For i As Integer = 0 To count - 1
                    Answer(ChrW(buffer(i)))
                Next
            Loop
        Finally
            File.Delete(link)
        End Try
    End Sub

    Private Function GetOption(name As String, fallback As String) As String
        Return If(_options.ContainsKey(name), _options(name), fallback)
    End Function

    Private Function Fixed(value As Double, format As String) As String
        Return value.ToString(format, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Unit() As String
        Return GetOption("unit", "N")
    End Function

    ' The force of the running test now, and the largest magnitude it has reached.
    Private Function Force(ByRef reached As Double) As Double
        If _started = Date.MinValue Then Return 0
        Dim seconds As Double = (Date.Now - _started).TotalSeconds
        reached = _peak * Math.Min(1, seconds / RiseSeconds)
        If seconds < RiseSeconds Then Return reached
        Return _peak * Math.Max(0, 2 - seconds / RiseSeconds)
    End Function

    Private Sub Answer(request As Char)
        Select Case request
            Case "r"c
                _peak = _tests(_testCount Mod _tests.Length)
                _testCount += 1
                _started = Date.Now
            Case "d"c
                Dim number As Integer
                For Each reading As String In GetOption("memory", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim fields As String() = reading.Trim().Split(" "c)
                    number += 1
                    Send(number & " " & If(fields(0) = "C", "Compression", "Tension") & " Peak " & fields(1) & " " & Unit() & vbLf)
                Next
                ' The end carries no line end: the program ends the download on the read that fails.
                Send("END")
            Case "!"c, "v"c, "p"c, "c"c
                SyncLock _lock
                    If _waiting = ChrW(0) Then _waiting = request
                End SyncLock
        End Select
    End Sub

    Private Sub AnswerInTurn()
        Do
            Thread.Sleep(2)
            SyncLock _lock
                If _waiting <> ChrW(0) AndAlso Date.Now - _lastAnswer >= Pace Then
                    _lastAnswer = Date.Now
                    Send(Reply(_waiting))
                    _waiting = ChrW(0)
                End If
            End SyncLock
        Loop
    End Sub

    Private Function Reply(request As Char) As String
        Dim reached As Double
        Dim value As Double = Force(reached)
        Select Case request
            Case "!"c
                Return GetOption("id", "DFS-500 500N 12345678 1.00") & vbLf
            Case "v"c
                Dim magnitude As String = Fixed(Math.Abs(value), If(Math.Abs(value) < 1000, "000.00", "0000.0"))
                Return If(value < 0, "-", "+") & magnitude & " " & Unit().PadRight(4) & vbLf
            Case "p"c
                Return "Peak T " & Fixed(Math.Max(0, reached), "0.00") & " " & Unit() & vbLf
            Case Else
                Return "Peak C " & Fixed(Math.Max(0, -reached), "0.00") & " " & Unit() & vbLf
        End Select
    End Function

    Private Sub Send(text As String)
        Dim bytes As Byte() = Global.System.Text.Encoding.ASCII.GetBytes(text)
        SyncLock _lock
            write(_master, bytes, New IntPtr(bytes.Length))
        End SyncLock
    End Sub

    ' A number on standard input is a press of the Print key while the gauge shows that reading.
    Private Sub PrintKey()
        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then Return
            Dim value As Double
            If Double.TryParse(line.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then
                Send(Fixed(Math.Abs(value), "0.00") & vbTab & Unit() & vbTab & If(value < 0, "Live Compression", "Live Tension") & vbLf)
            End If
        Loop
    End Sub
End Module
