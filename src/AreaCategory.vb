' Tracks which seats across a group of areas are selected, against a target number of seats to
' allocate. AreaCategory owns an AreaCollection and listens to its CollectionChanged to subscribe
' to each area added and unsubscribe from each area removed. Through that subscription it receives
' every seat change that Area re-raises, adds a seat to m_lstAllocatedSeats when it turns
' Reserved, drops it when it turns to any other status, and raises SelectedSeats when the list
' changes. The allocated and not-allocated counts are read from that list. AreaCategoryCollection
' is a generic list wrapper that raises CollectionChanging and CollectionChanged around each
' mutation.
Imports garraVo.Seat
Imports System.ComponentModel
Imports System.Web.Script.Serialization

<Serializable()> Public Class AreaCategory
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' NonSerialized keeps subscribers out of serialization, so a deserialized category starts with
    ''' no listeners.
    ''' </summary>
    <NonSerialized()> Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private m_objTag As Object


    ''' <summary>
    ''' Seats currently selected, in the order they became Reserved and without duplicates;
    ''' SelectedSeats hands out this same list.
    ''' </summary>
    Private m_lstAllocatedSeats As List(Of Seat)

    Private m_strAreaCategoryCode As String
    ''' <summary>
    ''' Declared WithEvents, but no Handles clause is used; subscription is done with AddHandler in
    ''' the constructor and in the Areas setter.
    ''' </summary>
    Private WithEvents m_Areas As New AreaCollection
    Private m_intSeatsToAllocateCount As Integer

    Public Sub New()
        ' create a list to hold the allocated seats
        m_lstAllocatedSeats = New List(Of Seat)

        ' listen out for any changes to the sub areas, e.g when a seat is
        ' selected/deselected as a way of flagging that a ticket purchase processor
        ' can allocate seating outside of the generic seating in this category.
        AddHandler m_Areas.CollectionChanged, New CollectionChangeEventHandler(AddressOf OnAreasChanged)
    End Sub

    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Add hooks the area and any other action unhooks it. Refresh events raised by Clear carry no
    ''' Element, so TryCast yields Nothing and the handler does nothing.
    ''' </summary>
    Private Sub OnAreasChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        Dim objArea As Area

        objArea = TryCast(e.Element, Area)
        If objArea IsNot Nothing Then

            If e.Action = CollectionChangeAction.Add Then
                AddHandler objArea.PropertyChanged, AddressOf OnAreaChanged
            Else
                RemoveHandler objArea.PropertyChanged, AddressOf OnAreaChanged
            End If

        End If

    End Sub

    ''' <summary>
    ''' Only seat notifications get past the TryCast: Area re-raises seat changes with the seat as
    ''' sender and the name "Seat", while the area's own notifications have the area as sender and
    ''' are ignored. ToLower needs a PropertyName that is not Nothing.
    ''' </summary>
    Private Sub OnAreaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim objSeat As Seat

        objSeat = TryCast(sender, Seat)
        If objSeat IsNot Nothing Then

            Dim intIndex As Integer

            ' Looked up once, so both branches know whether the seat is already tracked; this is
            ' what keeps the list free of duplicates.
            intIndex = m_lstAllocatedSeats.IndexOf(objSeat)

            Select Case e.PropertyName.ToLower
                Case "seats", "seat"
                    Select Case objSeat.Status
                        Case SeatStatus.Reserved   ' when a seat is selected...
                            If intIndex = -1 Then
                                m_lstAllocatedSeats.Add(objSeat)
                                ' Raised only when the list actually changed, so repeated Reserved
                                ' notifications for one seat raise nothing more.
                                OnPropertyChanged("SelectedSeats")
                            End If
                        Case Else   ' when the seat is deselected...
                            If intIndex > -1 Then
                                m_lstAllocatedSeats.RemoveAt(intIndex)
                                OnPropertyChanged("SelectedSeats")
                            End If
                    End Select


            End Select
        End If

    End Sub

    ''' <summary>
    ''' Same bookkeeping as OnAreaChanged, but it matches a seat's own "status" property name rather
    ''' than the re-raised "Seat", and it raises no SelectedSeats change.
    ''' </summary>
    Friend Sub OnSeatChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim objSeat As Seat

        objSeat = TryCast(sender, Seat)
        If objSeat IsNot Nothing Then

            Dim intIndex As Integer

            intIndex = m_lstAllocatedSeats.IndexOf(objSeat)

            Select Case e.PropertyName.ToLower
                Case "status"
                    Select Case objSeat.Status
                        Case SeatStatus.Reserved   ' when a seat is selected...
                            If intIndex = -1 Then
                                m_lstAllocatedSeats.Add(objSeat)
                            End If
                        Case Else   ' when the seat is deselected...
                            If intIndex > -1 Then
                                m_lstAllocatedSeats.RemoveAt(intIndex)
                            End If
                    End Select
            End Select
        End If

    End Sub

    <ScriptIgnore()> _
    Public Property Areas As AreaCollection
        Get
            Return m_Areas
        End Get
        Set(ByVal value As AreaCollection)
            ' The handler moves from the old collection to the new one; areas already inside the
            ' new collection get no AddHandler here, only areas added to it afterwards.
            RemoveHandler m_Areas.CollectionChanged, AddressOf OnAreasChanged
            m_Areas = value
            AddHandler m_Areas.CollectionChanged, AddressOf OnAreasChanged
        End Set
    End Property

    Public Property AreaCategoryCode As String
        Get
            Return m_strAreaCategoryCode
        End Get
        Set(ByVal value As String)
            m_strAreaCategoryCode = value
        End Set
    End Property

    Public Property SeatsToAllocate As Integer
        Get
            Return m_intSeatsToAllocateCount
        End Get
        Set(ByVal value As Integer)
            m_intSeatsToAllocateCount = value
        End Set
    End Property

    <ScriptIgnore()> _
    Public ReadOnly Property SeatsAllocatedCount As Integer
        Get
            Return m_lstAllocatedSeats.Count
        End Get
    End Property

    Public ReadOnly Property SeatsNotAllocatedCount As Integer
        Get
            ' Not clamped: with SeatsToAllocate 4 and 1 seat selected it gives 3, and with 2 to
            ' allocate and 3 selected it gives -1.
            Return (m_intSeatsToAllocateCount - m_lstAllocatedSeats.Count)
        End Get
    End Property

    <ScriptIgnore()> _
    Public ReadOnly Property SelectedSeats As List(Of Seat)
        Get
            ' Returns the internal list itself, so callers that change it also change the tracking
            ' behind the counts above.
            Return m_lstAllocatedSeats
        End Get
    End Property

    <ScriptIgnore()> _
    Public Property Tag As Object
        Get
            Return m_objTag
        End Get
        Set(ByVal value As Object)
            m_objTag = value
        End Set
    End Property

End Class

''' <summary>
''' Same event pattern as AreaCollection, but it implements only the generic IList and is not marked
''' Serializable.
''' </summary>
Public Class AreaCategoryCollection
    Implements IList(Of AreaCategory)

    Public Event CollectionChanging As CollectionChangeEventHandler
    Public Event CollectionChanged As CollectionChangeEventHandler

    Protected Sub OnCollectionChanging(ByVal e As CollectionChangeEventArgs)
        RaiseEvent CollectionChanging(Me, e)
    End Sub

    Protected Sub OnCollectionChanged(ByVal e As CollectionChangeEventArgs)
        RaiseEvent CollectionChanged(Me, e)
    End Sub

    Private m_List As New List(Of AreaCategory)

    Public Sub Add(item As AreaCategory) Implements System.Collections.Generic.ICollection(Of AreaCategory).Add
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Add, item)

        OnCollectionChanging(e)
        m_List.Add(item)
        OnCollectionChanged(e)

    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of AreaCategory).Clear
        ' Refresh with Element Nothing, because no single category is named.
        OnCollectionChanging(New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
        m_List.Clear()
        OnCollectionChanged(New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
    End Sub

    Public Function Contains(item As AreaCategory) As Boolean Implements System.Collections.Generic.ICollection(Of AreaCategory).Contains
        Return m_List.Contains(item)
    End Function

    Public Sub CopyTo(array() As AreaCategory, arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of AreaCategory).CopyTo
        m_List.CopyTo(array, arrayIndex)
    End Sub

    Public Shadows ReadOnly Property Count As Integer Implements System.Collections.Generic.ICollection(Of AreaCategory).Count
        Get
            Return m_List.Count
        End Get
    End Property

    Public Shadows ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of AreaCategory).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Shadows Function Remove(item As AreaCategory) As Boolean Implements System.Collections.Generic.ICollection(Of AreaCategory).Remove
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Remove, item)

        ' CollectionChanging fires even when the category is absent; CollectionChanged fires only
        ' when it was removed.
        OnCollectionChanging(e)
        If m_List.Remove(item) Then
            OnCollectionChanged(e)
            Return True
        Else
            Return False
        End If
    End Function

    Public Shadows Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of AreaCategory) Implements System.Collections.Generic.IEnumerable(Of AreaCategory).GetEnumerator
        Return m_List.GetEnumerator
    End Function


    Public Shadows Function IndexOf(item As AreaCategory) As Integer Implements System.Collections.Generic.IList(Of AreaCategory).IndexOf
        Return m_List.IndexOf(item)
    End Function

    Public Shadows Sub Insert(index As Integer, item As AreaCategory) Implements System.Collections.Generic.IList(Of AreaCategory).Insert
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Add, item)

        OnCollectionChanging(e)
        m_List.Insert(index, item)
        OnCollectionChanged(e)
    End Sub

    Public Shadows Default Property Item(index As Integer) As AreaCategory Implements System.Collections.Generic.IList(Of AreaCategory).Item
        Get
            Return m_List(index)
        End Get
        Set(value As AreaCategory)
            ' Same Remove-then-Add reporting as the AreaCollection indexer; assigning the same
            ' reference raises nothing.
            If m_List(index) IsNot value Then
                Dim eRemove As New CollectionChangeEventArgs(CollectionChangeAction.Remove, m_List(index))
                Dim eAdd As New CollectionChangeEventArgs(CollectionChangeAction.Add, value)

                OnCollectionChanging(eRemove)
                OnCollectionChanging(eAdd)
                m_List(index) = value
                OnCollectionChanged(eRemove)
                OnCollectionChanged(eAdd)
            End If
        End Set
    End Property

    Public Shadows Sub RemoveAt(index As Integer) Implements System.Collections.Generic.IList(Of AreaCategory).RemoveAt
        ' Reading m_List(index) first makes a bad index throw before any event, and the same event
        ' object then goes to both events.
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Remove, m_List(index))

        OnCollectionChanging(e)
        m_List.RemoveAt(index)
        OnCollectionChanged(e)
    End Sub


    Public Shadows Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_List.GetEnumerator
    End Function
End Class
