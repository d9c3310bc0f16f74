Imports System.ComponentModel
Imports Xunit

Public Class SeatTests

    <Fact>
    Public Sub FirstStatusStaysTheOriginal()
        Dim seat As New Seat()
        Dim names As New List(Of String)
        AddHandler seat.PropertyChanged, Sub(sender, e) names.Add(e.PropertyName)

        ' Only the first assignment sets OriginalSeatStatus. Assigning Sold a second time raises
        ' no notification, so three assignments yield two "Status" entries.
        seat.Status = SeatStatus.Companion
        seat.Status = SeatStatus.Sold
        seat.Status = SeatStatus.Sold
        Assert.Equal(SeatStatus.Companion, seat.OriginalSeatStatus)
        Assert.True(seat.IsCompanion)
        Assert.False(seat.IsWheelchair)
        Assert.Equal({"Status", "Status"}, names)
        ' An undefined enum value throws InvalidEnumArgumentException and leaves the status at
        ' Sold.
        Assert.Throws(Of InvalidEnumArgumentException)(Sub() seat.Status = CType(8, SeatStatus))
        Assert.Equal(SeatStatus.Sold, seat.Status)

        Dim emptyFirst As New Seat() With {.Status = SeatStatus.Empty}
        ' IsWheelchair follows the original status, so a seat that is first Empty and then Special
        ' is not counted as a wheelchair seat.
        emptyFirst.Status = SeatStatus.Special
        Assert.Equal(SeatStatus.Empty, emptyFirst.OriginalSeatStatus)
        Assert.False(emptyFirst.IsWheelchair)
    End Sub

    <Fact>
    Public Sub GroupTypeGivesTheSofaStyle()
        ' "S", "M" and "E" map to SofaRight, SofaMiddle and SofaLeft. Matching is case-sensitive,
        ' so lowercase "s" gives Normal.
        Assert.Equal("SofaRight SofaMiddle SofaLeft Normal",
                     String.Join(" ", "SMEs".Select(Function(c) New Seat() With {.GroupType = c}.Style)))
        Assert.True(New Seat() With {.GroupType = "E"c}.IsSofaSeat)
        Assert.False(New Seat() With {.GroupType = "s"c}.IsSofaSeat)
        ' A seat without a group has a null SeatsInGroup, not an empty one.
        Assert.Null(New Seat().SeatsInGroup)
    End Sub

End Class
