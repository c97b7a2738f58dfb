<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens Form1 as the program does, and answers its dialogs as a person does, by typing into them
''' (xdotool) once they show.
''' </summary>
Public Module Gui

    Public Function OpenForm(Optional language As Integer = 0) As Form1
        ValsaRa.My.MySettings.Default.SettingL = language
        ValsaRa.My.MySettings.Default.ScaleGraph = 0
        ValsaRa.My.MySettings.Default.DirectionGraphStatic = 0
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Once a window with this title shows, types the text into it and presses the key, and again
    ''' while it stays open; the task's result tells whether it showed.
    ''' </summary>
    Public Function Answer(title As String, text As String, Optional key As String = "Return") As Task(Of Boolean)
        Return Task.Run(
            Function()
                Dim until As Date = Date.Now.AddSeconds(30)
                Dim tries As Integer
                Do Until Date.Now > until
                    Dim window As String = Xdotool("search", "--onlyvisible", "--name", "^" & title & "$")
                    If window = "" Then
                        If tries > 0 Then Return True
                    Else
                        Threading.Thread.Sleep(800)
                        Xdotool("windowfocus", window.Split(CChar(vbLf))(0))
                        If text <> "" Then
                            Xdotool("key", "ctrl+a")
                            Xdotool("type", "--delay", "10", text)
                        End If
                        Xdotool("key", key)
                        tries += 1
                    End If
                    Threading.Thread.Sleep(300)
                Loop
                Return tries > 0
            End Function)
    End Function

    ''' <summary>Lets the form run until the dialog's answer is done.</summary>
    Public Sub Finish(answer As Task)
        Do Until answer.IsCompleted
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Function Xdotool(ParamArray args As String()) As String
        Dim start As New ProcessStartInfo("xdotool", String.Join(" ", Array.ConvertAll(args, Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(start)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Lets the form run for a while, as the message loop does.</summary>
    Public Sub Wait(milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Does the action after the given time, from the form's message loop.</summary>
    Public Sub After(milliseconds As Integer, action As Action)
        Dim timer As New Timer With {.Interval = milliseconds}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   action()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The texts of a row of the data table.</summary>
    Public Function Cells(form As Form1, row As Integer) As String()
        Return Array.ConvertAll(form.DataGridView1.Rows(row).Cells.Cast(Of DataGridViewCell).ToArray(), Function(c) CStr(c.Value))
    End Function

    ''' <summary>A file that can't be written, not even by root.</summary>
    Public Const Unwritable As String = "/proc/valsara.txt"

    ''' <summary>Saves through the dialog that the action opens, and tells whether a message box followed.</summary>
    Public Function SaveFails(action As Action) As Boolean
        Dim message As Task(Of Boolean) = Answer(" ", "")
        Dim dialog As Task = Answer("Save", Unwritable)
        action()
        Finish(dialog)
        Return message.Result
    End Function

    Public Function TempFile(name As String) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "valsara-tests")
        IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, name)
        IO.File.Delete(path)
        Return path
    End Function
End Module
