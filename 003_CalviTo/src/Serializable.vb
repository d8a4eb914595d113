''' <summary>
''' Holds serializable data for a node: two type strings, a position and size as Single values, and
''' a list of SerializableProperty entries. Each SerializableProperty carries a name, a data string
''' and a list of strings. Properties count as equal when their name and data match, so list lookups
''' that use Equals work on those two fields alone.
''' </summary>
Public Class SerializableNode
  Private mNCTypeString As String
  Private mPropNCTypeString As String
  Private mLeftX As Single = 0
  Private mTopY As Single = 0
  Private mWidth As Single = 0
  Private mHeight As Single = 0


  Public Property NCTypeString As String
    Get
      Return mNCTypeString
    End Get
    Set(ByVal value As String)
      mNCTypeString = value
    End Set
  End Property


  Public Property PropNCTypeString As String
    Get
      Return mPropNCTypeString
    End Get
    Set(ByVal value As String)
      mPropNCTypeString = value
    End Set
  End Property


  Public Property LeftX As Single
    Get
      Return mLeftX
    End Get
    Set(ByVal value As Single)
      mLeftX = value
    End Set
  End Property


  Public Property TopY As Single
    Get
      Return mTopY
    End Get
    Set(ByVal value As Single)
      mTopY = value
    End Set
  End Property


  Public Property Width As Single
    Get
      Return mWidth
    End Get
    Set(ByVal value As Single)
      mWidth = value
    End Set
  End Property


  Public Property Height As Single
    Get
      Return mHeight
    End Get
    Set(ByVal value As Single)
      mHeight = value
    End Set
  End Property


  ''' <summary>
  ''' Unlike PropertyList, this list starts as Nothing. Callers must assign a list before adding
  ''' properties.
  ''' </summary>
  Private mNCProperties As List(Of SerializableProperty)
  Public Property NCProperties As List(Of SerializableProperty)
    Get
      Return mNCProperties
    End Get
    Set(ByVal value As List(Of SerializableProperty))
      mNCProperties = value
    End Set
  End Property

End Class

Public Class SerializableProperty
  Public PropertyName As String = ""
  Public PropertyData As String = ""

  Private mPropertyList As New List(Of String)
  Public Property PropertyList As List(Of String)
    Get
      Return mPropertyList
    End Get
    Set(ByVal value As List(Of String))
      mPropertyList = value
    End Set
  End Property

  ''' <summary>
  ''' Name and data are compared with String.Equals, which is ordinal and case-sensitive.
  ''' PropertyList is not compared, so two properties that differ only in their list items are
  ''' equal; List.Contains, IndexOf and Remove rely on this.
  ''' </summary>
  Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

    ' Precondition: obj is a SerializableProperty whose PropertyName and PropertyData are not
    ' Nothing, because both are dereferenced.
    Dim y As SerializableProperty = CType(obj, SerializableProperty)

    If Not Me.PropertyName.Equals(y.PropertyName) Then Return False
    If Not Me.PropertyData.Equals(y.PropertyData) Then Return False

    Return True

  End Function
End Class
