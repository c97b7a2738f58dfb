<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens Form1 as the program does, with the stored settings at their defaults.
''' </summary>
Public Module Gui

    Public Function OpenForm() As Form1
        ValsaRa.My.MySettings.Default.SettingL = 0
        ValsaRa.My.MySettings.Default.ScaleGraph = 0
        ValsaRa.My.MySettings.Default.DirectionGraphStatic = 0
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function
End Module
