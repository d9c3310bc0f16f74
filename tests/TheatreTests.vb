Imports Xunit

Public Class TheatreTests

    <Fact>
    Public Sub AreasAreBoundToCategoriesByCode()
        Dim theatre As New Theatre()
        Dim first As New Area() With {.AreaCategoryCode = "A"}
        Dim second As New Area() With {.AreaCategoryCode = "A"}
        Dim other As New Area() With {.AreaCategoryCode = "B"}

        theatre.Areas.Add(first)
        ' Categories are keyed by area code. The keys come back as "A" then "B" even though the
        ' "B" area sits first in Areas.
        theatre.Areas.Insert(0, other)
        Assert.Equal({"A", "B"}, theatre.AreaCategories.Keys)
        ' Replacing the only "B" area drops category "B" and clears that area's AreaCategory. It
        ' also binds the new area to the existing "A" category.
        theatre.Areas(0) = second
        Assert.Equal({"A"}, theatre.AreaCategories.Keys)
        Assert.Null(other.AreaCategory)
        Assert.Same(theatre.AreaCategories("A"), second.AreaCategory)
        ' The category lists its areas in the order they were bound ("first", then "second"), not
        ' by their position in Areas.
        Assert.Equal({first, second}, theatre.AreaCategories("A").Areas)

        theatre.Areas.Remove(first)
        Assert.Equal({second}, theatre.AreaCategories("A").Areas)
        ' Removing the last area of a code removes its category, so the dictionary ends up empty
        ' and the removed areas lose their binding.
        theatre.Areas.RemoveAt(0)
        Assert.Empty(theatre.AreaCategories)
        Assert.Null(first.AreaCategory)
    End Sub

    <Fact>
    Public Sub ReservedSeatsAreCountedByTheirCategory()
        Dim theatre As New Theatre()
        Dim area As New Area() With {.AreaCategoryCode = "STD", .ColumnCount = 3}
        theatre.Areas.Add(area)
        Dim seats As Seat() = {New Seat(), New Seat(), New Seat()}
        For column As Integer = 0 To 2
            area.AddSeat(0, column, seats(column))
        Next
        Dim category As AreaCategory = theatre.AreaCategories("STD")
        category.SeatsToAllocate = 3
        Dim raised As Integer
        AddHandler category.PropertyChanged, Sub(sender, e)
                                                 If e.PropertyName = "SelectedSeats" Then raised += 1
                                             End Sub

        ' Reserved seats count as allocated, so two reservations give 2 allocated and 3 - 2 = 1
        ' not allocated.
        seats(0).Status = SeatStatus.Reserved
        seats(2).Status = SeatStatus.Reserved
        Assert.Equal(2, category.SeatsAllocatedCount)
        Assert.Equal(1, category.SeatsNotAllocatedCount)

        ' A sold seat leaves SelectedSeats, giving 3 - 1 = 2 not allocated. Each of the three
        ' status changes raised "SelectedSeats" once.
        seats(0).Status = SeatStatus.Sold
        Assert.Equal({seats(2)}, category.SelectedSeats)
        Assert.Equal(2, category.SeatsNotAllocatedCount)
        Assert.Equal(3, raised)

        Dim balcony As New Area()
        Dim later As New Seat()
        balcony.AddSeat(0, 0, later)
        ' After Areas is replaced with a new collection, seats in areas added to it are tracked
        ' too, and the previously selected seat is kept.
        category.Areas = New AreaCollection()
        category.Areas.Add(balcony)
        later.Status = SeatStatus.Reserved
        Assert.Equal({seats(2), later}, category.SelectedSeats)
    End Sub

    <Fact>
    Public Sub SeatSelectedCarriesTheReservedSeat()
        Dim theatre As New Theatre()
        Dim area As New Area() With {.AreaCategoryCode = "STD", .ColumnCount = 2}
        Dim reserved As New Seat()
        Dim sold As New Seat()
        area.AddSeat(0, 0, reserved)
        area.AddSeat(0, 1, sold)
        theatre.Areas.Add(area)
        Dim selected As New List(Of Seat)
        AddHandler theatre.SeatSelected, Sub(sender, e) selected.Add(e.Seat)

        ' Selling raises no SeatSelected. After Clear the areas are detached, so the later
        ' reservation is not reported either.
        sold.Status = SeatStatus.Sold
        reserved.Status = SeatStatus.Reserved
        theatre.Areas.Clear()
        sold.Status = SeatStatus.Reserved
        Assert.Equal({reserved}, selected)
    End Sub

End Class
