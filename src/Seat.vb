Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization

''' <summary>
''' Represents a seat.
''' </summary>
<Serializable()> _
Public Class Seat
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Occurs when the property of the seat is changed.
    ''' </summary>
    <NonSerialized()> _
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region " Members "

    Private m_Area As Area
    Private m_strId As String
    Private m_intStatus, m_intOriginalStatus As SeatStatus
    Private m_objTag As Object
    Private m_SeatGroup As SeatGroup
    Private m_chrGroupType As Char
    Private m_intPriority As Int32
    ''' <summary>
    ''' -1 means the seat has not been placed. Only the Friend setters below change these
    ''' values.
    ''' </summary>
    Private m_intRowIndex As Integer = -1
    Private m_intColumnIndex As Integer = -1

#End Region

#Region " Constructors "

    Public Sub New()

        ' -1 lies outside SeatStatus, so it marks that no status has been assigned yet. Until
        ' the first Status assignment, OriginalSeatStatus returns this undefined value and
        ' Status reads Empty.
        m_intOriginalStatus = CType(-1, SeatStatus)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets the area associated with the seat.
    ''' </summary>
    ''' <value>
    ''' There is no setter. If you want to move the seat into
    ''' another area, then use the AddSeat and RemoveSeat functions
    ''' at the appropriate location.
    ''' </value>
    ''' <returns>
    ''' Returns the area associated with the seat.
    ''' </returns>
    <ScriptIgnore()> _
    Public ReadOnly Property Area() As Area
        Get
            Return m_Area
        End Get
    End Property

    Public ReadOnly Property RowIndex() As Int32
        Get
            Return m_intRowIndex
        End Get
    End Property

    Public ReadOnly Property ColumnIndex() As Int32
        Get
            Return m_intColumnIndex
        End Get
    End Property

    ''' <summary>
    ''' Used for auto allocating in PrePlanAllocation
    ''' 10 and below = auto allocate (lower first)
    ''' 11+ only allocate for a SeatPlan only allocation
    ''' </summary>
    Public Property Priority() As Int32
        Get
            Return m_intPriority
        End Get
        Set(ByVal value As Int32)
            m_intPriority = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the seatno.
    ''' </summary>
    Public Property Id() As String
        Get
            Return m_strId
        End Get
        Set(ByVal value As String)
            ' Nothing and an empty string compare equal here, so switching between them raises
            ' no event.
            If m_strId <> value Then
                m_strId = value
                OnPropertyChanged("Id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the seat status.
    ''' </summary>
    Public Property Status() As SeatStatus
        Get
            Return m_intStatus
        End Get
        Set(ByVal value As SeatStatus)
            ' Undefined values such as CType(8, SeatStatus) or -1 are rejected before anything
            ' is recorded, so the sentinel can never become a real status.
            If Not [Enum].IsDefined(GetType(SeatStatus), value) Then
                Throw New InvalidEnumArgumentException("value", CType(value, Integer), GetType(SeatStatus))
            End If
            ' The first valid assignment becomes the original even when it equals the current
            ' value. Setting Empty on a new seat raises no event but fixes OriginalSeatStatus
            ' to Empty.
            If m_intOriginalStatus = CType(-1, SeatStatus) Then
                m_intOriginalStatus = value
            End If
            If m_intStatus <> value Then
                m_intStatus = value
                OnPropertyChanged("Status")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the original seat status.
    ''' If the seat status is changed, then the
    ''' original status remains unchanged!
    ''' </summary>
    ''' <value>
    ''' There is a NO setter. The original status depends on the 
    ''' first status of the seat.
    ''' </value>
    ''' <returns>
    ''' Returns the original seat status.
    ''' </returns>
    Public ReadOnly Property OriginalSeatStatus() As SeatStatus
        Get
            Return m_intOriginalStatus
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets the SeatGroup containing seats that are adjacent to this seat.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property Group() As SeatGroup
        Get
            Return m_SeatGroup
        End Get
        Set(ByVal value As SeatGroup)
            ' Raises the event even when the group is unchanged.
            m_SeatGroup = value
            OnPropertyChanged("Group")
        End Set
    End Property

    ''' <summary>
    ''' Group itself is left out of JSON, so group membership reaches JSON through this
    ''' property. Returns Nothing when there is no group; otherwise it yields row and column
    ''' pairs, read from the group each time it is enumerated.
    ''' </summary>
    Public ReadOnly Property SeatsInGroup() As IEnumerable
        Get
            If m_SeatGroup Is Nothing Then Return Nothing
            Return From objSeat As Seat In m_SeatGroup _
                Select objSeat.RowIndex, objSeat.ColumnIndex
        End Get
    End Property

    <ScriptIgnore()> _
    Public Property GroupType() As Char
        Get
            Return m_chrGroupType
        End Get
        Set(ByVal value As Char)
            m_chrGroupType = value
            OnPropertyChanged("GroupType")
        End Set
    End Property

    ''' <summary>
    ''' Gets the seat style derived from the group type.
    ''' </summary>
    <ScriptIgnore(), XmlIgnore()> _
    Public ReadOnly Property Style() As SeatStyle
        Get
            ' Matching is case-sensitive: only uppercase S, M and E give sofa styles. Any
            ' other character, including the default Chr(0), gives Normal. S maps to SofaRight
            ' and E to SofaLeft.
            Select Case Me.GroupType
                Case "S"c
                    Return garraVo.SeatStyle.SofaRight
                Case "M"c
                    Return garraVo.SeatStyle.SofaMiddle
                Case "E"c
                    Return garraVo.SeatStyle.SofaLeft
                Case Else
                    Return garraVo.SeatStyle.Normal
            End Select
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property IsSofaSeat() As Boolean
        Get
            ' True exactly when GroupType is S, M or E.
            Return Me.Style = SeatStyle.SofaLeft Or Me.Style = SeatStyle.SofaMiddle Or Me.Style = SeatStyle.SofaRight
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property IsCompanion() As Boolean
        Get
            ' Uses the first status ever set, not the current one, so a companion seat later
            ' marked Sold still counts as a companion. IsWheelchair works the same way with
            ' Special.
            Return Me.OriginalSeatStatus = SeatStatus.Companion
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property IsWheelchair() As Boolean
        Get
            Return Me.OriginalSeatStatus = SeatStatus.Special
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets an object associated with this seat.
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

#Region " Functions "

    ''' <summary>
    ''' Called when the property of the seat has changed.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

#Region " Friend "

    ''' <summary>
    ''' Sets the associated area.
    ''' </summary>
    Friend WriteOnly Property _Area() As Area
        Set(ByVal value As Area)
            m_Area = value
        End Set
    End Property

    Friend WriteOnly Property _RowIndex() As Int32
        Set(ByVal value As Int32)
            m_intRowIndex = value
        End Set
    End Property

    Friend WriteOnly Property _ColumnIndex() As Int32
        Set(ByVal value As Int32)
            m_intColumnIndex = value
        End Set
    End Property

#End Region

End Class
