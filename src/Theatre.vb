' Owns a theatre's areas and groups them by area category code. The constructor subscribes to the
' area collection's events. Each added area is hooked for property changes and filed under its
' category, which is created on first use. Each removed area is unhooked and unfiled, and its
' category is dropped once it is empty. A property change sent by a reserved seat is relayed as
' SeatSelected.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization

''' <summary>
''' Represents a theatre.
''' </summary>
<Serializable()> _
Public Class Theatre

#Region " Members "

    Private m_Areas As New AreaCollection
    ''' <summary>
    ''' Keyed by AreaCategoryCode; each entry lists the areas that have that code.
    ''' </summary>
    Private m_dictCategories As New Dictionary(Of String, AreaCategory)

#End Region

#Region " Constructor "

    Public Sub New()
        AddHandler m_Areas.CollectionChanged, AddressOf OnAreasChanged
        AddHandler m_Areas.CollectionChanging, AddressOf OnAreasChanging
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets the areas.
    ''' </summary>
    Public ReadOnly Property Areas() As AreaCollection
        Get
            Return m_Areas
        End Get
    End Property

    Public Property AreaCategories As Dictionary(Of String, AreaCategory)
        Get
            Return m_dictCategories
        End Get
        Set(ByVal value As Dictionary(Of String, AreaCategory))
            ' Later binds and unbinds use whichever dictionary is set here.
            m_dictCategories = value
        End Set
    End Property

#End Region

#Region " Events "

    <NonSerialized()> Public Event SeatSelected As EventHandler(Of SeatSelectedEventArgs)

    Protected Overridable Sub OnSeatSelected(ByVal e As SeatSelectedEventArgs)
        RaiseEvent SeatSelected(Me, e)
    End Sub

#End Region

#Region " Functions "

    Private Sub OnAreasChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)

        If e.Action = CollectionChangeAction.Add Then
            AddHandler CType(e.Element, Area).PropertyChanged, AddressOf OnAreaChanged
            BindAreaToAreaCategory(CType(e.Element, Area))
        ElseIf e.Action = CollectionChangeAction.Remove Then
            RemoveHandler CType(e.Element, Area).PropertyChanged, AddressOf OnAreaChanged
            UnbindAreaWithAreaCategory(CType(e.Element, Area))
        End If

    End Sub

    Private Sub OnAreasChanging(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)

        ' On Refresh, the handler is detached from every area currently in the collection;
        ' category entries are left as they are.
        If e.Action = CollectionChangeAction.Refresh Then
            For Each objArea As Area In m_Areas
                RemoveHandler objArea.PropertyChanged, AddressOf OnAreaChanged
            Next
        End If

    End Sub

    Private Sub OnAreaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' TryCast yields Nothing when the sender is not a Seat, so those changes are ignored.
        Dim objSeat As Seat = TryCast(sender, Seat)
        ' Any property change on a reserved seat raises SeatSelected, not only a change of status.
        If objSeat IsNot Nothing AndAlso objSeat.Status = SeatStatus.Reserved Then
            OnSeatSelected(New SeatSelectedEventArgs(objSeat))
        End If
    End Sub

    Private Sub BindAreaToAreaCategory(Area As Area)
        ' Example: the first area with code A creates category A, and a second area with code A
        ' joins that category's Areas list.
        If Not AreaCategories.ContainsKey(Area.AreaCategoryCode) Then
            Dim objAreaCategory As New AreaCategory
            objAreaCategory.AreaCategoryCode = Area.AreaCategoryCode
            AreaCategories.Add(Area.AreaCategoryCode, objAreaCategory)
        End If
        AreaCategories(Area.AreaCategoryCode).Areas.Add(Area)
        Area.AreaCategory = AreaCategories(Area.AreaCategoryCode)
    End Sub

    Private Sub UnbindAreaWithAreaCategory(Area As Area)
        ' Throws if the area's code has no entry in the dictionary.
        AreaCategories(Area.AreaCategoryCode).Areas.Remove(Area)
        Area.AreaCategory = Nothing
        ' When the last area with a code leaves, that code's category entry is removed from the
        ' dictionary.
        If AreaCategories(Area.AreaCategoryCode).Areas.Count = 0 Then
            AreaCategories.Remove(Area.AreaCategoryCode)
        End If
    End Sub

#End Region

End Class
