Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' User settings of SyraLia: the ribbon's minimised state and the main window's position.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property IsRibbonMinimized() As Boolean
            Get
                Return CType(Me("IsRibbonMinimized"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsRibbonMinimized") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0, 0, 0")> _
        Public Property FormPosition() As Global.System.Drawing.Rectangle
            Get
                Return CType(Me("FormPosition"), Global.System.Drawing.Rectangle)
            End Get
            Set(ByVal value As Global.System.Drawing.Rectangle)
                Me("FormPosition") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SyraLia.My.MySettings
            Get
                Return Global.SyraLia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
