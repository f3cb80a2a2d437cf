Namespace My

    ' The user-scoped settings that the USBtiny form reads and saves; each is empty until set.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        ' Saves the settings when the application shuts down, as SaveMySettingsOnExit asks.
        Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property hexfilesetting() As String
            Get
                Return CType(Me("hexfilesetting"), String)
            End Get
            Set(value As String)
                Me("hexfilesetting") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property partnamsetting() As String
            Get
                Return CType(Me("partnamsetting"), String)
            End Get
            Set(value As String)
                Me("partnamsetting") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property pathsetting() As String
            Get
                Return CType(Me("pathsetting"), String)
            End Get
            Set(value As String)
                Me("pathsetting") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property comsetting() As String
            Get
                Return CType(Me("comsetting"), String)
            End Get
            Set(value As String)
                Me("comsetting") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.avrdudecaller.My.MySettings
            Get
                Return Global.avrdudecaller.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
