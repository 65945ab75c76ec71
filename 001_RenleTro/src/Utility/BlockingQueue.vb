Imports System.Threading
Imports System.Diagnostics.Contracts

Namespace Utility
    ''' <summary>
    ''' Fixed-capacity circular buffer. The blocking and Try methods test mCount under mSyncRoot, then move items
    ''' through PutObject and GetObject. Those two update the buffer, the count and both events
    ''' under mSyncRoot, as do Peek and TryPeek.
    ''' </summary>
    Public Class BlockingQueue(Of T)

#Region " Members "

        ' The buffer
        Protected mBuffer() As T

        ' The number of items currently in the queue
        Protected mCount As Integer

        ' The maximum size (capacity) of the queue
        Protected mSize As Integer

        ' The head and tail of the buffer
        Protected mHead As Integer
        Protected mTail As Integer

        ' Thread safety
        Protected ReadOnly mSyncRoot As New Object

        ' Waits
        Protected mWaitEnqueue As ManualResetEvent
        ''' <summary>
        ''' Both events are ManualResetEvents, which stay signaled until Reset, so every waiting
        ''' thread wakes at once. Callers re-test the count in a loop after each wake.
        ''' </summary>
        Protected mWaitDequeue As ManualResetEvent

#End Region

#Region " Properties "

        ''' <summary>
        ''' Gets the current number of items in the queue.
        '''</summary>
        ''' <returns></returns>
        ''' <remarks>
        '''    Access to the queue must be synchronized.
        '''</remarks>
        Public ReadOnly Property Count() As Integer
            Get
                Return mCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the size of the queue.
        '''</summary>
        ''' <returns></returns>
        ''' <remarks>
        '''    Access to the queue must be synchronized.
        '''</remarks>
        Public ReadOnly Property Size() As Integer
            Get
                Return mSize
            End Get
        End Property

        ''' <summary>
        ''' Returns true if the queue is empty.
        '''</summary>
        ''' <returns></returns>
        ''' <remarks>
        '''    Access to the queue must be synchronized.
        '''</remarks>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return (mCount = 0)
            End Get
        End Property

        ''' <summary>
        ''' Whether the queue is full. Changes based on Count and Size.
        '''</summary>
        ''' <returns></returns>
        ''' <remarks>
        '''    Access to the queue must be synchronized.
        '''</remarks>
        Public ReadOnly Property IsFull() As Boolean
            Get
                Return (mCount = mSize)
            End Get
        End Property

        ''' <summary>
        ''' Signaled if the queue is not empty. Changes based on Count.
        '''</summary>
        ''' <remarks>
        '''    Access to the queue WaitHandle must NOT be synchronized
        '''    as it may be used to synchronize access to the queue itself.
        '''</remarks>
        Public ReadOnly Property WaitDequeue() As WaitHandle
            Get
                Return mWaitDequeue
            End Get
        End Property

        ''' <summary>
        ''' Signaled if the queue is not full. Changes based on Count and Size.
        '''</summary>
        ''' <remarks>
        '''    Access to the queue WaitHandle must NOT be synchronized
        '''    as it may be used to synchronize access to the queue itself.
        '''</remarks>
        Public ReadOnly Property WaitEnqueue() As WaitHandle
            Get
                Return mWaitEnqueue
            End Get
        End Property

#End Region

#Region " Constructor "

        '''<summary>
        ''' Initializes a new BlockingQueue instance.
        '''</summary>
        ''' <param name="Size">Queue size.</param>
        Public Sub New(ByVal Size As Integer)
            ' Size 0 would make the Mod mSize in PutObject and GetObject divide by zero, and
            ' IsFull would be true with nothing queued.
            If Size < 1 Then
                Throw New ArgumentOutOfRangeException("Size must be greater then zero.")
            End If
            mSize = Size

            ' The buffer is allocated with one extra slot
            mBuffer = New T(mSize) {}
            mCount = 0
            mHead = 0
            mTail = 0
            ' Both events start unsignaled. PutObject sets mWaitDequeue on the first item.
            ' mWaitEnqueue is first set only when GetObject takes an item from a full queue, and
            ' Enqueue waits on it only while the queue is full.
            mWaitEnqueue = New ManualResetEvent(False)
            mWaitDequeue = New ManualResetEvent(False)
        End Sub

#End Region

#Region " Enqueue "

        '''<summary>
        ''' Enqueue an item. Will block if the queue is full.
        '''</summary>
        ''' <param name="Item">Item to enqueue.</param>
        Public Sub Enqueue(ByVal Item As T)
            ' Call the with -1 millisecondsTimeout, so wait forever
            Enqueue(Item, -1)
        End Sub

        '''<summary>
        ''' Enqueue an item. Will block if the queue is full.
        '''</summary>
        ''' <param name="Item">Item to enqueue.</param>
        ''' <param name="millisecondsTimeout">Number of milliseconds to wait.</param>
        ''' <remarks>This overload is provided for when the default operation of waiting forever [Queue.Enqueue(Item)] is not desired.</remarks>
        Public Sub Enqueue(ByVal Item As T, ByVal millisecondsTimeout As Integer)
            ' While the Queue is full, wait for it to be signaled that there is room in the queue
            While True
                SyncLock mSyncRoot
                    If mCount < mSize Then
                        ' Put the object into the queue
                        PutObject(Item)
                        Return
                    End If
                End SyncLock
                ' millisecondsTimeout is passed ByRef, so each wait shrinks this local copy by the
                ' time spent. The loop's total wait therefore stays within the caller's original
                ' timeout, and 0 fails at once when the queue is full.
                If Not WaitOnManualResetEvent(mWaitEnqueue, millisecondsTimeout) Then
                    ' Unlike TryEnqueue, a timed-out Enqueue throws instead of returning False,
                    ' and the item is not added.
                    Throw New TimeoutException
                End If
            End While
        End Sub

        ' Try methods

        '''<summary>
        '''  Enqueues an item that returns immediately if the Queue is full.
        ''' </summary>
        ''' <param name="Item">Item to enqueue.</param>
        ''' <returns>true if the queue is not full and the Item is enqueued; false otherwise.</returns>
        ''' <remarks>
        '''    This method will never block.
        ''' </remarks>
        Public Overridable Function TryEnqueue(ByVal Item As T) As Boolean
            ' Put the item into the queue if not full
            SyncLock mSyncRoot
                If mCount < mSize Then
                    PutObject(Item)
                    Return True
                End If
            End SyncLock
            ' A full queue returns False at once, without waiting or changing either event.
            Return False
        End Function

        '''<summary>
        '''  Enqueues an item that waits for a given period of time if the queue is full.
        ''' </summary>
        ''' <param name="millisecondsTimeout">Number of milliseconds to wait.</param> 
        ''' <param name="Item">Item to enqueue.</param>
        ''' <returns>true if the queue is not full and the item is enqueued; false otherwise.</returns>
        ''' <remarks>
        '''    This method will never block if the timeout is zero.
        ''' </remarks>
        Public Overridable Function TryEnqueue(ByVal Item As T, ByVal millisecondsTimeout As Integer) As Boolean
            ' While the Queue is full and the timeout has not yet passed, wait for it to be signaled that there is room in the queue
            While True
                SyncLock mSyncRoot
                    If mCount < mSize Then
                        ' Put the object into the queue
                        PutObject(Item)
                        Return True
                    End If
                End SyncLock
                ' Same shrinking timeout as Enqueue: -1 waits without limit, and 0 returns False
                ' at once if the queue is full.
                If Not WaitOnManualResetEvent(mWaitEnqueue, millisecondsTimeout) Then
                    Return False
                End If
            End While
            Return False
        End Function

#End Region

#Region " Dequeue "

        ''' <summary>
        ''' Dequeues an item. Will block if the queue is empty.
        ''' </summary>
        ''' <returns>item The Item that is dequeued.</returns>
        Public Function Dequeue() As T
            ' Call the with -1 millisecondsTimeout, so wait forever
            Return Dequeue(-1)
        End Function

        ''' <summary>
        ''' Dequeues an item. Will block if the queue is empty.
        ''' </summary>
        ''' <returns>item the Item.</returns>            
        ''' <param name="millisecondsTimeout">Number of milliseconds to wait.</param>
        ''' <remarks>This overload is provided for when the default operation of waiting forever is not desired.</remarks>
        Public Function Dequeue(ByVal millisecondsTimeout As Integer) As T
            ' While queue is empty, wait for it to be signaled that
            ' there is at least one item in the queue. TryDequeue tests and takes under mSyncRoot.
            Dim Item As T = Nothing
            While Not TryDequeue(Item)
                ' The queue is still empty when the time runs out. Dequeue() passes -1 and so
                ' never reaches this.
                If Not WaitOnManualResetEvent(mWaitDequeue, millisecondsTimeout) Then
                    Throw New TimeoutException
                End If
            End While
            Return Item
        End Function

        ' Try methods

        ''' <summary>
        ''' Dequeues an item that returns immediately if the queue is empty.
        ''' </summary>
        ''' <param name="Item">The object that is dequeued.</param>
        ''' <remarks>This method will never block.</remarks>            
        Public Function TryDequeue(ByRef Item As T) As Boolean
            ' If the queue is not empty
            SyncLock mSyncRoot
                If mCount > 0 Then
                    ' Dequeue the item from the queue
                    Item = GetObject()
                    Return True
                End If
            End SyncLock
            ' Item gets the default of T (Nothing, or zero for value types), so the ByRef argument
            ' does not keep the caller's old value.
            Item = Nothing
            Return False
        End Function

        ''' <summary>
        ''' Dequeues an item that waits for a given period of time if the queue is empty.
        ''' </summary>
        ''' <param name="Item">The object that is dequeued.</param>
        ''' <param name="millisecondsTimeout">Number of milliseconds to wait.</param> 
        ''' <remarks>This method will never block if the timeout is zero.</remarks>
        Public Function TryDequeue(ByRef Item As T, ByVal millisecondsTimeout As Integer) As Boolean
            ' While the queue is empty and the timeout has not yet passed, wait for it to be signaled that there is at least one item in the queue
            While Not TryDequeue(Item)
                If Not WaitOnManualResetEvent(mWaitDequeue, millisecondsTimeout) Then
                    ' Same default value as the non-waiting TryDequeue when the wait times out.
                    Item = Nothing
                    Return False
                End If
            End While
            Return True
        End Function

#End Region

#Region " Peek "

        ''' <summary>
        ''' Peeks at an item returned immediately.  Throws an exception
        ''' if the length of the queue is zero.
        ''' </summary>
        ''' <returns>dequeueObject The Object that is dequeued.</returns>
        ''' <remarks>
        '''    This method will never block. The object is not removed from
        '''    the queue.
        ''' </remarks>
        Public Function Peek() As T
            SyncLock mSyncRoot
                ' If the queue is empty, then throw an InvalidOperationException
                If mCount = 0 Then
                    Throw New InvalidOperationException("The Queue is Empty")
                Else
                    ' mHead holds the oldest item, the one the next Dequeue would return.
                    Return mBuffer(mHead)
                End If
            End SyncLock
        End Function

        ''' <summary>
        ''' Peeks at an item returned immediately. Returns false if the queue is empty.
        ''' </summary>
        ''' <param name="Item">The object that is peeked at.</param>
        ''' <remarks>
        '''    This method will never block. The object is not removed from the queue.
        ''' </remarks>
        Public Function TryPeek(ByRef Item As T) As Boolean
            SyncLock mSyncRoot
                ' If the queue is not empty
                If mCount > 0 Then
                    Item = mBuffer(mHead)
                    Return True
                Else
                    Item = Nothing
                    Return False
                End If
            End SyncLock
        End Function

#End Region

#Region " Clear "

        ''' <summary>
        ''' Clears the queue, resetting the count, head and tail and
        ''' discarding every item in the buffer.
        '''</summary>
        '''<remarks>
        '''    Access to the queue must be synchronized.
        '''</remarks>
        Public Sub Clear()
            ' Resetting head and tail to 0 together with the count keeps mTail = (mHead + mCount)
            ' Mod mSize.
            SyncLock mSyncRoot
                mCount = 0
                mHead = 0
                mTail = 0
                ' Clearing every slot drops the queue's references, so discarded items can be
                ' collected.
                For i As Integer = 0 To mBuffer.Length - 1
                    mBuffer(i) = Nothing
                Next
                ' The queue is empty and not full
                mWaitDequeue.Reset()
                mWaitEnqueue.Set()
            End SyncLock
        End Sub

#End Region

#Region " Enqueue / Dequeue Helper Functions "

        ''' <summary>
        ''' Internal Enqueue helper method.
        '''</summary>
        ''' <param name="Item">Item to enqueue.</param>
        Protected Sub PutObject(ByVal Item As T)
            ' Everything below, including the OnPutObject call, runs with mSyncRoot held. An
            ' override that blocks stalls every other queue operation. Calls back into Peek from
            ' the same thread still work because SyncLock is re-entrant.
            SyncLock mSyncRoot
                ' Put the item in the queue and increment the tail,
                ' cycling the tail around to the front of the array if necessary.
                ' Increment mCount and set or reset the wait events as necessary.
                mBuffer(mTail) = Item
                ' Wraps at mSize, e.g. with Size 3 the tail goes 0, 1, 2, 0.
                mTail = (mTail + 1) Mod mSize
                mCount += 1
                ' The events change only on transitions: empty to non-empty here, and not-full to
                ' full below.
                If (mCount = 1) Then
                    ' The queue is not empty
                    mWaitDequeue.Set()
                End If
                If (mCount = mSize) Then
                    ' The queue is full
                    mWaitEnqueue.Reset()
                End If
                ' Call the OnPutObject virtual method
                OnPutObject(Item)
            End SyncLock
        End Sub

        '''<summary>
        ''' Internal Dequeue helper method.
        '''</summary>
        ''' <returns>Item The object to dequeue.</returns>
        Protected Function GetObject() As T
            ' OnGetObject also runs under this lock, after the item has been taken out of the
            ' buffer.
            SyncLock mSyncRoot
                ' Get the queued object and increment the head,
                ' cycling the head around to the front of the array if necessary.
                ' Decrement mCount and set or reset the wait events as necessary.
                Dim Item As T = mBuffer(mHead)
                ' Clearing the slot stops the buffer from keeping the dequeued item alive.
                mBuffer(mHead) = Nothing
                mHead = (mHead + 1) Mod mSize
                mCount -= 1
                ' mCount = mSize - 1 right after the decrement means the queue was full before
                ' this call, so blocked enqueuers are released.
                If (mCount = mSize - 1) Then
                    ' Queue is not full
                    mWaitEnqueue.Set()
                End If
                If (mCount = 0) Then
                    ' Queue is empty
                    mWaitDequeue.Reset()
                End If
                ' Call the OnGetObject virtual method
                OnGetObject(Item)
                Return Item
            End SyncLock
        End Function

#End Region

#Region " OnPutObject and OnGetObject Methods "

        ''' <summary>
        ''' This method is called by PutObject after an object is inserted into the queue.
        ''' </summary>
        ''' <param name="Item">Item to enqueue.</param>
        ''' <remarks>
        '''     No special meaning is assigned to this method. It is useful as a 
        '''     simple way to perform actions that need to happen whenever an 
        '''     object is enqueued. This allows descendant classes to add
        '''     pre/post element enqueue operations without having to worry
        '''     about the enqueueing logic itself. 
        ''' </remarks>
        Protected Overridable Sub OnPutObject(ByVal Item As T)
            ' default implementation does nothing
        End Sub

        ''' <summary>
        ''' This method is called by GetObject after an object is removed from the queue.
        ''' </summary>
        ''' <param name="Item">Object to dequeue.</param>
        ''' <remarks>
        '''    No special meaning is assigned to this method. It is useful as a 
        '''    simple way to perform actions that need to happen whenever an 
        '''    object is dequeued. This allows descendant classes to add
        '''    pre/post element dequeue operations without having to worry
        '''    about the dequeueing logic itself. 
        ''' </remarks>
        Protected Overridable Sub OnGetObject(ByVal Item As T)
            ' default implementation does nothing
        End Sub

#End Region

#Region " Helper Wait Function "

        ''' <summary>
        ''' Waits for a wait handle (an event) to be set. Useful for making sure that we can
        ''' perform a normal enqueue or dequeue operation.
        ''' </summary>
        ''' <param name="mre">Wait ManualResetEvent.</param>
        ''' <param name="millisecondsTimeout">Total milliseconds to wait.</param>
        ''' <returns></returns>
        Protected Function WaitOnManualResetEvent(ByVal mre As ManualResetEvent, ByRef millisecondsTimeout As Integer) As Boolean
            ' If the timeout has run out
            If ((millisecondsTimeout <> -1) AndAlso (millisecondsTimeout <= 0)) Then
                ' -1 means wait without limit. Any other value of 0 or below means the time budget
                ' is used up, so a timeout of 0 never waits.
                Return False
            End If
            ' save time before wait
            Dim StartTime As Date = Date.Now
            ' Wait on event
            If Not mre.WaitOne(millisecondsTimeout, False) Then
                ' WaitOne returned False: the event stayed unsignaled for the whole remaining
                ' time.
                Return False
            End If
            ' Reduce the total number of milliseconds to wait for the wait handle to
            ' be set by the time already waited
            If millisecondsTimeout <> -1 Then
                ' Subtracts the elapsed time in whole milliseconds. Example: a 500 ms budget with
                ' the event set after 120 ms leaves 380 for the next loop pass. Once the budget
                ' reaches 0 or less, the next call returns False without waiting.
                millisecondsTimeout -= CInt((Date.Now.Ticks - StartTime.Ticks) / TimeSpan.TicksPerMillisecond)
            End If
            ' True means only that the event was signaled. Callers re-test the count because
            ' another thread may have taken the slot or item first.
            Return True
        End Function

#End Region

    End Class
End Namespace
