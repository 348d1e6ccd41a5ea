Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The settings that MainForm restores at load; they are saved on exit (SaveMySettingsOnExit).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Created once, when the class is first used, and wrapped by SettingsBase.Synchronized so
        ''' that reads and writes of its values are locked. Every caller of Default gets this one
        ''' instance, so a value set anywhere, a test included, is seen everywhere until Reload.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        ''' <summary>
        ''' Set the first time Default is read, so the Shutdown handler is attached once and not on
        ''' each access.
        ''' </summary>
        Private Shared addedHandler As Boolean

        ''' <summary>
        ''' Runs at application shutdown and writes the user-scoped values to the user's store only
        ''' when SaveMySettingsOnExit is set; otherwise changes made since the last Save are lost at
        ''' exit.
        ''' </summary>
        Private Shared Sub AutoSaveSettings(sender As Object, e As EventArgs)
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

        ''' <summary>
        ''' Each property goes through the indexer under its own name, the key the stored value is
        ''' kept by. The attribute's text is the value until one is saved, converted to the
        ''' property's type, so ReadStart starts as the hex text 08000000.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("08000000")> _
        Public Property ReadStart() As String
            Get
                Return CType(Me("ReadStart"), String)
            End Get
            Set(ByVal value As String)
                Me("ReadStart") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("8192")> _
        Public Property ReadBytes() As UInteger
            Get
                Return CType(Me("ReadBytes"), UInteger)
            End Get
            Set(ByVal value As UInteger)
                Me("ReadBytes") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("08000000")> _
        Public Property RangeStart() As String
            Get
                Return CType(Me("RangeStart"), String)
            End Get
            Set(ByVal value As String)
                Me("RangeStart") = value
            End Set
        End Property

        ''' <summary>
        ''' Counted in kilobytes, as in the range size box at load, so the default 8 covers 8192
        ''' bytes.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("8")> _
        Public Property RangeKb() As UInteger
            Get
                Return CType(Me("RangeKb"), UInteger)
            End Get
            Set(ByVal value As UInteger)
                Me("RangeKb") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property AutoStart() As Boolean
            Get
                Return CType(Me("AutoStart"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AutoStart") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Lets code write My.Settings for the shared instance; since it goes through Default, its
        ''' first use also attaches the save at shutdown.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.FtcJtagRootNs01.My.MySettings
            Get
                Return Global.FtcJtagRootNs01.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
