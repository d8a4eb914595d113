' Stand-in for the CelabsAPI library: the content model the scheduler and the web loader build
' (servers, files, playlists, layouts and schedule), written by Serialize() as the content XML
' the player reads, and MD5Sum for a file's hash.
Namespace CelabsAPI

    Public Class content
        Public id As String
        Public name As String
        Public servers As New content_server_element
        Public files As New content_files_element
        Public playlists As New List(Of content_playlist_element)
        Public layouts As New List(Of content_layout_element)
        Public schedule As New content_schedule_element

        ''' <summary>The third argument's meaning is not known from the callers (always False); it is not written.</summary>
        Public Sub New(id As String, name As String, unused As Boolean)
            Me.id = id
            Me.name = name
        End Sub

        Public Function Serialize() As String
            Dim x = <content id=<%= id %> name=<%= name %>>
                        <servers><%= From s In servers.server_items Select <server id=<%= s.id %> url=<%= s.url %>/> %></servers>
                        <files><%= From f In files.f_items Select <file index=<%= f.index %> server=<%= f.server %> type=<%= f.type %> name=<%= f.file %> size=<%= f.size %> path=<%= f.path %> md5=<%= f.md5 %>/> %></files>
                        <playlists><%= From p In playlists Select
                                       <playlist index=<%= p.index %> name=<%= p.name %>>
                                           <%= From i In p.pl_items Select <item type=<%= i.type %> findex=<%= i.findex %> duration=<%= i.duration %>/> %>
                                       </playlist> %></playlists>
                        <layouts><%= From l In layouts Select
                                     <layout index=<%= l.index %> name=<%= l.name %>>
                                         <files><%= From f In l.layout_files.lo_files Select <file type=<%= f.type %> findex=<%= f.findex %>/> %></files>
                                         <playlist><%= From i In l.layout_playlist.lo_pl_items Select <item file=<%= i.file %> duration=<%= i.duration %>/> %></playlist>
                                     </layout> %></layouts>
                        <schedule default_pindex=<%= schedule.default_pindex %> default_lindex=<%= schedule.default_lindex %>>
                            <%= From s In schedule.sched_items Select
                                <item id=<%= s.id %> start=<%= s.start_time.ToString("s") %> end=<%= s.end_time.ToString("s") %> pindex=<%= s.pindex %> lindex=<%= s.lindex %>>
                                    <%= From d In s.day_items Select <day day=<%= d.day %> mode=<%= d.mode %> time=<%= d.time %>/> %>
                                </item> %>
                        </schedule>
                    </content>
            Return x.ToString()
        End Function
    End Class

    Public Class content_server_element
        Public server_items As New List(Of server_item_element)
    End Class

    Public Class server_item_element
        Public id As Integer
        Public url As String
        Public Sub New(id As Integer, url As String)
            Me.id = id
            Me.url = url
        End Sub
    End Class

    Public Class content_files_element
        Public f_items As New List(Of file_item_element)
    End Class

    Public Class file_item_element
        Public index, server, size As Integer
        Public type, file, path, md5 As String
        Public Sub New(index As Integer, server As Integer, type As String, file As String, size As Integer, path As String, Optional md5 As String = "")
            Me.index = index
            Me.server = server
            Me.type = type
            Me.file = file
            Me.size = size
            Me.path = path
            Me.md5 = md5
        End Sub
    End Class

    Public Class content_playlist_element
        Public index As Integer
        Public name As String
        Public pl_items As New List(Of pl_item_element)
        Public Sub New(index As Integer, name As String)
            Me.index = index
            Me.name = name
        End Sub
    End Class

    Public Class pl_item_element
        Public type As String
        Public findex, duration As Integer
        Public Sub New(type As String, findex As Integer, duration As Integer)
            Me.type = type
            Me.findex = findex
            Me.duration = duration
        End Sub
    End Class

    Public Class content_layout_element
        Public index As Integer
        Public name As String
        Public layout_files As New layout_files_element
        Public layout_playlist As New layout_playlist_element
        Public Sub New(index As Integer, name As String)
            Me.index = index
            Me.name = name
        End Sub
    End Class

    Public Class layout_files_element
        Public lo_files As New List(Of lo_file_element)
    End Class

    Public Class lo_file_element
        Public type As String
        Public findex As Integer
        Public Sub New(type As String, findex As Integer)
            Me.type = type
            Me.findex = findex
        End Sub
    End Class

    Public Class layout_playlist_element
        Public lo_pl_items As New List(Of lo_pl_item_element)
    End Class

    Public Class lo_pl_item_element
        Public file As String
        Public duration As Integer
        Public Sub New(file As String, duration As Integer)
            Me.file = file
            Me.duration = duration
        End Sub
    End Class

    Public Class content_schedule_element
        Public default_pindex As Integer = -1
        Public default_lindex As Integer = -1
        Public sched_items As New List(Of sched_item_element)
    End Class

    Public Class sched_item_element
        Public id, pindex, lindex As Integer
        Public start_time, end_time As DateTime
        Public day_items As New List(Of day_item_element)
        Public Sub New(id As Integer, start_time As DateTime, end_time As DateTime)
            Me.id = id
            Me.start_time = start_time
            Me.end_time = end_time
        End Sub
    End Class

    Public Class day_item_element
        Public day, mode, time As String

        ''' <summary>0 = Sunday … 6 = Saturday.</summary>
        Public Shared Function DayNumberToString(n As Integer) As String
            Return CType(n, DayOfWeek).ToString().ToLower()
        End Function
    End Class

    Public Class MD5Sum
        Public Shared Function FromFileStream(fs As IO.FileStream) As String
            Using md5 = Security.Cryptography.MD5.Create()
                Return String.Concat(md5.ComputeHash(fs).Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class

End Namespace
