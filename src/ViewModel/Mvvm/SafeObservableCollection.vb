Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Threading

Namespace ViewModel.Mvvm

    ''' <summary>
    ''' Writes from other threads are posted to the creating thread's dispatcher, and a
    ''' ReaderWriterLock guards every access to the backing list.
    ''' </summary>
    Public Class SafeObservableCollection(Of T)
        Implements IList(Of T)
        Implements INotifyCollectionChanged

        ' The private internal backing collection object.
        Private _collection As List(Of T) = New List(Of T)()
        Private _dispatcher As Dispatcher
        Private _isReadOnly As Boolean = False

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

        ''' <summary>
        ''' Dispatcher.CurrentDispatcher makes a dispatcher for the calling thread if it has none,
        ''' so build this on the thread that runs the message loop; work posted to a thread with no
        ''' running loop never runs.
        ''' </summary>
        Public Sub New()
            ' Save off the dispatcher for the specific thread that will own this ObservableCollection.
            _dispatcher = Dispatcher.CurrentDispatcher
        End Sub

        ''' <summary>
        ''' Each value goes through Add, so one event is raised per item, and items added off the
        ''' owning thread are queued in order.
        ''' </summary>
        Public Sub AppendList(values As IEnumerable(Of T))
            For Each val As T In values
                Add(val)
            Next
        End Sub

        Public Sub Add(item As T) Implements ICollection(Of T).Add
            ' If the current thread is the thread that owns this collection 
            ' (i.e. you created it, so this object by extension is marshalled to it)
            If Thread.CurrentThread Is _dispatcher.Thread Then
                ' Call the actual method to modify the list.
                doAdd(item)
            Else
                ' Post the add operation to the queue of the dispatcher (Post == BeginInvoke).
                _dispatcher.BeginInvoke(Sub()
                                            ' Call the actual method to modify the list.
                                            doAdd(item)
                                        End Sub)
            End If
        End Sub

        Public Sub Clear() Implements ICollection(Of T).Clear
            ' If the current thread is the thread that owns this collection 
            ' (i.e. you created it, so this object by extension is marshalled to it)
            If Thread.CurrentThread Is _dispatcher.Thread Then
                ' Call the actual method to modify the list.
                doClear()
            Else
                ' Post the clear operation to the queue of the dispatcher (Post == BeginInvoke).
                _dispatcher.BeginInvoke(Sub()
                                            ' Call the actual method to modify the list.
                                            doClear()
                                        End Sub)
            End If
        End Sub

        ' Function responsible for doing the actual work necessary to modify 
        ' the backing collection.
        Private Sub doAdd(item As T)
            ' CollectionChanged handlers run while the writer lock is held, so reads from other
            ' threads wait until the handlers return.
            sync.AcquireWriterLock(Timeout.Infinite)
            Try
                ' Add the item to the backing collection.
                _collection.Add(item)

                ' Raise the CollectionChanged event to respond to actions (like binding updates) 
                ' whenever the underlying collection changes.
                RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))
            Finally
                sync.ReleaseWriterLock()
            End Try
        End Sub

        ' Function responsible for doing the actual work necessary to modify 
        ' the backing collection.
        Private Sub doClear()
            sync.AcquireWriterLock(Timeout.Infinite)
            Try
                ' Clear the backing collection..
                _collection.Clear()

                ' Raise the CollectionChanged event to respond to actions (like binding updates) 
                ' whenever the underlying collection changes.
                RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
            Finally
                sync.ReleaseWriterLock()
            End Try
        End Sub

        Public Function Contains(item As T) As Boolean Implements ICollection(Of T).Contains
            sync.AcquireReaderLock(Timeout.Infinite)
            Dim result As Boolean = _collection.Contains(item)
            sync.ReleaseReaderLock()
            Return result
        End Function

        Public Sub CopyTo(array() As T, arrayIndex As Integer) Implements ICollection(Of T).CopyTo
            ' This takes the writer lock, so it waits for every reader and writer to finish.
            sync.AcquireWriterLock(Timeout.Infinite)
            Try
                _collection.CopyTo(array, arrayIndex)
            Finally
                sync.ReleaseWriterLock()
            End Try
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection(Of T).Count
            Get
                sync.AcquireReaderLock(Timeout.Infinite)
                Dim result As Integer = _collection.Count
                sync.ReleaseReaderLock()
                Return result
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of T).IsReadOnly
            Get
                Return _isReadOnly
            End Get
        End Property

        Public Function Remove(item As T) As Boolean Implements ICollection(Of T).Remove
            ' Assume you do not remove the item, so default to false.
            Dim bRet As Boolean = False

            ' If the current thread is the thread that owns this collection 
            ' (i.e. you created it, so this object by extension is marshalled to it)
            If Thread.CurrentThread Is _dispatcher.Thread Then
                ' Call the actual method to modify the list.
                bRet = doRemove(item)
            Else
                ' Run the remove operation on the dispatcher's thread and wait for its result.
                bRet = CBool(_dispatcher.Invoke(New Func(Of T, Boolean)(AddressOf doRemove), item))
            End If

            ' Return the result.
            Return bRet
        End Function

        ''' <summary>
        ''' Enumerates a copy taken under the reader lock, so writes on the dispatcher thread do not
        ''' disturb it.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            sync.AcquireReaderLock(Timeout.Infinite)
            Try
                Return _collection.ToList().GetEnumerator()
            Finally
                sync.ReleaseReaderLock()
            End Try
        End Function

        Public Function IndexOf(item As T) As Integer Implements IList(Of T).IndexOf
            sync.AcquireReaderLock(Timeout.Infinite)
            Dim result As Integer = _collection.IndexOf(item)
            sync.ReleaseReaderLock()
            Return result
        End Function

        Public Sub Insert(index As Integer, item As T) Implements IList(Of T).Insert
            ' If the current thread is the thread that owns this collection 
            ' (i.e. you created it, so this object by extension is marshalled to it)
            If Thread.CurrentThread Is _dispatcher.Thread Then
                ' Call the actual method to modify the list.
                doInsert(index, item)
            Else
                ' Post the insert operation to the queue of the dispatcher (Post == BeginInvoke).
                _dispatcher.BeginInvoke(Sub()
                                            ' Call the actual method to modify the list.
                                            doInsert(index, item)
                                        End Sub)
            End If
        End Sub

        Default Public Property Item(index As Integer) As T Implements IList(Of T).Item
            Get
                sync.AcquireReaderLock(Timeout.Infinite)
                Try
                    Return _collection(index)
                Finally
                    sync.ReleaseReaderLock()
                End Try
            End Get
            Set(value As T)
                sync.AcquireWriterLock(Timeout.Infinite)
                ' An index at or past Count is ignored and leaves the list as it was. No
                ' CollectionChanged is raised here, even for a successful write.
                If _collection.Count = 0 OrElse _collection.Count <= index Then
                    sync.ReleaseWriterLock()
                Else
                    Try
                        _collection(index) = value
                    Finally
                        sync.ReleaseWriterLock()
                    End Try
                End If
            End Set
        End Property

        Public Sub RemoveAt(index As Integer) Implements IList(Of T).RemoveAt
            ' If the current thread is the thread that owns this collection 
            ' (i.e. you created it, so this object by extension is marshalled to it)
            If Thread.CurrentThread Is _dispatcher.Thread Then
                ' Call the actual method to modify the list.
                doRemoveAt(index)
            Else
                ' Post the remove operation to the queue of the dispatcher (Post == BeginInvoke).
                _dispatcher.BeginInvoke(Sub()
                                            ' Call the actual method to modify the list.
                                            doRemoveAt(index)
                                        End Sub)
            End If
        End Sub

        ' Explicit interface implementation
        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ' Function responsible for doing the actual work necessary to modify 
        ' the backing collection.
        Private Function doRemove(item As T) As Boolean
            sync.AcquireWriterLock(Timeout.Infinite)
            ' The index is taken before removing because the Remove event must carry the item's
            ' old position. List.Remove drops the first match, the same item IndexOf found.
            Dim idx As Integer = _collection.IndexOf(item)
            If idx = -1 Then
                ' don't raise Remove event
                sync.ReleaseWriterLock()
                Return False
            End If

            Try
                ' Remove the item from the backing list, saving whether it succeeded or not.
                Dim bRet As Boolean = _collection.Remove(item)

                ' If the backing collection changed (i.e. the remove succeeded) raise the CollectionChanged event.
                If bRet Then
                    ' Raise the CollectionChanged event to respond to actions (like binding updates) 
                    ' whenever the underlying collection changes.
                    RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item, idx))
                End If

                ' Return the result.
                Return bRet
            Finally
                sync.ReleaseWriterLock()
            End Try
        End Function

        Private Sub doInsert(index As Integer, item As T)
            sync.AcquireWriterLock(Timeout.Infinite)
            Try
                ' Insert the item in the backing list.
                _collection.Insert(index, item)

                ' Raise the CollectionChanged event to respond to actions (like binding updates) 
                ' whenever the underlying collection changes.
                RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item, index))
            Finally
                sync.ReleaseWriterLock()
            End Try
        End Sub

        Private Sub doRemoveAt(index As Integer)
            sync.AcquireWriterLock(Timeout.Infinite)
            ' Exit if list is empty
            If _collection.Count = 0 OrElse _collection.Count <= index Then
                sync.ReleaseWriterLock()
            Else
                Try
                    ' Remove the item at the specified index.
                    _collection.RemoveAt(index)

                    ' Raise the CollectionChanged event to respond to actions (like binding updates) 
                    ' whenever the underlying collection changes.
                    RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
                Finally
                    sync.ReleaseWriterLock()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shared by all readers and writers of _collection; every acquire here is paired with a
        ''' release on each path.
        ''' </summary>
        Private sync As New ReaderWriterLock

    End Class
End Namespace
