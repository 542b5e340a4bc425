Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The launcher's user settings: kept per user and saved by the code when it changes them.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property upgraded() As Boolean
            Get
                Return CType(Me("upgraded"), Boolean)
            End Get
            Set(value As Boolean)
                Me("upgraded") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property stockspath() As String
            Get
                Return CType(Me("stockspath"), String)
            End Get
            Set(value As String)
                Me("stockspath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property height() As Integer
            Get
                Return CType(Me("height"), Integer)
            End Get
            Set(value As Integer)
                Me("height") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property location() As Global.System.Drawing.Point
            Get
                Return CType(Me("location"), Global.System.Drawing.Point)
            End Get
            Set(value As Global.System.Drawing.Point)
                Me("location") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.smlaunch.My.MySettings
            Get
                Return Global.smlaunch.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
