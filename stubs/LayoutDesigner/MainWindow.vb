' Stands in for LayoutDesigner.MainWindow, the layout designer's WPF editing window, which is not
' rebuilt (WPF does not run here). Each Start call does what the window does when its user saves
' at once: it takes the layout (a new LayoutCanvas named after the descriptor, or the design the
' descriptor's file holds), writes it to a new design file with a preview and hands it back
' through the host: SaveLayoutDesign for a layout, SaveProjectFile for a kiosk project.
Imports LayoutLib

Namespace LayoutDesigner
    Public Class MainWindow

        Public Shared Sub StartDesignerNewLayout(ByVal QSL As QSLayoutDescriptor, ByVal host As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
            SaveLayout(QSL, New LayoutCanvas(), host)
        End Sub

        Public Shared Sub StartDesignerOpenLayout(ByVal QSL As QSLayoutDescriptor, ByVal host As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
            Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(ReadFile(QSL.LayoutFile))
            If IsNothing(lc) Then
                MessageBox.Show("Unable to open layout " & QSL.LayoutName)
                Return
            End If
            SaveLayout(QSL, lc, host)
        End Sub

        Public Shared Sub StartDesignerNewProject(ByVal QSL As QSLayoutDescriptor, ByVal host As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
            Dim lc As New LayoutCanvas()
            lc.CanvasName = "Page 1"
            SaveProject(QSL, String.Format("<?xml version=""1.0""?><LayoutProject><Page>{0}</Page></LayoutProject>", Security.SecurityElement.Escape(lc.Serialize())), host)
        End Sub

        Public Shared Sub StartDesignerOpenProject(ByVal QSL As QSLayoutDescriptor, ByVal host As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
            Dim project As String = ReadFile(QSL.LayoutFile)
            If project.Length = 0 Then
                MessageBox.Show("Unable to open project " & QSL.LayoutName)
                Return
            End If
            SaveProject(QSL, project, host)
        End Sub

        ''' <summary>The design itself when it is inline, else its file's text ("" when unreadable).</summary>
        Private Shared Function ReadFile(ByVal file As String) As String
            If file.StartsWith("<?xml") Then Return file
            Dim err As String = ""
            Return FileUtils.FileToString(file, err)
        End Function

        Private Shared Sub SaveLayout(ByVal QSL As QSLayoutDescriptor, ByVal lc As LayoutCanvas, ByVal host As IQSInterface)
            lc.CanvasName = QSL.LayoutName
            Dim file As String = NewFile(IO.Path.Combine(IO.Path.GetDirectoryName(Application.UserAppDataPath), "layouts"), ".ldf")
            Dim err As String = ""
            If Not FileUtils.StringToFile(lc.Serialize(), file, err) OrElse
               Not host.SaveLayoutDesign(New QSLayoutDescriptor(QSL.LayoutName, QSL.LayoutDescription, file), lc, Preview(lc), err) Then
                MessageBox.Show("Unable to save layout: " & err)
            End If
        End Sub

        Private Shared Sub SaveProject(ByVal QSL As QSLayoutDescriptor, ByVal project As String, ByVal host As IQSInterface)
            Dim file As String = NewFile(IO.Path.GetTempPath(), ".ldp")
            Dim err As String = ""
            If Not FileUtils.StringToFile(project, file, err) OrElse
               Not host.SaveProjectFile(QSL.LayoutName, QSL.LayoutDescription, file, Preview(New LayoutCanvas()), err) Then
                MessageBox.Show("Unable to save project: " & err)
            End If
        End Sub

        ''' <summary>
        ''' A new file in dir with a name of its own, so saving never overwrites the file the host
        ''' still points to. Layouts go beside the version folder of the user's application data.
        ''' </summary>
        Private Shared Function NewFile(ByVal dir As String, ByVal ext As String) As String
            IO.Directory.CreateDirectory(dir)
            Return IO.Path.Combine(dir, Guid.NewGuid().ToString("N") & ext)
        End Function

        Private Shared Function Preview(ByVal lc As LayoutCanvas) As Bitmap
            Return New LayoutGraphicsPanel(lc.CanvasWidth, lc.CanvasHeight).GenerateBitmapImage(160, Math.Max(1, 160 * lc.CanvasHeight \ lc.CanvasWidth), lc.BackgroundColor.ToSystemColor())
        End Function

    End Class
End Namespace
