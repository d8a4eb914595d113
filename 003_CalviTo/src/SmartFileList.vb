Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Describes one file by its full path and size. Name and Extension are derived from the path once,
''' in the constructor, while Size, FileDate and Tag can be changed later.
''' </summary>
Public Class SmartFileItem
  Private mFullName As String
  Private mSize As Long
  Private mFileDate As DateTime
  Private mName As String
  Private mExtension As String
  Private mTag As Object

  Public ReadOnly Property FullName As String
    Get
      Return mFullName
    End Get
  End Property

  Public ReadOnly Property Name As String
    Get
      Return mName
    End Get
  End Property

  Public ReadOnly Property Extension As String
    Get
      Return mExtension
    End Get
  End Property


  Public Property Size As Long
    Get
      Return Me.mSize
    End Get
    Set(ByVal value As Long)
      mSize = value
    End Set
  End Property

  Public Property FileDate As DateTime
    Get
      Return mFileDate
    End Get
    Set(ByVal value As DateTime)
      mFileDate = value
    End Set
  End Property

  Public Property Tag() As Object
    Get
      Return mTag
    End Get
    Set(ByVal value As Object)
      mTag = value
    End Set
  End Property

  Public Sub New(ByVal FullName As String, ByVal Size As Long)
    ' Name keeps only the last path segment. For example, "C:\a\b.txt" gives the name "b.txt" and
    ' the extension ".txt", dot included.
    mName = Path.GetFileName(FullName)
    mFullName = FullName
    mSize = Size
    mExtension = Path.GetExtension(FullName)
  End Sub

End Class


''' <summary>
''' Wraps a list of SmartFileItem objects and matches items by Name or FullName, optionally also by
''' Size. NotInThisList, Copy and Clone put the same item objects into the other list, so a change
''' to an item's Size or Tag shows in both lists.
''' </summary>
Public Class SmartFileList
  Private mList As List(Of SmartFileItem)
  Private mListName As String

  Public ReadOnly Property List() As List(Of SmartFileItem)
    Get
      Return mList
    End Get
  End Property

  Public Sub New()
    mList = New List(Of SmartFileItem)
  End Sub

  Public Sub Add(ByVal FullName As String, ByVal Size As Long, ByVal initialStatus As String)
    Dim sfi As New SmartFileItem(FullName, Size)
    Me.List.Add(sfi)
  End Sub

  Public Sub Add(ByVal FullName As String, ByVal Size As Long)
    Dim sfi As New SmartFileItem(FullName, Size)
    Me.List.Add(sfi)
  End Sub

  Public Sub Add(ByVal sfi As SmartFileItem)
    Me.List.Add(sfi)
  End Sub

  Public Sub Clear()
    Me.List.Clear()
  End Sub

  Public Sub Append(ByVal fl As SmartFileList, Optional ByVal AllowDuplicates As Boolean = False)

  End Sub

  ''' <summary>
  ''' Returns the items of this list that have no match anywhere in fl. A match means an equal Name
  ''' (with IgnorePath) or an equal FullName, plus an equal Size unless IgnoreSize is set. For
  ''' example, with IgnorePath and size checking, "a\x.txt" of 10 bytes is kept when fl holds only
  ''' "b\x.txt" of 12 bytes. Every pair of items is tested, so the cost grows with the product of
  ''' the two counts.
  ''' </summary>
  Public Function NotInThisList(ByVal fl As SmartFileList, ByVal IgnorePath As Boolean, ByVal IgnoreSize As Boolean) As SmartFileList
    Dim newlist As New SmartFileList
    For Each sfi1 As SmartFileItem In Me.List
      Dim addtothelist As Boolean = True
      For Each sfi2 As SmartFileItem In fl.List
        If IgnorePath Then
          If sfi1.Name = sfi2.Name Then
            If IgnoreSize = False Then
              If sfi1.Size = sfi2.Size Then
                addtothelist = False
              End If
            Else
              addtothelist = False
            End If
          End If
        Else
          If sfi1.FullName = sfi2.FullName Then
            If IgnoreSize = False Then
              If sfi1.Size = sfi2.Size Then
                addtothelist = False
              End If
            Else
              addtothelist = False
            End If
          End If
        End If
      Next
      If addtothelist Then
        newlist.Add(sfi1)
      End If
    Next
    Return newlist
  End Function

  ''' <summary>
  ''' Produces one line per item, with the name and size separated by a space and each line ending
  ''' in CRLF.
  ''' </summary>
  Public Overloads Overrides Function ToString() As String
    Dim res As String = ""
    For Each sfi As SmartFileItem In Me.List
      res &= sfi.Name & " " & sfi.Size & vbCrLf
    Next
    Return res
  End Function


  Public Overloads Function ToString(ByVal Format As String) As String
    Return ""
  End Function

  Public ReadOnly Property Count As Integer
    Get
      Return Me.List.Count
    End Get
  End Property

  Public Sub WildCardRemove(ByVal wstr As String)

    Dim dellist As New List(Of SmartFileItem)

    ' Escaping first makes every regex character literal, and only the escaped * and ? are then
    ' turned into .* and . again. For example, "*.tmp" becomes "^.*\.tmp$", which matches "a.tmp"
    ' but not "a.tmp.bak".
    wstr = Regex.Escape(wstr)
    wstr = wstr.Replace("\*", ".*")
    wstr = wstr.Replace("\?", ".")

    For Each lstr As SmartFileItem In Me.List
      ' Matches against the file name only, not the path, and the match is case-sensitive.
      Dim m As Match = Regex.Match(lstr.Name, "^" & wstr & "$")
      If m.Success Then
        dellist.Add(lstr)
      End If
    Next

    ' Removal happens after the scan because changing a List inside its own For Each throws
    ' InvalidOperationException.
    For Each lstr As SmartFileItem In dellist
      Me.List.Remove(lstr)
    Next

  End Sub

  Public Sub RemoveFilesByName(ByVal Name As String)
    Dim dellist As New List(Of SmartFileItem)
    For Each sfi As SmartFileItem In Me.List
      If sfi.Name = Name Then
        dellist.Add(sfi)
      End If
    Next
    For Each sfi As SmartFileItem In dellist
      Me.List.Remove(sfi)
    Next
  End Sub

  Public Sub RemoveFilesByFullName(ByVal FullName As String)
    Dim dellist As New List(Of SmartFileItem)
    For Each sfi As SmartFileItem In Me.List
      If sfi.FullName = FullName Then
        dellist.Add(sfi)
      End If
    Next
    For Each sfi As SmartFileItem In dellist
      Me.List.Remove(sfi)
    Next
  End Sub

  Public Sub SetStatusByName(ByVal Name As String, ByVal newStatus As String)

  End Sub

  ''' <summary>
  ''' The first item seen for each key (Name or FullName) is kept, and later items with the same key
  ''' are removed, if IgnoreSize is off only when their size also equals the size of that first
  ''' item. A later item is compared only with the first item, so for sizes 10, 12, 12 under one key
  ''' neither 12 is removed.
  ''' </summary>
  Public Sub RemoveDuplicates(ByVal IgnorePath As Boolean, ByVal IgnoreSize As Boolean)
    Dim testdic As New Dictionary(Of String, SmartFileItem)
    Dim dellist As New List(Of SmartFileItem)

    For Each sfi As SmartFileItem In Me.List
      Dim key As String = If(IgnorePath, sfi.Name, sfi.FullName)
      If Not testdic.ContainsKey(key) Then
        testdic.Add(key, sfi)
      Else
        If IgnorePath AndAlso IgnoreSize Then
          dellist.Add(sfi)
        ElseIf IgnorePath = False AndAlso IgnoreSize = False Then
          If testdic(key).Size = sfi.Size Then
            dellist.Add(sfi)
          End If
        ElseIf IgnorePath = False Then
          dellist.Add(sfi)
        Else ' ignorepath = true
          ' With IgnorePath the key is sfi.Name, so this looks up the same first item as
          ' testdic(key).
          If testdic(sfi.Name).Size = sfi.Size Then
            dellist.Add(sfi)
          End If
        End If
      End If
    Next

    ' SmartFileItem does not override Equals, so Remove deletes by reference, which removes
    ' exactly the collected items.
    For Each sfi As SmartFileItem In dellist
      Me.List.Remove(sfi)
    Next
  End Sub

  ''' <summary>
  ''' Sums into a Long, so the totals of many large files stay within range.
  ''' </summary>
  Public Function TotalFileSize() As Long
    Dim recsize As Long = 0
    For Each sfi As SmartFileItem In Me.List
      recsize += sfi.Size
    Next
    Return recsize
  End Function

  Public Sub Copy(ByVal fl As SmartFileList)
    Me.List.Clear()
    For Each sfi As SmartFileItem In fl.List
      Me.List.Add(sfi)
    Next
  End Sub

  ''' <summary>
  ''' Only the list is new; the clone holds the same item objects as this list.
  ''' </summary>
  Public Function Clone() As SmartFileList
    Dim fl As New SmartFileList
    For Each sfi As SmartFileItem In Me.List
      fl.Add(sfi)
    Next
    Return fl
  End Function

  ''' <summary>
  ''' Returns 0 when both lists have the same count and match pair by pair at the same positions,
  ''' and -1 otherwise, so the order of items matters. Name is compared even when IgnorePath is set;
  ''' IgnorePath only skips the FullName check.
  ''' </summary>
  Public Function Compare(ByVal fl As SmartFileList, ByVal IgnorePath As Boolean, ByVal IgnoreSize As Boolean)
    Dim i As Integer = 0
    If fl.List.Count <> Me.List.Count Then Return -1
    For i = 0 To Me.List.Count - 1
      If IgnorePath = False Then
        If fl.List(i).FullName <> Me.List(i).FullName Then Return -1
      End If
      If fl.List(i).Name <> Me.List(i).Name Then Return -1
      If IgnoreSize = False Then
        If fl.List(i).Size <> Me.List(i).Size Then Return -1
      End If
    Next
    Return 0
  End Function

  ''' <summary>
  ''' Tests an exact file name match and ignores the path and size.
  ''' </summary>
  Public Function FileInList(ByVal Name As String) As Boolean
    For Each sfi As SmartFileItem In Me.List
      If sfi.Name = Name Then Return True
    Next
    Return False
  End Function
End Class
