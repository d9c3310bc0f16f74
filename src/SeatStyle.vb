''' <summary>
''' Seat.Style maps group types S, M and E to sofa styles, otherwise Normal.
''' </summary>
Public Enum SeatStyle
    Normal
    SofaLeft
    SofaMiddle
    SofaRight
End Enum
