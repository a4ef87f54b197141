Namespace My

    ''' <summary>
    ''' User settings. comm is the port chosen in cmbCom, kept between runs.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean

        ' Saves on shutdown when My.Application.SaveMySettingsOnExit is set.
        Private Shared Sub AutoSaveSettings(sender As Object, e As EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                SyncLock defaultInstance
                    If Not addedHandler Then
                        AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                        addedHandler = True
                    End If
                End SyncLock
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property comm() As String
            Get
                Return CType(Me("comm"), String)
            End Get
            Set(value As String)
                Me("comm") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.DPM60_win.My.MySettings
            Get
                Return Global.DPM60_win.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
