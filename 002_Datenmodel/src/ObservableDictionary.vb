' Keeps a dictionary and an ObservableCollection of its values in step, so that bound views see
' additions and removals. The collection's change events are re-raised as this class's
' CollectionChanged. When Daten.isServer is set, writes run on the calling thread. Otherwise they
' are marshalled to the dispatcher of Daten.Instance(0) and block until applied. Every add or
' remove ends in _AddItem or _removeItem, the only places that touch both stores.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

Public Class ObservableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)

    Public Event CollectionChanged As NotifyCollectionChangedEventHandler
    Private WithEvents _DataCollection As New ObservableCollection(Of TValue)

    Property DataCollection As ObservableCollection(Of TValue)
        Get
            Return _DataCollection
        End Get
        Set(value As ObservableCollection(Of TValue))
            _DataCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Reading a missing key returns Nothing instead of throwing; setting goes through Add, so it
    ''' replaces the old value and notifies.
    ''' </summary>
    Default Overloads Property Item(key As TKey) As TValue
        Get
            If MyBase.ContainsKey(key) Then

                Return MyBase.Item(key)
            Else
                Return Nothing

            End If
        End Get
        Set(ByVal Value As TValue)
            Add(key, Value)
        End Set
    End Property

    Overloads Sub Add(key As TKey, value As TValue)
        If Daten.isServer Then
            Dim paar As New List(Of Object)
            paar.Add(key)
            paar.Add(value)
            _AddItem(paar)
        Else
            _Add(key, value)
        End If
    End Sub

    Private Sub _Add(key As TKey, value As TValue)
        Dim shell = Daten.Instance(0).Dispatcher
        Dim paar As New List(Of Object)
        paar.Add(key)
        paar.Add(value)
        ' With no dispatcher, or when already on its thread, the change is applied directly.
        If shell Is Nothing OrElse shell.CheckAccess() Then
            _AddItem(paar)
        Else
            ' Invoke blocks until the UI thread has applied the change. The priority overload (Send,
            ' as Invoke(Action) uses) is the one Mono's WindowsBase also has.
            shell.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Action(Sub() _AddItem(paar)))
        End If
    End Sub
    ''' <summary>
    ''' The key and value travel as a List(Of Object) so one lambda can carry both, and are cast
    ''' back here.
    ''' </summary>
    Private Sub _AddItem(paar As List(Of Object))
        Dim key = CType(paar(0), TKey)
        Dim value = CType(paar(1), TValue)
        ' The old value is removed from the collection first, so overwriting a key does not leave
        ' a stale entry behind.
        If MyBase.ContainsKey(key) Then
            Me.DataCollection.Remove(MyBase.Item(key))
        End If
        MyBase.Item(key) = value
        ' A Nothing value is stored in the dictionary but not in the collection, so the collection
        ' can hold fewer entries than the dictionary.
        If value Is Nothing Then Exit Sub
        Me.DataCollection.Add(value)
    End Sub
    ''' <summary>
    ''' Unlike Add and Remove, this clears both stores on the calling thread.
    ''' </summary>
    Overloads Sub Clear()
        MyBase.Clear()
        Me.DataCollection.Clear()
    End Sub


    Overloads Sub Remove(Key As TKey)

        If Daten.isServer Then
            _removeItem(Key)
        Else
            _Remove(Key)
        End If

    End Sub
    Private Sub _Remove(Key As TKey)
        Dim shell = Daten.Instance(0).Dispatcher
        If shell Is Nothing OrElse shell.CheckAccess() Then
            _removeItem(Key)
        Else
            ' Re-enters _Remove on the dispatcher thread, where CheckAccess succeeds.
            shell.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Action(Sub() _Remove(Key)))
        End If

    End Sub
    Private Sub _removeItem(Key As TKey)
        ' MyBase.Item throws for an absent key before either store is changed.
        Me.DataCollection.Remove(MyBase.Item(Key))
        MyBase.Remove(Key)
    End Sub
    ''' <summary>
    ''' Update einträge welche zu einem Zufriffdan zu einme Update der UI führen
    ''' </summary>
    ''' <param name="Key"></param>
    Overloads Sub Update(Key As TKey)
        If Daten.isServer Then Exit Sub
        _Update(Key)

    End Sub
    Private Sub _Update(Key As TKey)
        Dim shell = Daten.Instance(0).Dispatcher
        If shell Is Nothing OrElse shell.CheckAccess() Then
            If MyBase.ContainsKey(Key) Then
                ' Typing the value as Object makes OnPropertyChanged a late-bound call, so any
                ' stored value must expose it with a property-name argument.
                Dim ding = CType(MyBase.Item(Key), Object)
                ' Automatische Benachrichtigung durch neuen Wert
                Dim Eigenschaften() As Reflection.PropertyInfo
                Eigenschaften = ding.GetType.GetProperties()
                For Each eigenschaft In Eigenschaften
                    ' The indexer "Item" and the properties "Error" and "Tabelle" are skipped and
                    ' get no notification.
                    If eigenschaft.Name = "Item" Or eigenschaft.Name = "Error" Or eigenschaft.Name = "Tabelle" Then Continue For
                    ding.OnPropertyChanged(eigenschaft.Name)
                Next

            End If
        Else
            shell.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Action(Sub() _Update(Key)))
        End If

    End Sub

    Private Sub _DataCollection_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _DataCollection.CollectionChanged
        RaiseEvent CollectionChanged(sender, e)
    End Sub
End Class
