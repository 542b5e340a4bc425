Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings (StockManager.exe.config): FTP_FingerPrint is the SFTP server's host key.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("ssh-ed25519 255 1gx2w8Rtv3wCgi7Jh8myf/KVd72cRQbow03UP8P095Q=")>
        Public ReadOnly Property FTP_FingerPrint() As String
            Get
                Return CType(Me("FTP_FingerPrint"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.StockManager.My.MySettings
            Get
                Return Global.StockManager.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
