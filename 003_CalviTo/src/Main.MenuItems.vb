' Handles two main-form menu commands. Creating a group collects a name and note from a dialog,
' saves them to the group-info table and database, then adds the group to the player table
' control. The script tool command reuses a visible window or opens a new one seeded with the
' first selected player.
Option Explicit On 

Imports System.Drawing.Printing

Imports Newtonsoft.Json



Partial Public Class Main

#Region "Menu Items"
    Private Sub CreateGroupToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateGroupToolStripMenuItem.Click
        Dim msg As String = ""

        Dim dtGroupInfo = Me.mDataManager.DataTableGroupInfo
        ' The current group names go to the dialog along with the name and note outputs.
        Dim strCreateNew As List(Of String) = m_UCPlayerTable.GetGroupNameList
        Dim return_name As String = ""
        Dim return_note As String = ""
        Dim isPlayerGroup = True
        If System.Windows.Forms.DialogResult.OK = DialogNewGroup.RunDialog(strCreateNew, return_name, return_note, isPlayerGroup) Then
            Dim row = dtGroupInfo.Table.NewRow
            ' Column 0 holds the group name and column 1 holds the note.
            dtGroupInfo.SetData(row, 0, return_name)
            dtGroupInfo.SetData(row, 1, return_note)
            Try
                dtGroupInfo.Table.Rows.Add(row)
                dtGroupInfo.ApplyChangesToDB(msg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Database error creating new group!")
                Exit Sub
            End Try

            m_UCPlayerTable.AddGroup(return_name, Nothing)
        End If

    End Sub

    Private Sub ScriptToolTESTONLYToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ScriptToolTESTONLYToolStripMenuItem.Click
        ' A visible window is brought forward instead of opening a second one.
        If Not IsNothing(ScriptTool) Then
            If ScriptTool.Visible = True Then
                ScriptTool.BringToFront()
                Exit Sub
            End If
        End If
        ScriptTool = New DialogScriptTool
        Dim selected_players = m_UCPlayerTable.GetSelectedPlayers
        ' Only the first selected player is passed, and Nothing is passed when none is selected.
        If selected_players.Count > 0 Then
            ScriptTool.SetPlayer(selected_players.Item(0))
        Else
            ScriptTool.SetPlayer(Nothing)
        End If
        ScriptTool.Show()

    End Sub


#End Region


End Class
