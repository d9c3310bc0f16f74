Imports System.Drawing
Imports System.Web.Script.Serialization
Imports garraVo

Module Program

    Sub Main()
        Dim theatre As New TheatreWithBounds()
        ' Prints the id and grid position of each seat that the theatre reports through
        ' SeatSelected.
        AddHandler theatre.SeatSelected, Sub(sender, e) Console.WriteLine("Selected seat {0} (row {1}, column {2})", e.Seat.Id, e.Seat.RowIndex, e.Seat.ColumnIndex)

        Dim area As New AreaWithSize() With {.AreaCategoryCode = "STD", .RowCount = 2, .ColumnCount = 3, .Bounds = New RectangleF(0, 10, 60, 20)}
        For row As Integer = 0 To area.RowCount - 1
            For column As Integer = 0 To area.ColumnCount - 1
                ' Builds the id from the row letter and the one-based column: row 1, column 2
                ' gives Chr(66) & 3, which is "B3".
                area.AddSeat(row, column, New Seat() With {.Id = Chr(65 + row) & (column + 1), .Status = SeatStatus.Empty})
            Next
        Next
        ' Adding the area to the theatre registers its "STD" code, so the category lookup below
        ' finds it.
        theatre.Areas.Add(area)

        Dim category As AreaCategory = theatre.AreaCategories("STD")
        category.SeatsToAllocate = 3
        area(0, 1).Status = SeatStatus.Reserved
        area(1, 2).Status = SeatStatus.Reserved
        ' Two of the six seats are reserved and three are to allocate, so this prints 2 allocated
        ' and 1 not allocated, computed as 3 - 2.
        Console.WriteLine("Allocated {0}, not allocated {1} of {2}", category.SeatsAllocatedCount, category.SeatsNotAllocatedCount, category.SeatsToAllocate)

        Console.WriteLine(New JavaScriptSerializer().Serialize(theatre))
    End Sub

End Module
