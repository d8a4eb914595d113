' Holds the state of the program's main window form: a shared dataset and expiry setting, one
' panel control and one grid field per content kind, and a data manager and loader exposed through
' read-only properties. It also declares events for table changes. The constructor only builds the
' designer controls, so the reference fields here stay Nothing until they are assigned.
Imports PEGASUSDB.Database

Imports CCMServerLib
Imports Cyvilia.Utils
Imports Cyvilia.Lib.Serverint
Imports Cyvilia.Lib

Imports System.Net.Sockets
Imports DialogBox
Imports CLAppUpdate

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every instance of the form and any other code see the same DataSet without
    ''' needing a form reference.
    ''' </summary>
    Public Shared dbase As DataSet
    ''' <summary>
    ''' A public mutable shared field rather than a constant, so any code can change the 30-day
    ''' default at run time.
    ''' </summary>
    Public Shared EXPIRE_DAYS As Integer = 30


    ''' <summary>
    ''' Stays 0 until it is assigned.
    ''' </summary>
    Private PlayerLimit As Integer

    Private PDataObj As PlayerDataObj

    'UserControls
    Private m_UCPlayerMain As UCPlayerMain
    Private m_UCVideoPanel As UCVideoPanel
    Private m_UCPlaylistPanel As UCPlaylistPanel
    Private m_UCTemplatePanel As UCTemplatePanel

    ''' <summary>
    ''' The image and music panels use the same UCVideoPanel type as the video panel; they are
    ''' separate fields, so each needs its own instance.
    ''' </summary>
    Private m_UCImagePanel As UCVideoPanel
    Private m_UCChannelPanel As UCChannel
    Private m_UCMusicPanel As UCVideoPanel
    Private m_UCWebsitePanel As UCWebsites

    Private m_UCSchedulePanel2 As UCSchedulePanel2
    Private m_UCKioskProjects As UCKioskProjects

    Private m_UCPlayerTable As UCPlayerTable


    'DGVs
    Private m_DGVVideos As DGVVideos
    Private m_DGVPlaylists As DGVPlaylists
    Private m_DGVTemplates As DGVTemplates
    Private m_DGVImages As DGVImages
    Private m_DGVChannel As DGVChannels
    Private m_DGVMusic As DGVMusic
    Private m_DGVWesbites As DGVWebsites
    Private m_DGVSchedules2 As DGVSchedules2
    Private m_DGVKioskProjects As DGVKioskProjects

    'dataManager
    Private mDataManager As DataManagerQS

    'database
    Private mDBFullName As String

    ''' <summary>
    ''' Returns the field as it stands and never creates it, so callers get Nothing until
    ''' mDataManager is assigned.
    ''' </summary>
    Public ReadOnly Property DataManager() As DataManagerQS
        Get
            Return mDataManager
        End Get
    End Property

#Region "TNETLoader"
    ''' <summary>
    ''' The property shares its name with its type; in the As clause VB resolves the name to the
    ''' type. Like DataManager, it returns Nothing until mTnetLoader is set.
    ''' </summary>
    Public ReadOnly Property TNETLoader() As TNETLoader
        Get
            Return mTnetLoader
        End Get
    End Property

    Private mTnetLoader As TNETLoader
#End Region

#Region "Events"
    ''' <summary>
    ''' RaiseEvent on any of these does nothing when no handler is attached, so raising them needs
    ''' no null check.
    ''' </summary>
    Public Event DataInitialized As DataInitializedEventHandler
    Public Event SelectedPlayerChanged As SelectedPlayerChangedEventHandler

    Public Event ChannelInfoTableChanged As ChannelInfoTableChangedEventHandler
    Public Event PlaylistInfoTableChanged As PlaylistInfoTableChangedEventHandler
    Public Event TemplateInfoTableChanged As TemplateInfoTableChangedEventHandler
    Public Event ScheduleInfoTableChanged As ScheduleInfoTableChangedEventHandler
    Public Event WebsiteInfoTableChanged As WebsiteInfoTableChangedEventHandler
    Public Event KioskProjectInfoTableChanged As KioskProjectInfoTableChangedEventHandler
#End Region

#Region "Idle Loop"
    ''' <summary>
    ''' Created by the field initializer before the constructor body runs, so unlike the other
    ''' fields it is not Nothing after construction.
    ''' </summary>
    Private mIdleLoopData As New TNETLoader.IdleLoopData
#End Region

    ''' <summary>
    ''' Starts True at construction, and nothing declared here clears it.
    ''' </summary>
    Private firstCloseAttempt As Boolean = True
    Private mUC As UpdateChecker

    Private ScriptTool As DialogScriptTool

    ''' <summary>
    ''' InitializeComponent creates the designer controls, including the WithEvents items below.
    ''' Code that touches those controls must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' With WithEvents, assigning a control to one of these fields also moves any Handles-clause
    ''' handlers onto the new control. Friend makes the field reachable from the whole assembly.
    ''' </summary>
    Friend WithEvents WebLoaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TESTServerTypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripBtnKioskProjects As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBtnMusic As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdatePlayerManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileUploaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlaybackSyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnWebsites As System.Windows.Forms.ToolStripButton
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents For1MinuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents For10MinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideOnscreenInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripBtnSchedules2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorEnd As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddPlayerByIPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddPlayersToGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScriptToolTESTONLYToolStripMenuItem As ToolStripMenuItem

End Class
