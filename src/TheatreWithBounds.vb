Option Strict On
Option Explicit On
Option Infer Off

Imports System.Web.Script.Serialization
Imports System.Xml.Serialization

''' <summary>
''' This class represents a customized <c>Theatre</c> object.
''' <example>
''' This sample creates a theatre object.
''' <code>
''' Dim theatre as New Theatre()
''' </code>
''' </example>
''' </summary>
<Serializable()> _
Public Class TheatreWithBounds
    Inherits Theatre

#Region " Members "

    ''' <summary>
    ''' Defaults: the screen starts at 0 and is 100 wide, and the boundaries start at 0. No
    ''' setter validates, so zero or negative values are accepted, and none raises a change
    ''' notification. All five are left out of JSON by ScriptIgnore, but as public read/write
    ''' properties they still go to XML.
    ''' </summary>
    Private m_decScreenStart As Decimal = 0
    Private m_decScreenWidth As Decimal = 100
    Private m_decBoundaryLeft As Decimal
    Private m_decBoundaryRight As Decimal
    Private m_decBoundaryTop As Decimal

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets/sets the screen start coordinate.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property ScreenStart() As Decimal
        Get
            Return m_decScreenStart
        End Get
        Set(ByVal value As Decimal)
            If m_decScreenStart <> value Then
                m_decScreenStart = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the screen diameter.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property ScreenWidth() As Decimal
        Get
            Return m_decScreenWidth
        End Get
        Set(ByVal value As Decimal)
            If m_decScreenWidth <> value Then
                m_decScreenWidth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the left boundary.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property BoundaryLeft() As Decimal
        Get
            Return m_decBoundaryLeft
        End Get
        Set(ByVal value As Decimal)
            If m_decBoundaryLeft <> value Then
                m_decBoundaryLeft = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the right boundary.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property BoundaryRight() As Decimal
        Get
            Return m_decBoundaryRight
        End Get
        Set(ByVal value As Decimal)
            If m_decBoundaryRight <> value Then
                m_decBoundaryRight = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the top boundary.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property BoundaryTop() As Decimal
        Get
            Return m_decBoundaryTop
        End Get
        Set(ByVal value As Decimal)
            If m_decBoundaryTop <> value Then
                m_decBoundaryTop = value
            End If
        End Set
    End Property

#End Region

End Class
