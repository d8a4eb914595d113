''' <summary>
''' Keeps process-wide shared settings. Initialize stores a database name and marks the
''' configuration initialized, always returning True, and IsInitialized and DBFullName expose those
''' values. OIDPrefix is a freely settable shared string, and instances hold no state of their own.
''' </summary>
Public Class AppConfiguration
    Public Sub New()
    End Sub
    Private Shared m_initialized As Boolean = False
    Private Shared m_dbfullname As String = ""
    Private Shared m_OIDPrefix As String = ""

    Public Shared Function Initialize(ByVal dbfullname As String) As Boolean
        m_dbfullname = dbfullname
        m_initialized = True
        Return True
    End Function

    Public Shared ReadOnly Property IsInitialized() As Boolean
        Get
            Return m_initialized
        End Get
    End Property

    Public Shared ReadOnly Property DBFullName() As String
        Get
            Return m_dbfullname
        End Get
    End Property

    Public Shared Property OIDPrefix() As String
        Get
            Return m_OIDPrefix
        End Get
        Set(ByVal value As String)
            m_OIDPrefix = value
        End Set
    End Property


End Class
