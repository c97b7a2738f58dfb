Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Private Shared addedHandler As Boolean

        Private Shared Sub AutoSaveSettings(sender As Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                    addedHandler = True
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property SettingL() As Integer
            Get
                Return CType(Me("SettingL"), Integer)
            End Get
            Set(value As Integer)
                Me("SettingL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ScaleGraph() As Double
            Get
                Return CType(Me("ScaleGraph"), Double)
            End Get
            Set(value As Double)
                Me("ScaleGraph") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property DirectionGraphStatic() As Integer
            Get
                Return CType(Me("DirectionGraphStatic"), Integer)
            End Get
            Set(value As Integer)
                Me("DirectionGraphStatic") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.ValsaRa.My.MySettings
            Get
                Return Global.ValsaRa.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
