''' <summary>
''' Seat states; Seat.Status rejects any value outside these eight.
''' </summary>
Public Enum SeatStatus
    Empty
    Sold
    House
    Special
    Reserved
    Broken
    Placeholder
    Companion
End Enum
