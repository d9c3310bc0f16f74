' Keeps an area's position and extent in one RectangleF field and exposes it whole and piece by
' piece. Bounds, Location, Size, Width and Height all read and write that same rectangle, so
' setting Width changes what Bounds returns. Every property is hidden from JavaScriptSerializer
' output.
Imports System.Web.Script.Serialization
Imports System.Drawing
Imports System.Xml.Serialization

''' <summary>
''' Represents areas that have size.
''' </summary>
<Serializable()> _
Public Class AreaWithSize
    Inherits Area

    ''' <summary>
    ''' Gets/sets the bounds
    ''' </summary>
    <ScriptIgnore()> _
    Public Property Bounds() As RectangleF
        Get
            Return m_rctBounds
        End Get
        Set(ByVal value As RectangleF)
            ' The inequality check only skips a redundant write; no change notification is raised
            ' here or in the other setters.
            If m_rctBounds <> value Then
                m_rctBounds = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Location is the top-left corner of Bounds, so moving it keeps Width and Height unchanged.
    ''' </summary>
    <ScriptIgnore()> _
    Public Property Location() As PointF
        Get
            Return m_rctBounds.Location
        End Get
        Set(ByVal value As PointF)
            If m_rctBounds.Location <> value Then
                ' Assigning into the Location of a RectangleF field updates the stored structure
                ' in place; the same assignment made through a property would only change a copy.
                m_rctBounds.Location = value
            End If
        End Set
    End Property

    <ScriptIgnore()> _
    Public Property Size() As SizeF
        Get
            Return m_rctBounds.Size
        End Get
        Set(ByVal value As SizeF)
            If m_rctBounds.Size <> value Then
                m_rctBounds.Size = value
            End If
        End Set
    End Property

    <ScriptIgnore()> _
    Public Property Width() As Single
        Get
            Return m_rctBounds.Width
        End Get
        Set(ByVal value As Single)
            If m_rctBounds.Width <> value Then
                m_rctBounds.Width = value
            End If
        End Set
    End Property

    <ScriptIgnore()> _
    Public Property Height() As Single
        Get
            Return m_rctBounds.Height
        End Get
        Set(ByVal value As Single)
            If m_rctBounds.Height <> value Then
                m_rctBounds.Height = value
            End If
        End Set
    End Property

End Class
