' Declares, inside the Main form, a small class that holds one toolbar button reference, plus the
' delegate signatures for update-check results, player state and last-loaded layout or playlist
' updates, data initialization, table-change notifications and player selection changes. No logic
' runs here; these types only fix the shapes of callbacks and handlers.
Imports TNETLoader.TypeExtensions
Imports VB = Microsoft.VisualBasic

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps only the ToolStripButton passed to its constructor, stored as given with no null
    ''' check, and exposed as a public field that callers can reassign.
    ''' </summary>
    Public Class PanelTag
        Public btn As ToolStripButton
        Public Sub New(ByVal tsbtn As ToolStripButton)
            btn = tsbtn
        End Sub
    End Class

    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)
    Private Delegate Sub CloseMeForRealDelagate()
    Public Delegate Sub DataInitializedEventHandler(ByVal dm As DataManagerQS)
    Private Delegate Sub SetPlayerStateDelagate(ByVal IP As String, ByVal imgIndex As Integer, ByVal ISTATUS As TNETLoader.IdleStatus)
    Private Delegate Sub UpdateLastLoadedLayoutDelegate(ByVal p As PlayerObj)
    Private Delegate Sub UpdateLastLoadedPlayListDelegate(ByVal p As PlayerObj)

    Public Delegate Sub KioskProjectInfoTableChangedEventHandler()
    Public Delegate Sub PlaylistInfoTableChangedEventHandler()
    Public Delegate Sub ScheduleInfoTableChangedEventHandler()
    Public Delegate Sub TemplateInfoTableChangedEventHandler()
    Public Delegate Sub ChannelInfoTableChangedEventHandler()
    Public Delegate Sub WebsiteInfoTableChangedEventHandler()
    ''' <summary>
    ''' Carries the enabled flag, MAC address, IP, player name and multi-enabled flag as separate
    ''' arguments, so every handler has to accept all five.
    ''' </summary>
    Public Delegate Sub SelectedPlayerChangedEventHandler(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String, ByVal multiEnabled As Boolean)

End Class
