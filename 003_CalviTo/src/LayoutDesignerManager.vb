' Connects the application's data tables to the external layout designer window. NewLayout,
' CopyLayout, EditLayout and their project counterparts choose a name and a file, wrap them in a
' QSLayoutDescriptor and open the designer, passing this object as the IQSInterface callback. The
' designer calls back through the same interface to test names, list media and save.
' SaveLayoutDesign and SaveProjectFile write rows into the template and kiosk project tables,
' commit them to the database and notify Main. One instance is shared through Instance, and
' Initialize must be called on it first, because every data method dereferences mDataManager.
Imports LayoutDesigner

Public Class LayoutDesignerManager
    Implements IQSInterface

    ''' <summary>
    ''' Lazily created shared instance handed out by Instance.
    ''' </summary>
    Private Shared m_instance As LayoutDesignerManager
    ''' <summary>
    ''' Supplies every table read or written here; it stays Nothing until Initialize runs.
    ''' </summary>
    Private mDataManager As DataManagerQS
    Private mLayoutDir As String = ""
    ''' <summary>
    ''' Default designer settings passed to every StartDesigner call; Initialize replaces this
    ''' object with the caller's.
    ''' </summary>
    Private mDefaultLDS As LayoutDesignerSettings = New LayoutDesignerSettings
    ''' <summary>
    ''' A single options object is reused for all designer sessions, so a value set on it carries
    ''' into the next session.
    ''' </summary>
    Private mLDO As LayoutDesignerOptions = New LayoutDesignerOptions

    ''' <summary>
    ''' Must run before any layout or project method. The target player is fixed here, and
    ''' enableInteractivity is read from user settings. The layout entry points and NewProject read
    ''' that setting again before opening the designer, so they pick up a later change.
    ''' </summary>
    Public Sub Initialize(ByVal layoutDir As String, ByVal dm As DataManagerQS, ByVal DefaultLDS As LayoutDesignerSettings)
        mDataManager = dm
        mLayoutDir = layoutDir
        mDefaultLDS = DefaultLDS
        mLDO.enableInteractivity = CBool(My.Settings.enableInteractivity)
        mLDO.targetPlayer = "MP80"

    End Sub

    Public Shared Function Instance() As LayoutDesignerManager
        If m_instance Is Nothing Then
            m_instance = New LayoutDesignerManager
        End If
        Return m_instance
    End Function

    ''' <summary>
    ''' Finds the first free default name by counting up from 1 and looking each candidate up by the
    ''' template table's primary key. For example, with 'Layout 1' and 'Layout 2' taken, the loop
    ''' stops at i = 3 and opens a blank designer for 'Layout 3' with an empty description and file.
    ''' </summary>
    Public Sub NewLayout() Implements IQSInterface.NewLayout
        With mDataManager
            Dim s As String = ""
            Dim IsDuplicate As Boolean = True
            Dim i As Integer = 0
            Do

                i = i + 1
                s = String.Format("Layout {0}", i)

                If IsNothing(.DataTableTemplateInfo.Table.Rows.Find(s)) Then
                    IsDuplicate = False
                End If

            Loop While (IsDuplicate)


            Dim QSL As QSLayoutDescriptor = New QSLayoutDescriptor(s, "", "")

            mLDO.enableInteractivity = CBool(My.Settings.enableInteractivity)
            LayoutDesigner.MainWindow.StartDesignerNewLayout(QSL, Me, mDefaultLDS, mLDO)
        End With
    End Sub

    ''' <summary>
    ''' Opens the designer on an existing template row without changing that row: column 0 is the
    ''' name, 1 the description and 3 the layout data. If the name is already in the table, the
    ''' smallest free 'Copy i of name' is chosen. For example, when 'Copy 1 of Lobby' exists, 'Copy
    ''' 2 of Lobby' is used, so a later SaveLayoutDesign with that name takes the new-row branch.
    ''' </summary>
    Public Sub CopyLayout(ByVal templateRow As DataRow) Implements IQSInterface.CopyLayout
        With mDataManager
            Dim o As Object = templateRow.Item(0)
            Dim d As Object = templateRow.Item(1)

            Dim IsDuplicate As Boolean = True
            Dim i As Integer = 0

            Dim s As String = ""
            If Not IsNothing(.DataTableTemplateInfo.Table.Rows.Find(o)) Then


                Do

                    i = i + 1
                    s = String.Format("Copy {0} of {1}", i, o)

                    If IsNothing(mDataManager.DataTableTemplateInfo.Table.Rows.Find(s)) Then
                        IsDuplicate = False
                    End If

                Loop While (IsDuplicate)
            Else
                ' A row whose name is not in the table keeps its own name.
                s = o
            End If

            ' Column 3 holds either a file path or inline XML text, which SaveLayoutDesign tells
            ' apart.
            Dim r As String = templateRow(3)

            mLDO.enableInteractivity = CBool(My.Settings.enableInteractivity)
            LayoutDesigner.MainWindow.StartDesignerOpenLayout(New QSLayoutDescriptor(s, CStr(d), r), Me, mDefaultLDS, mLDO)
        End With

    End Sub

    ''' <summary>
    ''' Opens the row under its own name, so saving overwrites that same template row.
    ''' </summary>
    Public Sub EditLayout(ByVal templateRow As DataRow) Implements IQSInterface.EditLayout
        Dim n As Object = templateRow.Item(0)
        Dim f As String = templateRow(3)
        Dim d As Object = templateRow.Item(1)
        'open the layout
        mLDO.enableInteractivity = CBool(My.Settings.enableInteractivity)
        LayoutDesigner.MainWindow.StartDesignerOpenLayout(New QSLayoutDescriptor(n, CStr(d), f),
                                Me, mDefaultLDS, mLDO)
    End Sub


    ''' <summary>
    ''' The designer calls this to test a name against the template table's primary key; it returns
    ''' True when a row already uses the name.
    ''' </summary>
    Public Function CheckIfExists(ByVal layoutName As String) As Boolean Implements IQSInterface.CheckIfExists
        If Not IsNothing(mDataManager.DataTableTemplateInfo.Table.Rows.Find(layoutName)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Saves a designed layout. An existing row with the same name is updated in place; otherwise a
    ''' new row gets name, description, serialized canvas, layout file and preview file name in
    ''' columns 0 to 4. Player rows that reference the layout are then flagged. The template table
    ''' and then the player table are committed. A failed commit rejects pending changes on that
    ''' table only, sets errstring and returns False. Main is notified only when both commits
    ''' succeed.
    ''' </summary>
    Public Function SaveLayoutDesign(ByVal QSL As QSLayoutDescriptor, ByVal lc As LayoutLib.LayoutCanvas, ByVal preview As System.Drawing.Bitmap, ByRef errstring As String) As Boolean Implements IQSInterface.SaveLayoutDesign
        Dim OldFile As String = ""


        Dim row As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(QSL.LayoutName)
        If Not IsNothing(row) Then


            OldFile = mDataManager.DataTableTemplateInfo.GetData(row, 0, "")

            mDataManager.DataTableTemplateInfo.SetData(row, 1, QSL.LayoutDescription)
            mDataManager.DataTableTemplateInfo.SetData(row, 2, lc.Serialize())

            Dim s As String = mDataManager.DataTableTemplateInfo.GetData(row, 3, "")
            ' Column 3 may hold inline XML instead of a path. Only a value that does not begin
            ' with the XML declaration is treated as a file and deleted before the new LayoutFile
            ' is stored. A failed delete is shown to the user, but the save continues.
            If Not s.StartsWith("<?xml") Then
                Try
                    If IO.File.Exists(s) Then
                        IO.File.Delete(s)
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("Unable to delete {0}: {1}", s, ex.Message), "", MessageBoxButtons.OK)

                End Try
            End If

            mDataManager.DataTableTemplateInfo.SetData(row, 3, QSL.LayoutFile)

            ' Each save generates a fresh preview file from the bitmap and stores its name in
            ' column 4.
            Dim pfn As String = PreviewManager.Instance().GeneratePreviewFromBitMap(preview)
            mDataManager.DataTableTemplateInfo.SetData(row, 4, pfn)
        Else

            Dim r As DataRow = mDataManager.DataTableTemplateInfo.Table.NewRow()
            r.Item(0) = QSL.LayoutName
            r.Item(1) = QSL.LayoutDescription
            r.Item(2) = lc.Serialize()
            r.Item(3) = QSL.LayoutFile

            Dim pfn As String = PreviewManager.Instance().GeneratePreviewFromBitMap(preview)
            r.Item(4) = pfn
            mDataManager.DataTableTemplateInfo.Table.Rows.Add(r)

        End If

        'we should also go through the players table and update the load command's dirty bit 
        'since it may have changed
        For Each r As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
            ' Column 15 names the player's layout. An empty value skips the row, because a zero
            ' length converts to False. Only rows whose value equals this layout's name get column
            ' 17 set to 'Y'.
            Dim s As String = mDataManager.DataTablePlayerInfo.GetData(r, 15, "")  'plp
            If (s.Length) Then
                If s = QSL.LayoutName Then
                    mDataManager.DataTablePlayerInfo.SetData(r, 17, "Y"c)  'plp
                End If
            End If
        Next


        Dim err As String = ""
        ' If this commit fails, only the template table is rejected, and the player flags set
        ' above stay pending in memory.
        If (Not mDataManager.DataTableTemplateInfo.ApplyChangesToDB(err)) Then
            errstring = "database error! " & err
            mDataManager.DataTableTemplateInfo.Table.RejectChanges()

            Return False
        End If

        If (Not mDataManager.DataTablePlayerInfo.ApplyChangesToDB(err)) Then
            errstring = "database error! " & err
            mDataManager.DataTablePlayerInfo.Table.RejectChanges()

            Return False
        End If

        Main.LayoutUpdated()
        Return True
    End Function

    ''' <summary>
    ''' Collects the non-empty column 0 values of the music table in row order. The image, playlist
    ''' and video lists below follow the same pattern on their own tables.
    ''' </summary>
    Public Function GetAudioFileNames() As System.Collections.Generic.List(Of String) Implements IQSInterface.GetAudioFileNames
        Dim l As List(Of String) = New List(Of String)
        For Each r As DataRow In mDataManager.DataTableMusic.Table.Rows
            Dim f As String = mDataManager.DataTableMusic.GetData(r, 0, "")
            If (f.Length) Then l.Add(f)
        Next
        Return l
    End Function

    Public Function GetImageNames() As List(Of String) Implements IQSInterface.GetImageNames
        Dim l As List(Of String) = New List(Of String)
        For Each r As DataRow In mDataManager.DataTableImages.Table.Rows
            Dim f As String = mDataManager.DataTableImages.GetData(r, 0, "")
            If (f.Length) Then l.Add(f)
        Next
        Return l
    End Function

    Public Function GetPlaylistNames() As System.Collections.Generic.List(Of String) Implements IQSInterface.GetPlaylistNames
        Dim l As List(Of String) = New List(Of String)
        For Each r As DataRow In mDataManager.DataTablePlaylistInfo.Table.Rows
            Dim f As String = mDataManager.DataTablePlaylistInfo.GetData(r, 0, "")
            If (f.Length) Then l.Add(f)
        Next
        Return l
    End Function

    Public Function GetVideoNames() As System.Collections.Generic.List(Of String) Implements IQSInterface.GetVideoNames
        Dim l As List(Of String) = New List(Of String)
        For Each r As DataRow In mDataManager.DataTableMedia.Table.Rows
            Dim f As String = mDataManager.DataTableMedia.GetData(r, 0, "")
            If (f.Length) Then l.Add(f)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Uses the same primary-key test as CheckIfExists, against the kiosk project table.
    ''' </summary>
    Public Function CheckIfProjectExists(ByVal projectName As String) As Boolean Implements IQSInterface.CheckIfProjectExists
        If Not IsNothing(mDataManager.DataTableKioskProjectInfo.Table.Rows.Find(projectName)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Copies the designer's project file into an ldpfiles folder beside the application's user
    ''' data folder. It then records name, description, copied path and preview file name in kiosk
    ''' project columns 0 to 3. Each failure sets errstring and returns False before Main is
    ''' notified.
    ''' </summary>
    Public Function SaveProjectFile(ByVal projectName As String, _
                                    ByVal projectDescription As String, _
                                    ByVal projectFile As String, _
                                    ByVal preview As System.Drawing.Bitmap, _
                                    ByRef errstring As String) As Boolean _
    Implements IQSInterface.SaveProjectFile

        'let's move the project file into a ldpfiles directory
        Dim projdir As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.UserAppDataPath), "ldpfiles")
        ' The folder is created on the first save.
        If Not IO.Directory.Exists(projdir) Then
            Try
                IO.Directory.CreateDirectory(projdir)
            Catch ex As Exception
                errstring = String.Format("Unable to create directory {0}", projdir)
                Return False
            End Try
        End If

        ' Only the file name is kept, so source files with the same name in different folders map
        ' to the same target.
        Dim newfile As String = IO.Path.Combine(projdir, IO.Path.GetFileName(projectFile))
        Try

            ' File.Copy without the overwrite flag throws when the target already exists, which
            ' ends the save here with an error.
            IO.File.Copy(projectFile, newfile)
        Catch ex As Exception
            errstring = String.Format("Unable to copy project file to {0}", newfile)
            Return False
        End Try

        Dim row As DataRow = mDataManager.DataTableKioskProjectInfo.Table.Rows.Find(projectName)
        If IsNothing(row) Then
            Dim r As DataRow = mDataManager.DataTableKioskProjectInfo.Table.NewRow()
            r.Item(0) = projectName
            r.Item(1) = projectDescription
            r.Item(2) = newfile
            Dim pfn As String = PreviewManager.Instance().GeneratePreviewFromBitMap(preview)
            r.Item(3) = pfn
            mDataManager.DataTableKioskProjectInfo.Table.Rows.Add(r)
            Dim err As String = ""
            ' On a failed insert, the pending row is rejected and the copied file removed, so
            ' neither the table nor the folder keeps a partial save. A failed delete is ignored.
            If (Not mDataManager.DataTableKioskProjectInfo.ApplyChangesToDB(err)) Then
                errstring = "database error! " & err
                mDataManager.DataTableKioskProjectInfo.Table.RejectChanges()
                Try
                    IO.File.Delete(newfile)
                Catch ex As Exception
                    'ignore
                End Try
                Return False
            End If

        Else
            ' An existing row is updated in place. The previous file path is read before column 2
            ' is replaced.
            mDataManager.DataTableKioskProjectInfo.SetData(row, 1, projectDescription)
            Dim pfn As String = PreviewManager.Instance().GeneratePreviewFromBitMap(preview)
            mDataManager.DataTableKioskProjectInfo.SetData(row, 3, pfn)
            'keep the old project file name so it can be deleted afterwards

            Dim oldfile As String = mDataManager.DataTableKioskProjectInfo.GetData(row, 2, "")
            mDataManager.DataTableKioskProjectInfo.SetData(row, 2, newfile)

            Dim err As String = ""
            If (Not mDataManager.DataTableKioskProjectInfo.ApplyChangesToDB(err)) Then
                errstring = "database error! " & err
                mDataManager.DataTableKioskProjectInfo.Table.RejectChanges()

                Return False
            End If

            ' The old file is deleted only after the database holds the new path, so a failed
            ' commit leaves the old file in place.
            Try
                IO.File.Delete(oldfile)
            Catch ex As Exception
                'ignore
            End Try
        End If
        Main.KioskProjectUpdated()
        Return True
    End Function
    ''' <summary>
    ''' Same naming loop as NewLayout, run against the kiosk project table. For example, if 'Kiosk
    ''' Project 1' is taken, the result is 'Kiosk Project 2'.
    ''' </summary>
    Public Sub NewProject() Implements IQSInterface.NewProject
        With mDataManager
            Dim s As String = ""
            Dim IsDuplicate As Boolean = True
            Dim i As Integer = 0
            Do

                i = i + 1
                s = String.Format("Kiosk Project {0}", i)

                If IsNothing(.DataTableKioskProjectInfo.Table.Rows.Find(s)) Then
                    IsDuplicate = False
                End If

            Loop While (IsDuplicate)


            Dim QSL As QSLayoutDescriptor = New QSLayoutDescriptor(s, "", "")

            mLDO.enableInteractivity = CBool(My.Settings.enableInteractivity)
            LayoutDesigner.MainWindow.StartDesignerNewProject(QSL, Me, mDefaultLDS, mLDO)
        End With
    End Sub

    ''' <summary>
    ''' Project rows keep the file in column 2, not column 3 as template rows do. Copy naming
    ''' follows CopyLayout. mLDO is passed without reading enableInteractivity again, so it carries
    ''' whatever value the last read left.
    ''' </summary>
    Public Sub CopyProject(ByVal rowToCopy As DataRow) Implements IQSInterface.CopyProject
        With mDataManager

            Dim o As Object = rowToCopy.Item(0)
            Dim d As Object = rowToCopy.Item(1)

            Dim IsDuplicate As Boolean = True
            Dim i As Integer = 0

            Dim s As String = ""
            If Not IsNothing(.DataTableKioskProjectInfo.Table.Rows.Find(o)) Then


                Do

                    i = i + 1
                    s = String.Format("Copy {0} of {1}", i, o)

                    If IsNothing(mDataManager.DataTableKioskProjectInfo.Table.Rows.Find(s)) Then
                        IsDuplicate = False
                    End If

                Loop While (IsDuplicate)
            Else
                s = o
            End If

            Dim r As String = rowToCopy(2)

            LayoutDesigner.MainWindow.StartDesignerOpenProject(New QSLayoutDescriptor(s, CStr(d), r), Me, mDefaultLDS, mLDO)

        End With
    End Sub

    ''' <summary>
    ''' Opens the project under its own name, so SaveProjectFile updates the existing row.
    ''' </summary>
    Public Sub EditProject(ByVal rowToEdit As DataRow) Implements IQSInterface.EditProject
        Dim n As Object = rowToEdit.Item(0)
        Dim f As String = rowToEdit(2)
        Dim d As Object = rowToEdit.Item(1)
        'open the project
        LayoutDesigner.MainWindow.StartDesignerOpenProject(New QSLayoutDescriptor(n, CStr(d), f),
                                Me, mDefaultLDS, mLDO)
    End Sub

End Class
