Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user-scope settings of My Project/Settings.settings, written by hand.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Window position; -1 centres the window.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property WindowX() As Integer
            Get
                Return CType(Me("WindowX"), Integer)
            End Get
            Set(value As Integer)
                Me("WindowX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property WindowY() As Integer
            Get
                Return CType(Me("WindowY"), Integer)
            End Get
            Set(value As Integer)
                Me("WindowY") = value
            End Set
        End Property

        ''' <summary>Auto and panel poll interval in ms (nudAmpUpdateTime takes 0 to 10000).</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("500")>
        Public Property UpdateRate() As Integer
            Get
                Return CType(Me("UpdateRate"), Integer)
            End Get
            Set(value As Integer)
                Me("UpdateRate") = value
            End Set
        End Property

        ''' <summary>The adaptor list entry last opened.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property AmpBoardId() As String
            Get
                Return CType(Me("AmpBoardId"), String)
            End Get
            Set(value As String)
                Me("AmpBoardId") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
