' Holds an ordered list of seats that belong together. The list is built with Add and AddRange,
' and read by index or by enumeration. Seat uses it to list the row and column of each member
' seat. Nothing here checks for duplicates, and no member removes seats.
Option Strict On
Option Explicit On
Option Infer Off

<Serializable()> _
Public Class SeatGroup
    Implements IEnumerable(Of Seat)

#Region " Members "

    Private m_lstSeats As List(Of Seat)

#End Region

#Region " Constructor "

    Public Sub New()

        m_lstSeats = New List(Of Seat)

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Seat(ByVal Index As Integer) As Seat
        Get
            ' Throws when Index is outside 0 to SeatCount - 1.
            Return m_lstSeats(Index)
        End Get
    End Property

    Public ReadOnly Property SeatCount() As Integer
        Get
            Return m_lstSeats.Count
        End Get
    End Property

#End Region

#Region " Functions "

    Public Sub Add(ByVal Item As Seat)

        m_lstSeats.Add(Item)

    End Sub

    Public Sub AddRange(ByVal Collection As IEnumerable(Of Seat))

        ' AddRange appends in enumeration order and keeps duplicates; a Nothing collection throws.
        m_lstSeats.AddRange(Collection)

    End Sub

    ''' <summary>
    ''' The index is returned boxed as Object and is -1 when the seat is not in the list.
    ''' </summary>
    Public Function IndexOf(ByVal Item As Seat) As Object

        Return m_lstSeats.IndexOf(Item)

    End Function

    ''' <summary>
    ''' Returns an enumerator used to iterate thru the collection.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of Seat) Implements IEnumerable(Of Seat).GetEnumerator

        Return m_lstSeats.GetEnumerator

    End Function

    ''' <summary>
    ''' Returns an enumerator used to iterate thru the collection.
    ''' </summary>
    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        Return m_lstSeats.GetEnumerator

    End Function

#End Region

End Class
