Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Web.Script.Serialization

''' <summary>
''' Represents a row.
''' </summary>
<Serializable()> _
Public NotInheritable Class Row
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Occurs when the property of the row is changed.
    ''' </summary>
    <NonSerialized()> _
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region " Members "

    Private m_Area As Area
    Private m_strPhysicalName As String
    Private m_Seats() As Seat
    Private m_objTag As Object

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Creates a new instance of the <c>Row</c> class.
    ''' </summary>
    Friend Sub New(ByVal area As Area)

        ' Rows are created only inside the library. The seat array stays Nothing until
        ' SetColumnCount runs, so before then Seats() returns Nothing and Seats(column)
        ' throws.
        m_Area = area

    End Sub

#End Region

#Region " Functions "

    Private Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Friend Sub SetColumnCount(ByVal columns As Integer)
        ' Sets the array length to columns: 5 gives indices 0 to 4, and 0 gives an empty
        ' array. Seats at kept indices survive, new slots are Nothing, and trailing seats are
        ' dropped when the row shrinks.
        ReDim Preserve m_Seats(columns - 1)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets/sets the name of the row (on the seatplan).
    ''' </summary>
    Public Property PhysicalName() As String
        Get
            Return m_strPhysicalName
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them raises no event and keeps the old value.
            If m_strPhysicalName <> value Then
                m_strPhysicalName = value
                OnPropertyChanged("PhysicalName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the seat by index.
    ''' </summary>
    ''' <param name="column">
    ''' specifies the column index
    ''' </param>
    ''' <value>
    ''' There is no setter as seats cannot be removed from the area.
    ''' </value>
    ''' <returns>
    ''' Returns the seat with the specifed index.
    ''' </returns>
    <ScriptIgnore()> _
    Public ReadOnly Property Seats(ByVal column As Integer) As Seat
        Get
            Return m_Seats(column)
        End Get
    End Property

    ''' <summary>
    ''' Gets the array of seats.
    ''' </summary>
    Public ReadOnly Property Seats() As Seat()
        Get
            ' Returns the row's own array, not a copy, so element changes made through it are
            ' seen by the row.
            Return m_Seats
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets the area which holds this row.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property Area() As Area
        Get
            Return m_Area
        End Get
        Set(ByVal value As Area)
            m_Area = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets an object associated with this row.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property Tag() As Object
        Get
            Return m_objTag
        End Get
        Set(ByVal value As Object)
            m_objTag = value
        End Set
    End Property

#End Region

#Region " Friend "

    ''' <summary>
    ''' Sets the seat at the specified column.
    ''' </summary>
    Friend WriteOnly Property _Seats(ByVal column As Integer) As Seat
        Set(ByVal value As Seat)
            ' Only stores the seat and does not set the seat's area or indices. The column
            ' must lie within the current array length.
            m_Seats(column) = value
        End Set
    End Property

#End Region

End Class
