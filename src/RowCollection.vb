Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Represents a collection of rows.
''' </summary>
<Serializable()> _
Public Class RowCollection
    Implements IEnumerable(Of Row)

#Region " Members "

    ''' <summary>
    ''' Rows keep insertion order. Only library code can add or remove rows; callers outside it
    ''' can read and enumerate but cannot change membership.
    ''' </summary>
    Private m_List As List(Of Row)

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance of the <c>RowCollection</c> class.
    ''' </summary>
    Friend Sub New()

        m_List = New List(Of Row)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets the number of rows in this collection.
    ''' </summary>
    ''' <value>
    ''' There is no setter as rows cannot be added or removed.
    ''' </value>
    ''' <returns>
    ''' Returns the number of rows in this collection.
    ''' </returns>
    Public ReadOnly Property Count() As Integer
        Get
            Return m_List.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets the row by index.
    ''' </summary>
    ''' <value>
    ''' There is no setter as rows cannot be added or removed.
    ''' </value>
    ''' <returns>
    ''' Returns the row with the specifed index.
    ''' </returns>
    Public ReadOnly Property Item(ByVal index As Integer) As Row
        Get
            ' Throws ArgumentOutOfRangeException for an index below 0 or at or beyond Count.
            Return m_List(index)
        End Get
    End Property

#End Region

#Region " Functions "

    ''' <summary>
    ''' Determines whether the collection contains a specific value.
    ''' </summary>
    ''' <param name="item">
    ''' specifies the value  
    ''' </param>
    ''' <returns>
    ''' Returns <c>True</c> if the collection contains the value,
    ''' else <c>False</c>.
    ''' </returns>
    Public Function Contains(ByVal item As Row) As Boolean

        ' Row does not override Equals, so this and IndexOf match by reference.
        Return m_List.Contains(item)

    End Function

    ''' <summary>
    ''' Copies the elements to an existing one-dimensional System.Array, 
    ''' starting at the specified array index.
    ''' </summary>
    ''' <param name="array">
    ''' specifies the array to copy the elements to
    ''' </param>
    ''' <param name="arrayIndex">
    ''' specifies the index to start with
    ''' </param>
    Public Sub CopyTo(ByVal array() As Row, ByVal arrayIndex As Integer)

        ' Throws if array is Nothing or has fewer than Count slots from arrayIndex onward.
        m_List.CopyTo(array, arrayIndex)

    End Sub

    ''' <summary>
    ''' Determines the index of the specified item in the collection.
    ''' </summary>
    ''' <param name="item">
    ''' specifies the item to retreive the index for
    ''' </param>
    ''' <returns>
    ''' If found the element's index, else -1.
    ''' </returns>
    Public Function IndexOf(ByVal item As Row) As Integer

        ' Add does not reject duplicates, so a row added twice returns its first position.
        Return m_List.IndexOf(item)

    End Function

    ''' <summary>
    ''' Returns an enumerator used to iterate thru the collection.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator

        ' Adding or removing rows while enumerating makes the next MoveNext throw
        ' InvalidOperationException.
        Return m_List.GetEnumerator

    End Function

    ''' <summary>
    ''' Returns an enumerator used to iterate thru the collection.
    ''' </summary>
    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        Return m_List.GetEnumerator

    End Function

#End Region

#Region " Friend "

    ''' <summary>
    ''' Adds the specified row.
    ''' </summary>
    ''' <param name="item">
    ''' specifies the row to add
    ''' </param>
    Friend Sub Add(ByVal item As Row)

        m_List.Add(item)

    End Sub

    ''' <summary>
    ''' Removes the <see>Row</see> at the specified index.
    ''' </summary>
    ''' <param name="index">
    ''' specifies the index at which to remove the <see>Row</see>
    ''' </param>
    Friend Sub RemoveAt(ByVal index As Integer)

        ' Later rows shift down by one: removing index 2 of five rows moves rows 3 and 4 to 2
        ' and 3. Seat row indices are not renumbered here.
        m_List.RemoveAt(index)

    End Sub

#End Region

End Class
