Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        ' Saves the settings when the application shuts down while SaveMySettingsOnExit is on.
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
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

        ' Mono's settings provider writes a setting that has not been set as an empty string,
        ' default values included, so each value is set to itself before saving.
        Public Overrides Sub Save()
            For Each value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
            MyBase.Save()
        End Sub

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SettingsFile() As String
            Get
                Return CType(Me("SettingsFile"), String)
            End Get
            Set(ByVal value As String)
                Me("SettingsFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("{0},at {1}, is not responding to our ping.")> _
        Public Property OfflineMessage() As String
            Get
                Return CType(Me("OfflineMessage"), String)
            End Get
            Set(ByVal value As String)
                Me("OfflineMessage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("{0},at {1}, has started to respond to our ping.")> _
        Public Property OnlineMessage() As String
            Get
                Return CType(Me("OnlineMessage"), String)
            End Get
            Set(ByVal value As String)
                Me("OnlineMessage") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.ServerWatch.My.MySettings
            Get
                Return Global.ServerWatch.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
