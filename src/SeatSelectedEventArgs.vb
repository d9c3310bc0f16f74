''' <summary>
''' Carries the seat that Theatre reports through SeatSelected when that seat's status is Reserved.
''' </summary>
Public Class SeatSelectedEventArgs
    Inherits EventArgs

#Region " Members "

    Private m_Seat As Seat

#End Region

#Region " Constructor "

    Public Sub New(ByVal seat As Seat)

        m_Seat = seat

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Seat() As Seat
        Get
            Return m_Seat
        End Get
    End Property

#End Region

End Class
