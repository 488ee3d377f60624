'------------------------------------------------------------------------------
' My.Settings: the user-scoped values that ModBusTCPIndependent keeps between
' runs. Saved on exit by My.Application (SaveMySettingsOnExit).
'------------------------------------------------------------------------------

Option Strict Off
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property IPAddress() As String
            Get
                Return CType(Me("IPAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("IPAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("33")> _
        Public Property MachineNo() As String
            Get
                Return CType(Me("MachineNo"), String)
            End Get
            Set(ByVal value As String)
                Me("MachineNo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("M")> _
        Public Property MachineTipe() As String
            Get
                Return CType(Me("MachineTipe"), String)
            End Get
            Set(ByVal value As String)
                Me("MachineTipe") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("7AELU")> _
        Public Property BrandMaker() As String
            Get
                Return CType(Me("BrandMaker"), String)
            End Get
            Set(ByVal value As String)
                Me("BrandMaker") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("7AFTA")> _
        Public Property BrandPacker() As String
            Get
                Return CType(Me("BrandPacker"), String)
            End Get
            Set(ByVal value As String)
                Me("BrandPacker") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("5678")> _
        Public Property BatchMaker() As String
            Get
                Return CType(Me("BatchMaker"), String)
            End Get
            Set(ByVal value As String)
                Me("BatchMaker") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1234")> _
        Public Property BatchPacker() As String
            Get
                Return CType(Me("BatchPacker"), String)
            End Get
            Set(ByVal value As String)
                Me("BatchPacker") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.RFIDServer2017.My.MySettings
            Get
                Return Global.RFIDServer2017.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
