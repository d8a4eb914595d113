Namespace My

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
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
         Global.System.Configuration.DefaultSettingValueAttribute("7899")>  _
        Public Property httpServerPort() As String
            Get
                Return CType(Me("httpServerPort"),String)
            End Get
            Set
                Me("httpServerPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("714, 550")>  _
        Public Property MySize() As Global.System.Drawing.Size
            Get
                Return CType(Me("MySize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("MySize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("20, 20")>  _
        Public Property MyLoc() As Global.System.Drawing.Point
            Get
                Return CType(Me("MyLoc"),Global.System.Drawing.Point)
            End Get
            Set
                Me("MyLoc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Normal")>  _
        Public Property MyState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("MyState"),Global.System.Windows.Forms.FormWindowState)
            End Get
            Set
                Me("MyState") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5456A")>  _
        Public Property OptionCode() As String
            Get
                Return CType(Me("OptionCode"),String)
            End Get
            Set
                Me("OptionCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("018725")>  _
        Public Property FLDField() As String
            Get
                Return CType(Me("FLDField"),String)
            End Get
            Set
                Me("FLDField") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property esd() As Long
            Get
                Return CType(Me("esd"),Long)
            End Get
            Set
                Me("esd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DorsaTia\MPlayer\mplayer.exe")>  _
        Public Property MPlayerPath() As String
            Get
                Return CType(Me("MPlayerPath"),String)
            End Get
            Set
                Me("MPlayerPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("207")>  _
        Public Property MySplitterDistance() As Integer
            Get
                Return CType(Me("MySplitterDistance"),Integer)
            End Get
            Set
                Me("MySplitterDistance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ShouldUpgrade() As Boolean
            Get
                Return CType(Me("ShouldUpgrade"),Boolean)
            End Get
            Set
                Me("ShouldUpgrade") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property UserMPlayerPath() As String
            Get
                Return CType(Me("UserMPlayerPath"),String)
            End Get
            Set
                Me("UserMPlayerPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DorsaTia\FFmpeg\bin\ffmpeg.exe")>  _
        Public Property FFmpegpath() As String
            Get
                Return CType(Me("FFmpegpath"),String)
            End Get
            Set
                Me("FFmpegpath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property UserFFmpegPath() As String
            Get
                Return CType(Me("UserFFmpegPath"),String)
            End Get
            Set
                Me("UserFFmpegPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ScanOnStartup() As Boolean
            Get
                Return CType(Me("ScanOnStartup"),Boolean)
            End Get
            Set
                Me("ScanOnStartup") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ScanUpdateIps() As Boolean
            Get
                Return CType(Me("ScanUpdateIps"),Boolean)
            End Get
            Set
                Me("ScanUpdateIps") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ScanDeleteMissing() As Boolean
            Get
                Return CType(Me("ScanDeleteMissing"),Boolean)
            End Get
            Set
                Me("ScanDeleteMissing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ScanAddNew() As Boolean
            Get
                Return CType(Me("ScanAddNew"),Boolean)
            End Get
            Set
                Me("ScanAddNew") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property PlayerNameFormat() As Integer
            Get
                Return CType(Me("PlayerNameFormat"),Integer)
            End Get
            Set
                Me("PlayerNameFormat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property MaintenanceMode() As Boolean
            Get
                Return CType(Me("MaintenanceMode"),Boolean)
            End Get
            Set
                Me("MaintenanceMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AutoDetect() As Boolean
            Get
                Return CType(Me("AutoDetect"),Boolean)
            End Get
            Set
                Me("AutoDetect") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.dorsatia.net/sw/update")>  _
        Public Property UpdateAddress() As String
            Get
                Return CType(Me("UpdateAddress"),String)
            End Get
            Set
                Me("UpdateAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("qsproAndroid")>  _
        Public Property UpdateID() As String
            Get
                Return CType(Me("UpdateID"),String)
            End Get
            Set
                Me("UpdateID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.dorsatia.net")>  _
        Public Property CompanyWebSite() As String
            Get
                Return CType(Me("CompanyWebSite"),String)
            End Get
            Set
                Me("CompanyWebSite") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bCheckForUpdates() As Boolean
            Get
                Return CType(Me("bCheckForUpdates"),Boolean)
            End Get
            Set
                Me("bCheckForUpdates") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ConvertLayouts() As String
            Get
                Return CType(Me("ConvertLayouts"),String)
            End Get
            Set
                Me("ConvertLayouts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ImportComplete() As String
            Get
                Return CType(Me("ImportComplete"),String)
            End Get
            Set
                Me("ImportComplete") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseOldServer() As Boolean
            Get
                Return CType(Me("UseOldServer"),Boolean)
            End Get
            Set
                Me("UseOldServer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.dorsatia.net/sw/mp80update/app/Update.xml")>  _
        Public Property PlayerAppUpdateAddress() As String
            Get
                Return CType(Me("PlayerAppUpdateAddress"),String)
            End Get
            Set
                Me("PlayerAppUpdateAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_Publish() As String
            Get
                Return CType(Me("LastFolder_Publish"),String)
            End Get
            Set
                Me("LastFolder_Publish") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_Video() As String
            Get
                Return CType(Me("LastFolder_Video"),String)
            End Get
            Set
                Me("LastFolder_Video") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_Image() As String
            Get
                Return CType(Me("LastFolder_Image"),String)
            End Get
            Set
                Me("LastFolder_Image") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_Music() As String
            Get
                Return CType(Me("LastFolder_Music"),String)
            End Get
            Set
                Me("LastFolder_Music") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_SchedulePublish() As String
            Get
                Return CType(Me("LastFolder_SchedulePublish"),String)
            End Get
            Set
                Me("LastFolder_SchedulePublish") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property UseSendFile() As Boolean
            Get
                Return CType(Me("UseSendFile"),Boolean)
            End Get
            Set
                Me("UseSendFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5000")>  _
        Public Property PlayerSearchTimeout() As Integer
            Get
                Return CType(Me("PlayerSearchTimeout"),Integer)
            End Get
            Set
                Me("PlayerSearchTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property PlayerGroup() As String
            Get
                Return CType(Me("PlayerGroup"),String)
            End Get
            Set
                Me("PlayerGroup") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property PlayerGroupEnable() As Boolean
            Get
                Return CType(Me("PlayerGroupEnable"),Boolean)
            End Get
            Set
                Me("PlayerGroupEnable") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property enableInteractivity() As String
            Get
                Return CType(Me("enableInteractivity"),String)
            End Get
            Set
                Me("enableInteractivity") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastFolder_ProjectPublish() As String
            Get
                Return CType(Me("LastFolder_ProjectPublish"),String)
            End Get
            Set
                Me("LastFolder_ProjectPublish") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.dorsatia.net/sw/mp80update/app2/Update.xml")>  _
        Public Property PlayerApp2UpdateAddress() As String
            Get
                Return CType(Me("PlayerApp2UpdateAddress"),String)
            End Get
            Set
                Me("PlayerApp2UpdateAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.dorsatia.net/sw/mp90update/app/Update.xml")>  _
        Public Property PlayerMP90UpdateAddress() As String
            Get
                Return CType(Me("PlayerMP90UpdateAddress"),String)
            End Get
            Set
                Me("PlayerMP90UpdateAddress") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.CalviTo.My.MySettings
            Get
                Return Global.CalviTo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
