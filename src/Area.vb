' Models a seating area as a rectangular grid: Area keeps a RowCollection of Row objects sized by
' RowCount and ColumnCount, and each Row holds column-indexed Seat slots that may be empty.
' AddSeat and RemoveSeat keep a seat's back-reference and row and column indices in step with its
' slot, and subscribe or unsubscribe the area to the seat's PropertyChanged. Seat changes are
' re-raised from the area's own PropertyChanged with the seat as sender, which is how an owning
' AreaCategory learns of selections. AreaCollection wraps a List(Of Area) and raises
' CollectionChanging before and CollectionChanged after each mutation, so listeners can hook and
' unhook areas.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization

''' <summary>
''' PropertyChanged carries two kinds of notification: the area's own property names (AreaCategory,
''' AreaCategoryCode) with the area as sender, and re-raised seat changes named "Seat" with the seat
''' as sender, so listeners must check the sender's type to tell them apart.
''' </summary>
<Serializable()> Public Class Area
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Holds the area's position; Left and Top read and write its X and Y, and those setters raise
    ''' no PropertyChanged, so listeners are not told when the area moves.
    ''' </summary>
    Protected m_rctBounds As RectangleF

    <ScriptIgnore()> Public Property Left As Single
        Get
            Return m_rctBounds.X
        End Get
        Set(value As Single)
            If m_rctBounds.X <> value Then
                m_rctBounds.X = value
            End If
        End Set
    End Property

    <ScriptIgnore()> Public Property Top As Single
        Get
            Return m_rctBounds.Y
        End Get
        Set(value As Single)
            If m_rctBounds.Y <> value Then
                m_rctBounds.Y = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The row and column counts are stored apart from m_Rows.Count; the RowCount and ColumnCount
    ''' setters call UpdateSeats before storing, so the grid is already resized when the new count
    ''' becomes visible.
    ''' </summary>
    Private m_Rows As New RowCollection
    Private m_intRowCount As Integer
    Private m_intColumnCount As Integer

    ''' <summary>
    ''' RowCount is set first while m_intColumnCount is still 0, so the first row is created and
    ''' handed SetColumnCount(0); setting ColumnCount to 1 then calls UpdateSeats(1, 1), which
    ''' passes 1 to that same row, leaving a new area as a 1 by 1 grid.
    ''' </summary>
    Public Sub New()
        RowCount = 1
        ColumnCount = 1
    End Sub

    <ScriptIgnore()> Public Property RowCount As Integer
        Get
            Return m_intRowCount
        End Get
        Set(value As Integer)
            ' Zero and negatives are rejected before anything changes, so the grid always keeps at
            ' least one row.
            If value < 1 Then
                Throw New ArgumentOutOfRangeException("value", "RowCount must be a positive integer")
            End If

            ' Setting the current value does nothing; otherwise the existing column count is
            ' passed so that only the number of rows changes.
            If m_intRowCount <> value Then
                UpdateSeats(m_intColumnCount, value)

                m_intRowCount = value
            End If
        End Set
    End Property

    Public Property ColumnCount As Integer
        Get
            Return m_intColumnCount
        End Get
        Set(value As Integer)
            If value < 1 Then
                Throw New ArgumentOutOfRangeException("value", "ColumnCount must be a positive integer")
            End If


            ' Passes the current row count, so UpdateSeats keeps the rows as they are and only
            ' gives every row the new column count.
            If m_intColumnCount <> value Then
                UpdateSeats(value, m_intRowCount)

                m_intColumnCount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the area's own collection, not a copy; RowCount is only kept in step with it when
    ''' changes go through RowCount and ColumnCount.
    ''' </summary>
    Public ReadOnly Property Rows As RowCollection
        Get
            Return m_Rows
        End Get
    End Property

    ''' <summary>
    ''' Default indexer: area(row, column) looks up the row first and then the column within that
    ''' row's Seats; a slot cleared by RemoveSeat holds Nothing.
    ''' </summary>
    <ScriptIgnore()> Default Public ReadOnly Property Seats(row As Integer, column As Integer) As Seat
        Get
            Return m_Rows(row).Seats(column)
        End Get
    End Property

    ''' <summary>
    ''' Brings m_Rows to exactly rows entries and then calls SetColumnCount(columns) on every row,
    ''' old and new. Example: going from 3 rows to 5 with 4 columns appends two new rows and then
    ''' passes 4 to all five; going from 5 rows to 2 drops the last three rows.
    ''' </summary>
    Private Sub UpdateSeats(ByVal columns As Integer, ByVal rows As Integer)

        If m_Rows.Count <> rows Then

            ' add rows as necessary
            Dim objRow As Row

            While m_Rows.Count < rows
                ' Each new row is given this area as its owner.
                objRow = New Row(Me)
                m_Rows.Add(objRow)
            End While


            ' remove any unnecessary rows (i.e. if we're reducing
            ' the number of rows)
            While m_Rows.Count > rows
                ' Rows are removed from the end, so rows at lower indices keep their position and
                ' their seats.
                m_Rows.RemoveAt(m_Rows.Count - 1)
            End While

        End If

        ' now the area has the correct number of rows
        Dim objRowToSet As Row

        ' Runs even when the row count is unchanged, which is how a ColumnCount change reaches
        ' every row.
        For Each objRowToSet In m_Rows

            ' fix the seats for each row
            objRowToSet.SetColumnCount(columns)


        Next objRowToSet

    End Sub

    Private m_AreaCategory As AreaCategory

    ''' <summary>
    ''' Re-raises with the seat, not the area, as sender and with the fixed name "Seat" whichever
    ''' seat property changed; AreaCategory.OnAreaChanged depends on both to recognise a seat change
    ''' and read its Status.
    ''' </summary>
    Private Sub OnSeatChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        ' the seat/s in this area has/have changed, so fire an event
        RaiseEvent PropertyChanged(sender, New PropertyChangedEventArgs("Seat"))
    End Sub

    ''' <summary>
    ''' Puts the seat at the given row and column, and re-raises its changes through OnSeatChanged.
    ''' </summary>
    Public Sub AddSeat(ByVal row As Integer, ByVal column As Integer, ByVal seat As Seat)
        ' Writes straight into the row's slot without checking or changing RowCount and
        ' ColumnCount, so row and column must already lie inside the grid.
        m_Rows(row)._Seats(column) = seat
        ' The back-reference and indices are stored here so that RemoveSeat can later find the
        ' slot from the seat alone.
        seat._Area = Me
        seat._RowIndex = row
        seat._ColumnIndex = column
        AddHandler seat.PropertyChanged, AddressOf OnSeatChanged
    End Sub

    ''' <summary>
    ''' Takes the seat out of its slot; its area becomes Nothing and its indices -1.
    ''' </summary>
    Public Sub RemoveSeat(ByVal seat As Seat)
        ' The slot is found through the seat's own indices before they are reset to -1 below;
        ' swapping this order would look up row -1.
        m_Rows(seat.RowIndex)._Seats(seat.ColumnIndex) = Nothing
        RemoveHandler seat.PropertyChanged, AddressOf OnSeatChanged
        seat._Area = Nothing
        seat._RowIndex = -1
        seat._ColumnIndex = -1
    End Sub

    ''' <summary>
    ''' A seat's PropertyChanged is not serialized, so a copied area hooks its seats again.
    ''' </summary>
    <System.Runtime.Serialization.OnDeserialized()> Private Sub OnDeserialized(ByVal context As System.Runtime.Serialization.StreamingContext)
        For Each objRow As Row In m_Rows
            For Each objSeat As Seat In objRow.Seats
                ' Empty slots hold Nothing and are skipped.
                If objSeat IsNot Nothing Then AddHandler objSeat.PropertyChanged, AddressOf OnSeatChanged
            Next
        Next
    End Sub

    <ScriptIgnore()> Public Property AreaCategory As AreaCategory
        Get
            Return m_AreaCategory
        End Get
        Set(ByVal value As AreaCategory)
            ' Raises PropertyChanged with the area as sender on every assignment, even when the
            ' value is unchanged.
            m_AreaCategory = value

            OnPropertyChanged("AreaCategory")
        End Set
    End Property

    <ScriptIgnore()> Public ReadOnly Property NumberOfSeats As Integer
        Get
            ' Counts grid positions, not filled slots: a grid of 4 columns and 3 rows gives 12
            ' even if some slots hold Nothing.
            Return m_intColumnCount * m_intRowCount
        End Get
    End Property

    Private m_strAreaCategoryCode As String
    Public Property AreaCategoryCode As String
        Get
            Return m_strAreaCategoryCode
        End Get
        Set(value As String)
            m_strAreaCategoryCode = value

            ' Like AreaCategory, this raises on every assignment; AreaNumber and the description
            ' and flag properties below raise nothing.
            OnPropertyChanged("AreaCategoryCode")
        End Set
    End Property

    Private m_intAreaNumber As Integer
    Public Property AreaNumber As Integer
        Get
            Return m_intAreaNumber
        End Get
        Set(value As Integer)
            m_intAreaNumber = value
        End Set
    End Property

    Private m_strAreaDescription As String
    <ScriptIgnore()> Public Property AreaDescription As String
        Get
            Return m_strAreaDescription
        End Get
        Set(value As String)
            m_strAreaDescription = value
        End Set
    End Property

    Private m_strAreaDescriptionAlt As String
    <ScriptIgnore()> Public Property AreaDescriptionAlt As String
        Get
            Return m_strAreaDescriptionAlt
        End Get
        Set(value As String)
            m_strAreaDescriptionAlt = value
        End Set
    End Property

    Private m_blnIsAllocatedSeating As Boolean

    Public Property IsAllocatedSeating As Boolean
        Get
            Return m_blnIsAllocatedSeating
        End Get
        Set(value As Boolean)
            m_blnIsAllocatedSeating = value
        End Set
    End Property

    Private m_blnHasSofaSeatingEnabled As Boolean

    Public Property HasSofaSeatingEnabled As Boolean
        Get
            Return m_blnHasSofaSeatingEnabled
        End Get
        Set(value As Boolean)
            m_blnHasSofaSeatingEnabled = value
        End Set
    End Property

    Private m_objTag As Object

    ''' <summary>
    ''' Holds any caller object; Browsable(False) hides it from property grids, and ScriptIgnore
    ''' keeps it out of JavaScriptSerializer output.
    ''' </summary>
    <ScriptIgnore(), Browsable(False)> Public Property Tag As Object
        Get
            Return m_objTag
        End Get
        Set(ByVal value As Object)
            m_objTag = value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves a list of all the sofa seats in the area.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ScriptIgnore(), XmlIgnore()> _
    Public ReadOnly Property SofaSeats As List(Of Seat)
        Get
            ' Flattens every row's slots into one list with empty slots included, which is why the
            ' Nothing check below must come before IsSofaSeat is read; each call builds a new
            ' list, so changing it does not change the area.
            Dim colSeats As List(Of Seat) = (From r In Me.Rows From s In r.Seats Select s).ToList

            ' then filter the returned seats to include only those marked as sofa seats
            Return (From s In colSeats Where s IsNot Nothing AndAlso s.IsSofaSeat).ToList
        End Get
    End Property

    ''' <summary>
    ''' Retrieves a list of all the seats in the area whose seat type
    ''' relates to wheelchair booking. This includes companian seats
    ''' and special seats.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ScriptIgnore(), XmlIgnore()> _
    Public ReadOnly Property WheelchairRelatedSeats As List(Of Seat)
        Get
            ' Same flattening as SofaSeats, so empty slots are included here too.
            Dim colSeats As List(Of Seat) = (From r In Me.Rows From s In r.Seats Select s).ToList

            ' The test reads OriginalSeatStatus, not the current Status, and keeps seats whose
            ' value is Companion or Special.
            Return (From s In colSeats Where s IsNot Nothing AndAlso (s.OriginalSeatStatus = SeatStatus.Companion Or s.OriginalSeatStatus = SeatStatus.Special)).ToList
        End Get
    End Property
End Class

''' <summary>
''' Wraps a private List(Of Area) behind both the generic and non-generic IList; each single-item
''' change carries the area as the event's Element, so listeners know which area to hook or unhook.
''' </summary>
<Serializable()> Public Class AreaCollection
    Implements System.Collections.Generic.IList(Of Area)
    Implements System.Collections.IList

    Public Event CollectionChanging As CollectionChangeEventHandler
    Public Event CollectionChanged As CollectionChangeEventHandler

    Protected Sub OnCollectionChanging(ByVal e As CollectionChangeEventArgs)
        RaiseEvent CollectionChanging(Me, e)
    End Sub

    Protected Sub OnCollectionChanged(ByVal e As CollectionChangeEventArgs)
        RaiseEvent CollectionChanged(Me, e)
    End Sub

    Private m_List As New List(Of Area)

    Public Sub Add(item As Area) Implements ICollection(Of Area).Add

        ' The same event object is passed to both the Changing and the Changed event.
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Add, item)

        OnCollectionChanging(e)
        m_List.Add(item)
        OnCollectionChanged(e)


    End Sub

    Public Function Contains(item As Area) As Boolean Implements ICollection(Of Area).Contains
        Return m_List.Contains(item)
    End Function

    Public Sub CopyTo(array() As Area, arrayIndex As Integer) Implements ICollection(Of Area).CopyTo
        m_List.CopyTo(array, arrayIndex)
    End Sub


    Public Function IndexOf(item As Area) As Integer Implements IList(Of Area).IndexOf
        Return m_List.IndexOf(item)
    End Function

    Public Sub Insert(index As Integer, item As Area) Implements IList(Of Area).Insert

        ' Reported as an Add; the event does not carry the insertion index.
        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Add, item)

        OnCollectionChanging(e)
        m_List.Insert(index, item)
        OnCollectionChanged(e)

    End Sub

    Default Public Shadows Property Item(index As Integer) As Area Implements System.Collections.Generic.IList(Of Area).Item
        Get
            Return m_List(index)
        End Get
        Set(value As Area)
            ' Assigning the same reference raises nothing. Otherwise the swap is reported as a
            ' Remove of the old area and then an Add of the new one, both before and after the
            ' write, so a listener such as AreaCategory unhooks the old area and hooks the new
            ' one.
            If m_List(index) IsNot value Then
                Dim objOld As Area = Me(index)

                Dim eRemove As New CollectionChangeEventArgs(CollectionChangeAction.Remove, objOld)
                Dim eAdd As New CollectionChangeEventArgs(CollectionChangeAction.Add, value)

                OnCollectionChanging(eRemove)
                OnCollectionChanging(eAdd)
                m_List(index) = value
                OnCollectionChanged(eRemove)
                OnCollectionChanged(eAdd)
            End If
        End Set
    End Property

    Public Shadows Function Remove(item As Area) As Boolean Implements System.Collections.Generic.ICollection(Of Area).Remove

        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Remove, item)

        ' CollectionChanging is raised even when the area is not in the list; CollectionChanged
        ' only when it was actually removed.
        OnCollectionChanging(e)
        If m_List.Remove(item) Then
            OnCollectionChanged(e)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the index the area lands at, which is the count before adding, e.g. 3 for a list of
    ''' three. Nothing and non-Area values both give Nothing from TryCast and throw
    ''' InvalidCastException.
    ''' </summary>
    Private Function Add1(item As Object) As Integer Implements System.Collections.IList.Add
        Dim objToAdd As Area = TryCast(item, Area)
        If objToAdd IsNot Nothing Then
            Dim i As Integer = m_List.Count
            Add(objToAdd)
            Return i
        Else
            Throw New InvalidCastException
        End If
    End Function

    ''' <summary>
    ''' Non-Area values and Nothing report not found here and give -1 in IndexOf1, rather than
    ''' throwing as Add1 and Insert1 do.
    ''' </summary>
    Private Function Contains1(item As Object) As Boolean Implements System.Collections.IList.Contains
        Dim objToTest As Area = TryCast(item, Area)
        Return (objToTest IsNot Nothing AndAlso m_List.Contains(objToTest))
    End Function

    Private Function IndexOf1(item As Object) As Integer Implements System.Collections.IList.IndexOf
        Dim objToTest As Area = TryCast(item, Area)
        If objToTest IsNot Nothing Then
            Return m_List.IndexOf(objToTest)
        Else
            Return -1
        End If
    End Function

    Private Sub Insert1(index As Integer, item As Object) Implements System.Collections.IList.Insert
        Dim objToTest As Area = TryCast(item, Area)
        If objToTest IsNot Nothing Then
            Insert(index, objToTest)
        Else
            Throw New InvalidCastException
        End If
    End Sub

    Private ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Private Shadows Property Item1(index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return m_List(index)
        End Get
        Set(value As Object)
            Dim objToTest As Area = TryCast(value, Area)
            If objToTest IsNot Nothing Then
                ' Goes through the typed indexer, so the same Remove and Add events are raised.
                Me(index) = objToTest
            Else
                Throw New InvalidCastException
            End If
        End Set
    End Property

    Private Sub Remove1(item As Object) Implements System.Collections.IList.Remove
        Dim objItem As Area = TryCast(item, Area)
        If objItem IsNot Nothing Then
            Remove(objItem)
        Else
            Throw New InvalidCastException
        End If
    End Sub

    Public Shadows Sub RemoveAt(index As Integer) Implements System.Collections.Generic.IList(Of Area).RemoveAt, System.Collections.IList.RemoveAt

        ' The area is read first, so a bad index throws before any event is raised.
        Dim objArea As Area = m_List(index)

        Dim e As New CollectionChangeEventArgs(CollectionChangeAction.Remove, objArea)

        OnCollectionChanging(e)
        m_List.RemoveAt(index)

        OnCollectionChanged(New CollectionChangeEventArgs(CollectionChangeAction.Remove, objArea))

    End Sub

    Public Shadows Sub Clear() Implements System.Collections.Generic.ICollection(Of Area).Clear, System.Collections.IList.Clear
        ' Reported as a single Refresh whose Element is Nothing, because no single area is named.
        OnCollectionChanging(New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
        m_List.Clear()
        OnCollectionChanged(New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
    End Sub

    Public Shadows ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of Area).IsReadOnly, System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    Private Sub CopyTo1(array As Array, arrayIndex As Integer) Implements System.Collections.ICollection.CopyTo
        m_List.CopyTo(array, arrayIndex)
    End Sub

    Public Shadows ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of Area).Count, System.Collections.ICollection.Count
        Get
            Return m_List.Count
        End Get
    End Property

    Private ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            ' Hands out the inner list's synchronisation object.
            Return CType(m_List, ICollection).SyncRoot
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Area) Implements System.Collections.Generic.IEnumerable(Of Area).GetEnumerator
        Return m_List.GetEnumerator
    End Function

    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_List.GetEnumerator
    End Function
End Class
