Imports System.Drawing
Imports Xunit

Public Class AreaTests

    <Fact>
    Public Sub GridIsResizedAtTheEnd()
        ' The grid starts at 3 by 4, so NumberOfSeats is 12 and counts cells, even though only one
        ' seat is placed.
        Dim area As New Area() With {.RowCount = 3, .ColumnCount = 4}
        Dim seat As New Seat()
        area.AddSeat(0, 3, seat)
        Assert.Equal(12, area.NumberOfSeats)
        Assert.Equal(3, area.Rows.Count)

        ' Shrinking to 2 rows and widening to 5 columns keeps the seat at (0, 3), because both of
        ' its indexes stay in range. Every row is resized to the new width.
        area.RowCount = 2
        area.ColumnCount = 5
        Assert.Equal(2, area.Rows.Count)
        Assert.All(area.Rows, Sub(row) Assert.Equal(5, row.Seats.Length))
        Assert.Same(seat, area(0, 3))
        ' Zero counts throw and leave the grid at 2 by 5, as the final count of 2 * 5 = 10
        ' confirms.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() area.RowCount = 0)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() area.ColumnCount = 0)
        Assert.Equal(10, area.NumberOfSeats)
    End Sub

    <Fact>
    Public Sub PlacedSeatIsFoundAndReportedUntilRemoved()
        Dim area As New Area() With {.RowCount = 2, .ColumnCount = 3}
        Dim seat As New Seat()
        Dim senders As New List(Of Object)
        ' Only "Seat" notifications are recorded, so the test can check which sender the area
        ' passes on.
        AddHandler area.PropertyChanged, Sub(sender, e)
                                             If e.PropertyName = "Seat" Then senders.Add(sender)
                                         End Sub

        area.AddSeat(1, 2, seat)
        Assert.Same(seat, area(1, 2))
        Assert.Same(area, seat.Area)
        Assert.Equal(1, seat.RowIndex)
        Assert.Equal(2, seat.ColumnIndex)
        ' A status change on a placed seat is relayed through the area with the seat, not the
        ' area, as sender.
        seat.Status = SeatStatus.Sold
        Assert.Same(seat, Assert.Single(senders))

        ' Removal clears the seat's back-reference and resets both indexes to -1. After that,
        ' status changes no longer reach the area's handlers, so the sender list stays at one.
        area.RemoveSeat(seat)
        Assert.Null(area(1, 2))
        Assert.Null(seat.Area)
        Assert.Equal(-1, seat.RowIndex)
        Assert.Equal(-1, seat.ColumnIndex)
        seat.Status = SeatStatus.Empty
        Assert.Single(senders)
    End Sub

    <Fact>
    Public Sub SofaAndWheelchairSeatsAreFoundAmongPlacedSeats()
        Dim area As New Area() With {.RowCount = 2, .ColumnCount = 2}
        Dim sofa As New Seat() With {.GroupType = "M"c}
        Dim wheelchair As New Seat() With {.Status = SeatStatus.Special}
        Dim companion As New Seat() With {.Status = SeatStatus.Companion}
        area.AddSeat(0, 0, sofa)
        area.AddSeat(0, 1, wheelchair)
        area.AddSeat(1, 1, companion)
        ' The companion is still reported after its status changes to Reserved.
        ' WheelchairRelatedSeats therefore depends on the seat's first status, not its current
        ' one.
        companion.Status = SeatStatus.Reserved

        Assert.Equal(New Seat() {sofa}, area.SofaSeats)
        Assert.Equal(New Seat() {wheelchair, companion}, area.WheelchairRelatedSeats)
    End Sub

    <Fact>
    Public Sub BoundsShareOneRectangleWithLeftAndTop()
        ' Left and Top read from the same rectangle as Bounds. Starting from (10, 20, 30, 40),
        ' setting Location to (1, 2) and Height to 5 gives (1, 2, 30, 5). Setting Left to 7 then
        ' moves Location to (7, 2) and leaves Size at (30, 5).
        Dim area As New AreaWithSize() With {.Bounds = New RectangleF(10, 20, 30, 40)}
        Assert.Equal(10.0F, area.Left)
        Assert.Equal(20.0F, area.Top)

        area.Location = New PointF(1, 2)
        area.Height = 5
        Assert.Equal(New RectangleF(1, 2, 30, 5), area.Bounds)
        area.Left = 7
        Assert.Equal(New PointF(7, 2), area.Location)
        Assert.Equal(New SizeF(30, 5), area.Size)
    End Sub

End Class
