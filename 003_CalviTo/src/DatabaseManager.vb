' Creates and upgrades the VistaDB database file the application stores its data in. CreateQSDB
' deletes any file at the given path, issues CREATE DATABASE and then one CREATE TABLE per table
' in a fixed sequence on one command object. It reports the first failure through a DBResult that
' names the step. VerifyDB only checks that the file exists. UpgradeDB opens an existing file and
' adds tables newer schemas introduced, each in its own Try so one failed step does not stop the
' rest. All members are Shared and keep no state between calls.
Imports VistaDB.Provider

Public Class DatabaseManager
    ''' <summary>
    ''' Outcome of a create or verify call: Success plus a message that is empty on success and
    ''' otherwise carries the reason for failure.
    ''' </summary>
    Public Class DBResult
        Public Success As Boolean = False
        Public ErrorMsg As String = ""
    End Class

    Public Shared Function CreateQSDB(ByVal DBFileName As String) As DBResult
        Dim R As New DBResult

        ' Starts as a success; each failure path below clears Success and fills ErrorMsg.
        R.Success = True
        R.ErrorMsg = ""

        Dim CurrentTable As String = ""
        Dim TableNames As New List(Of String)

        ' Delete the file if it currently exists
        Try
            ' Any existing file is removed so the new database starts empty. If the delete throws,
            ' for example on a file held open elsewhere, the method returns at once with the
            ' exception text and nothing is created.
            If IO.File.Exists(DBFileName) Then
                IO.File.Delete(DBFileName)
            End If
        Catch ex As Exception
            R.Success = False
            R.ErrorMsg = ex.Message
            Return R
        End Try

        ' Single quotes are doubled because the path is placed inside a quoted SQL literal: a path
        ' such as C:\it's\q.db becomes C:\it''s\q.db.
        Dim safeFilter As String = DBFileName.Replace("'", "''")
        Using VistaDBConnection As New VistaDBConnection()
            Using VistaDBCommand As New VistaDBCommand("", VistaDBConnection)
                Try
                    ' CurrentTable stays empty until CREATE DATABASE has run, so the catch block
                    ' can tell a database failure from a table failure.
                    CurrentTable = ""
                    VistaDBCommand.CommandText = "CREATE DATABASE '" & safeFilter & "';"
                    VistaDBCommand.ExecuteNonQuery()

                    ' Create tbl_player_info
                    CurrentTable = "tbl_player_info"
                    TableNames.Add(CurrentTable)
                    ' player_mac is the primary key and the only NOT NULL column. Playlists,
                    ' schedules and file lists for a player are held as free text.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_player_info ( player_mac varchar(64) NOT NULL, player_ip varchar(15), " +
                        "player_port int default 0, player_name varchar(64), description varchar(1024), custom_field_1 varchar(128), " +
                        "custom_field_2 varchar(128), download_schedule text, content_name varchar(64), player_type varchar(32), " +
                        "existing_files text, media_playlist text, browser_playlist text, resolution varchar(32), sync char(1), " +
                        "loaded_layout varchar(64), pl_changed char(1), layout_changed char(1), PRIMARY KEY (player_mac)) "
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_playlist_info"
                    TableNames.Add(CurrentTable)
                    ' playlist_name is the key. preview_id holds the value the playlist grid reads
                    ' to look up a thumbnail.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_playlist_info " _
                        & "(playlist_name varchar(64) NOT NULL," _
                        & "description varchar(1024)," _
                        & "media_playlist text," _
                        & "browser_playlist text," _
                        & "preview_id varchar(32)," _
                        & "PRIMARY KEY(playlist_name))"

                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_schedule_info"
                    TableNames.Add(CurrentTable)
                    ' IDENTITY(1,1) makes the database assign schedule_id, starting at 1 and
                    ' rising by 1 with each insert.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_schedule_info ( schedule_id int NOT NULL IDENTITY(1,1), " +
                        "content_name varchar(64), playlist_name varchar(64), schedule_data text, isDefault char(1), " +
                        "start_date DateTime, PRIMARY KEY (schedule_id))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_media"
                    TableNames.Add(CurrentTable)
                    ' media_size is bigint, so sizes above 2,147,483,647 bytes fit. The tbl_images
                    ' and tbl_music tables below declare the same column as int.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_media ( file_name varchar(256) NOT NULL, file_path varchar(512), " +
                        "use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size bigint, " +
                        "description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), " +
                        "media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"

                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_template"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_template ( template_name varchar(64), description varchar(1024), " +
                        "template_data text, template_base text, preview_id varchar(32), PRIMARY KEY (template_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_player_log"
                    ' Log tables use an identity key, so their rows need no naturally unique
                    ' field.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_player_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(12), " +
                        "log_type int, timestamp DateTime, message varchar(256), rec_timestamp DateTime, PRIMARY KEY (log_id))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_download_log"
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_download_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(32) NOT NULL, " +
                        "file_name varchar(128), file_size int, timestamp DateTime, PRIMARY KEY (log_id))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_sys_config"
                    TableNames.Add(CurrentTable)
                    ' System settings share one table keyed by an identity column. The statement
                    ' itself places no limit on the number of rows.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_sys_config ( config_id int NOT NULL IDENTITY(1,1), " +
                        "email_smtp_server varchar(128), email_from_addr varchar(128), " +
                        "email_enabled char(1), ftp_server varchar(128), ftp_username varchar(64), " +
                        "ftp_password varchar(32), ftp_local_path varchar(128), " +
                        "db_location varchar(128), days_keep_control_log int, " +
                        "mib_path varchar(128), db_backup_path varchar(128), " +
                        "db_pack_days int, db_backup_days int, scan_minutes int, " +
                        "log_repository varchar(128), snmp_ver_string varchar(128), " +
                        "snmp_username varchar(32), snmp_password varchar(32), snmp_community  varchar(32), " +
                        "snmp_timeout int, snmp_max_retries int, automode_enabled char(1), max_downloads int," +
                        "PRIMARY KEY ( config_id ))"
                    VistaDBCommand.ExecuteNonQuery()


                    CurrentTable = "tbl_images"
                    TableNames.Add(CurrentTable)
                    ' Same layout as tbl_media except media_size is int and there is no duration
                    ' column.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_images( file_name varchar(256) NOT NULL, file_path varchar(512), " +
                        "use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, " +
                        "description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), " +
                        "media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_channel_info"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_channel_info ( channel_name varchar(64), channel_type varchar(32), " +
                        "description varchar(1024), channel_data varchar(1024), PRIMARY KEY (channel_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_button_configs"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_button_configs ( config_name varchar(64), description varchar(1024), " +
                        "config_data text, PRIMARY KEY (config_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_schedules"
                    TableNames.Add(CurrentTable)
                    ' tbl_schedules and tbl_schedules2 have identical definitions. UpgradeDB adds
                    ' only tbl_schedules2 to an existing file.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_schedules " _
                        & "(schedule_name varchar(64) NOT NULL," _
                        & "description varchar(1024)," _
                        & "schedule_data text," _
                        & "PRIMARY KEY(schedule_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_music"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_music ( file_name varchar(256) NOT NULL, file_path varchar(512), " +
                        "use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, " +
                        "description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), " +
                        "media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_website_info"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_website_info ( website_name varchar(64), description varchar(1024), " +
                        "website_address varchar(1024), PRIMARY KEY (website_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_schedules2"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_schedules2 " _
                        & "(schedule_name varchar(64) NOT NULL," _
                        & "description varchar(1024)," _
                        & "schedule_data text," _
                        & "PRIMARY KEY(schedule_name))"
                    VistaDBCommand.ExecuteNonQuery()


                    CurrentTable = "tbl_kiosk_project"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_kiosk_project " _
                        & "( project_name varchar(64), " _
                        & "description varchar(1024), " _
                        & "project_file text, " _
                        & "preview_id varchar(32), " _
                        & "PRIMARY KEY (project_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_group_info"
                    TableNames.Add(CurrentTable)
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_group_info " _
                        & "( group_name varchar(64), " _
                        & "description text, " _
                        & "PRIMARY KEY (group_name))"
                    VistaDBCommand.ExecuteNonQuery()

                    CurrentTable = "tbl_groups"
                    TableNames.Add(CurrentTable)
                    ' The two-column key lets one player sit in several groups while rejecting the
                    ' same group and player pair twice.
                    VistaDBCommand.CommandText = "CREATE TABLE tbl_groups " _
                        & "( group_name varchar(64), " _
                        & "player_id varchar(32), " _
                        & "PRIMARY KEY (group_name,player_id))"
                    VistaDBCommand.ExecuteNonQuery()


                Catch ex As Exception
                    ' Length is converted to Boolean, so any non-empty name counts as True. An
                    ' empty name means the failure came from CREATE DATABASE itself.
                    If CurrentTable.Length Then
                        If CurrentTable = "prefill" Then
                            R.ErrorMsg = "Error adding row to tbl_last_update!" & vbCrLf
                        Else
                            ' Example: an exception while creating tbl_media gives "Error creating
                            ' table tbl_media!", a line break, then the exception's own message.
                            R.ErrorMsg = "Error creating table " & CurrentTable & "!" & vbCrLf
                        End If
                    Else
                        R.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    R.ErrorMsg += ex.Message
                    ' Statements that ran before the failing one are not undone, and no later
                    ' table is attempted once one throws.
                    R.Success = False
                End Try
                ' Close is reached on both success and failure because the catch does not rethrow.
                ' Using then disposes the command and the connection.
                VistaDBConnection.Close()
            End Using
        End Using

        Return R
    End Function

    ''' <summary>
    ''' Only the presence of the file is checked. Its tables and contents are never opened.
    ''' </summary>
    Public Shared Function VerifyDB(ByVal DBFileName As String) As DBResult
        Dim R As New DBResult

        R.Success = True
        R.ErrorMsg = ""

        Dim TableNames As New List(Of String)

        ' Verify the file if it currently exists
        Try
            If Not IO.File.Exists(DBFileName) Then
                R.Success = False
                R.ErrorMsg = "Database file does not exist"
            End If
        Catch ex As Exception
            R.Success = False
            R.ErrorMsg = ex.Message
        End Try

        If Not R.Success Then
            Return R
        End If

        Return R
    End Function 'VerifyDB

    ''' <summary>
    ''' Function returns true if update is successfully applied.  The exception to this
    ''' is if the passed-in DB is not present, in which case it returns false.
    ''' </summary>
    ''' <param name="DBFullName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpgradeDB(ByVal DBFullName As String, _
                                     ByVal appProductVersion As String) As Boolean
        ' R turns False when any creation step fails, yet the remaining steps still run. Only a
        ' missing file returns before any work.
        Dim R As Boolean = True

        Try
            ' A missing file, or a check that throws, ends the upgrade with False before any
            ' connection is made.
            If Not IO.File.Exists(DBFullName) Then Return False
        Catch ex As Exception
            Return False
        End Try

        ' The path becomes a VistaDB connection string, which is also handed to DBILocal.
        Dim DBName As String = "Data Source=" & DBFullName
        Dim VDBI As New CCMServerLib.DBILocal(DBName)

        Using VistaDBConnection As New VistaDBConnection(DBName)
            Using VistaDBCommand As New VistaDBCommand("", VistaDBConnection)
                Try
                    ' If Open throws, the outer catch sets False and none of the upgrade steps
                    ' run.
                    VistaDBConnection.Open()

#Region "Command generation"
                    Try
                        'command generation                      
                        Dim TableExists As Boolean = False
                        ' GetSchema("TABLES") returns one row per table with its name in
                        ' TABLE_NAME. The list is fetched afresh in each step because earlier
                        ' steps may have just created tables.
                        Dim TableList As DataTable = VistaDBConnection.GetSchema("TABLES")
                        Dim TableRows As DataRowCollection = TableList.Rows
                        Dim row As DataRow
                        For Each row In TableRows
                            Dim s As String = CType(row("TABLE_NAME"), String)
                            ' Exit For stops at the first matching name. If no row matches, the
                            ' table is created below.
                            If s = "tbl_website_info" Then
                                TableExists = True
                                Exit For
                            End If
                        Next
                        If Not TableExists Then
                            VistaDBCommand.CommandText = "CREATE TABLE tbl_website_info " & _
                                "( website_name varchar(64) NOT NULL, " & _
                                "description varchar(1024), " & _
                                "website_address varchar(512), " & _
                                "PRIMARY KEY (website_name))"


                            VistaDBCommand.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        R = False
                    End Try
                    Try
                        'command generation  
                        VistaDBCommand.CommandText = "ALTER TABLE tbl_media ALTER COLUMN media_size bigint"
                        VistaDBCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        ' Here we use a try/catch because we're just updating the type if indeed it exists
                    End Try

                    ' Each remaining step follows the same pattern: read the schema, scan for one
                    ' table name, create it only if absent, and on an exception mark failure and
                    ' move on.
                    Try
                        'command generation
                        Dim TableExists As Boolean = False
                        Dim TableList As DataTable = VistaDBConnection.GetSchema("TABLES")
                        Dim TableRows As DataRowCollection = TableList.Rows
                        Dim row As DataRow
                        For Each row In TableRows
                            Dim s As String = CType(row("TABLE_NAME"), String)
                            If s = "tbl_schedules2" Then
                                TableExists = True
                                Exit For
                            End If
                        Next
                        If Not TableExists Then
                            ' Same definition as in CreateQSDB, so an upgraded file and a freshly
                            ' created one share this table's schema.
                            VistaDBCommand.CommandText = "CREATE TABLE tbl_schedules2 " _
                                & "(schedule_name varchar(64) NOT NULL," _
                                & "description varchar(1024)," _
                                & "schedule_data text," _
                                & "PRIMARY KEY(schedule_name))"
                            VistaDBCommand.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        R = False
                    End Try
                    Try
                        'command generation
                        Dim TableExists As Boolean = False
                        Dim TableList As DataTable = VistaDBConnection.GetSchema("TABLES")
                        Dim TableRows As DataRowCollection = TableList.Rows
                        Dim row As DataRow
                        For Each row In TableRows
                            Dim s As String = CType(row("TABLE_NAME"), String)
                            If s = "tbl_kiosk_project" Then
                                TableExists = True
                                Exit For
                            End If
                        Next
                        If Not TableExists Then
                            ' Same definition as in CreateQSDB. A file that already has this table
                            ' is left untouched.
                            VistaDBCommand.CommandText = "CREATE TABLE tbl_kiosk_project " _
                                & "( project_name varchar(64), " _
                                & "description varchar(1024), " _
                                & "project_file text, " _
                                & "preview_id varchar(32), " _
                                & "PRIMARY KEY (project_name))"
                            VistaDBCommand.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        R = False
                    End Try
                    Try
                        'command generation
                        Dim TableExists As Boolean = False
                        Dim TableList As DataTable = VistaDBConnection.GetSchema("TABLES")
                        Dim TableRows As DataRowCollection = TableList.Rows
                        Dim row As DataRow
                        For Each row In TableRows
                            Dim s As String = CType(row("TABLE_NAME"), String)
                            If s = "tbl_group_info" Then
                                TableExists = True
                                Exit For
                            End If
                        Next
                        If Not TableExists Then
                            VistaDBCommand.CommandText = "CREATE TABLE tbl_group_info " _
                                & "( group_name varchar(64), " _
                                & "description text, " _
                                & "PRIMARY KEY (group_name))"
                            ' Runs before tbl_groups is checked, though neither table declares a
                            ' reference to the other.
                            VistaDBCommand.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        R = False
                    End Try
                    Try
                        'command generation
                        Dim TableExists As Boolean = False
                        Dim TableList As DataTable = VistaDBConnection.GetSchema("TABLES")
                        Dim TableRows As DataRowCollection = TableList.Rows
                        Dim row As DataRow
                        For Each row In TableRows
                            Dim s As String = CType(row("TABLE_NAME"), String)
                            If s = "tbl_groups" Then
                                TableExists = True
                                Exit For
                            End If
                        Next
                        If Not TableExists Then
                            VistaDBCommand.CommandText = "CREATE TABLE tbl_groups " _
                                & "( group_name varchar(64), " _
                                & "player_id varchar(32), " _
                                & "PRIMARY KEY (group_name,player_id))"
                            VistaDBCommand.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        R = False
                    End Try

#End Region   ' end command generation

                Catch ex As Exception
                    ' Reached mainly when Open fails, because every step inside has its own catch.
                    R = False
                End Try


                ' Close runs whether or not a step failed, since the catches above handle their
                ' exceptions rather than rethrowing.
                VistaDBConnection.Close()
            End Using ' end vistaDBcommand
        End Using    ' end vistaDBconnection


        ' True means each creation step either succeeded or found its table already present. The
        ' ALTER step never affects this value.
        Return R

    End Function ' upgradeDB

End Class
