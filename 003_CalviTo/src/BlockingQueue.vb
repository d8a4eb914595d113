Imports System.Collections
Imports System.Threading

''' <summary>
''' This class implements a Blocking Queue.  Dequeue will block if the Queue is
''' empty, until an item is enqueued.
''' </summary>
Public Class BlockingQueue : Inherits Queue

    ''' <summary>
    ''' While False, Dequeue throws instead of waiting; Close clears this flag and Open sets it,
    ''' both under SyncRoot.
    ''' </summary>
    Private mbOpen As Boolean = True
    Public Sub New(ByVal col As ICollection)
        MyBase.New(col)
    End Sub

    Public Sub New(ByVal capacity As Integer, ByVal growFactor As Single)
        MyBase.New(capacity, growFactor)
    End Sub

    Public Sub New(ByVal capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New()
    End Sub

    Protected Overrides Sub Finalize()
        Close()
    End Sub

    Public Overrides Sub Clear()
        SyncLock MyBase.SyncRoot
            MyBase.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Discards pending items, and PulseAll wakes every waiting Dequeue, which then sees the closed
    ''' flag and throws "Queue Closed".
    ''' </summary>
    Public Sub Close()
        SyncLock MyBase.SyncRoot
            mbOpen = False
            MyBase.Clear()
            Monitor.PulseAll(MyBase.SyncRoot)
        End SyncLock
    End Sub

    Public Overrides Function Dequeue() As Object
        ' -1 is Monitor.Wait's infinite timeout, so this call waits until an item arrives or the
        ' queue closes.
        Return (Dequeue(-1))
    End Function

    Public Overloads Function Dequeue(ByVal timeout As TimeSpan) As Object
        Dim ms As Double = timeout.TotalMilliseconds
        ' Spans below -1 ms become 0 (no wait), -1 stays infinite, and spans past Int32.MaxValue
        ' ms are capped; CInt then rounds any fraction, so 2.6 ms becomes 3.
        If ms < -1 Then ms = 0
        If ms > Integer.MaxValue Then ms = Integer.MaxValue
        Return (Dequeue(CInt(ms)))
    End Function

    Public Overloads Function Dequeue(ByVal timeout As Integer) As Object
        SyncLock MyBase.SyncRoot
            ' Rechecks after each wake, since another consumer may have taken the item; each wait
            ' restarts the full timeout, and a wait that expires throws "Timeout".
            While mbOpen AndAlso MyBase.Count = 0
                If Not Monitor.Wait(MyBase.SyncRoot, timeout) Then
                    Throw New InvalidOperationException("Timeout")
                End If
            End While
            If mbOpen Then
                Return (MyBase.Dequeue)
            End If
            Throw New InvalidOperationException("Queue Closed")
        End SyncLock
    End Function

    Public Overrides Sub Enqueue(ByVal obj As Object)
        SyncLock MyBase.SyncRoot
            MyBase.Enqueue(obj)
            ' One Pulse per item wakes a single waiting consumer.
            Monitor.Pulse(MyBase.SyncRoot)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reopening does not pulse; it only lets later Dequeue calls wait again.
    ''' </summary>
    Public Sub Open()
        SyncLock MyBase.SyncRoot
            mbOpen = True
        End SyncLock
    End Sub

    Public ReadOnly Property Closed() As Boolean
        Get
            Return (Not mbOpen)
        End Get
    End Property

End Class
