Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.9.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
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
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\SongPresets")>  _
        Public Property DefaultProjectPath() As String
            Get
                Return CType(Me("DefaultProjectPath"),String)
            End Get
            Set
                Me("DefaultProjectPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\SongPresets\DefaultAudio")>  _
        Public Property DefaultProjectAudioPath() As String
            Get
                Return CType(Me("DefaultProjectAudioPath"),String)
            End Get
            Set
                Me("DefaultProjectAudioPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\library.dat")>  _
        Public Property LibraryDataFile() As String
            Get
                Return CType(Me("LibraryDataFile"),String)
            End Get
            Set
                Me("LibraryDataFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\settings.xml")>  _
        Public Property IniPath() As String
            Get
                Return CType(Me("IniPath"),String)
            End Get
            Set
                Me("IniPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{AppExe}")>  _
        Public Property DllPath() As String
            Get
                Return CType(Me("DllPath"),String)
            End Get
            Set
                Me("DllPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\EQ")>  _
        Public Property FXEqPresetsPathVoice() As String
            Get
                Return CType(Me("FXEqPresetsPathVoice"),String)
            End Get
            Set
                Me("FXEqPresetsPathVoice") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\EQ Music")>  _
        Public Property FXEqPresetsPathMusic() As String
            Get
                Return CType(Me("FXEqPresetsPathMusic"),String)
            End Get
            Set
                Me("FXEqPresetsPathMusic") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{AppExe}\Data\testsound.mp3")>  _
        Public Property SoundTestAudioFile() As String
            Get
                Return CType(Me("SoundTestAudioFile"),String)
            End Get
            Set
                Me("SoundTestAudioFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\Presets")>  _
        Public Property GlobalPresetsPath() As String
            Get
                Return CType(Me("GlobalPresetsPath"),String)
            End Get
            Set
                Me("GlobalPresetsPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{AppExe}\help\help.html")>  _
        Public Property HelpFile() As String
            Get
                Return CType(Me("HelpFile"),String)
            End Get
            Set
                Me("HelpFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\SnapshotCache")>  _
        Public Property SnapshotCachePath() As String
            Get
                Return CType(Me("SnapshotCachePath"),String)
            End Get
            Set
                Me("SnapshotCachePath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\EQ")>  _
        Public Property JamAppMusicEQPath() As String
            Get
                Return CType(Me("JamAppMusicEQPath"),String)
            End Get
            Set
                Me("JamAppMusicEQPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp\default.m3u")>  _
        Public Property DefaultPlaylist() As String
            Get
                Return CType(Me("DefaultPlaylist"),String)
            End Get
            Set
                Me("DefaultPlaylist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{CommonApplicationData}\JamApp")>  _
        Public Property SettingsPath() As String
            Get
                Return CType(Me("SettingsPath"),String)
            End Get
            Set
                Me("SettingsPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(Global.JamApp.ApplicationClass.BannerURL)>  _
        Public Property BannerURL() As String
            Get
                Return CType(Me("BannerURL"),String)
            End Get
            Set
                Me("BannerURL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{AppExe}\Demo Music\")>  _
        Public Property DemoFolder() As String
            Get
                Return CType(Me("DemoFolder"),String)
            End Get
            Set
                Me("DemoFolder") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.JamApp.My.MySettings
            Get
                Return Global.JamApp.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
