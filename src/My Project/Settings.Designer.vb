'------------------------------------------------------------------------------
' The user settings that Form1 reads and writes (My.Settings).
'------------------------------------------------------------------------------

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property alwaysontop() As String
            Get
                Return CType(Me("alwaysontop"), String)
            End Get
            Set
                Me("alwaysontop") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property folderopen() As String
            Get
                Return CType(Me("folderopen"), String)
            End Get
            Set
                Me("folderopen") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property forcemp4() As Integer
            Get
                Return CType(Me("forcemp4"), Integer)
            End Get
            Set
                Me("forcemp4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property convertmp4() As Integer
            Get
                Return CType(Me("convertmp4"), Integer)
            End Get
            Set
                Me("convertmp4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property failsafe() As Integer
            Get
                Return CType(Me("failsafe"), Integer)
            End Get
            Set
                Me("failsafe") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property meleftpos() As Integer
            Get
                Return CType(Me("meleftpos"), Integer)
            End Get
            Set
                Me("meleftpos") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property metoppos() As Integer
            Get
                Return CType(Me("metoppos"), Integer)
            End Get
            Set
                Me("metoppos") = Value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.reeldownloader.My.MySettings
            Get
                Return Global.reeldownloader.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
