Imports System.Drawing
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Script.Serialization
Imports Xunit

Public Class SerializationTests

    <Fact>
    Public Sub JsonLeavesOutIgnoredMembersAndCarriesGroups()
        Dim theatre As New TheatreWithBounds()
        Dim area As New AreaWithSize() With {.AreaCategoryCode = "STD", .ColumnCount = 2, .Bounds = New RectangleF(1, 2, 3, 4)}
        Dim left As New Seat() With {.Id = "A1", .GroupType = "S"c}
        Dim right As New Seat() With {.Id = "A2", .GroupType = "E"c}
        area.AddSeat(0, 0, left)
        area.AddSeat(0, 1, right)
        Dim group As New SeatGroup()
        group.AddRange({left, right})
        ' Only the left seat gets the group. The JSON carries the group as row and column pairs
        ' for both seats instead of the seat objects.
        left.Group = group
        theatre.Areas.Add(area)

        Dim json As String = New JavaScriptSerializer().Serialize(theatre)
        Assert.Contains("""SeatsInGroup"":[{""RowIndex"":0,""ColumnIndex"":0},{""RowIndex"":0,""ColumnIndex"":1}]", json)
        Assert.Contains("""Id"":""A2""", json)
        ' None of these member names may appear as a key, including the rectangle-derived members
        ' of AreaWithSize and the back-references to area, category and group.
        For Each ignored As String In {"ScreenWidth", "Bounds", "Left", "RowCount", "AreaCategory", "Group", "GroupType", "Style", "Area", "Tag"}
            Assert.DoesNotContain("""" & ignored & """", json)
        Next
    End Sub

    <Fact>
    Public Sub TheatreCopyKeepsItsBindings()
        Dim theatre As New Theatre()
        Dim area As New Area() With {.AreaCategoryCode = "STD", .ColumnCount = 2}
        area.AddSeat(0, 0, New Seat())
        area.AddSeat(0, 1, New Seat())
        theatre.Areas.Add(area)
        ' The seat is reserved before copying, so the copy's category should start with exactly
        ' one selected seat.
        area(0, 0).Status = SeatStatus.Reserved
        Dim seen As New List(Of String)
        AddHandler area(0, 1).PropertyChanged, Sub(sender, e) seen.Add(e.PropertyName)
        AddHandler area.Rows(0).PropertyChanged, Sub(sender, e) seen.Add(e.PropertyName)
        AddHandler theatre.AreaCategories("STD").PropertyChanged, Sub(sender, e) seen.Add(e.PropertyName)
        AddHandler theatre.SeatSelected, Sub(sender, e) seen.Add("SeatSelected")

        Dim formatter As New BinaryFormatter()
        Dim stream As New MemoryStream()
        formatter.Serialize(stream, theatre)
        stream.Position = 0
        ' This is a binary round trip. The copied area must be bound to the copy's own category,
        ' and that category must track the copied seat.
        Dim copy As Theatre = CType(formatter.Deserialize(stream), Theatre)

        Dim copiedArea As Area = copy.Areas(0)
        Dim category As AreaCategory = copy.AreaCategories("STD")
        Assert.Same(category, copiedArea.AreaCategory)
        Assert.Same(copiedArea(0, 0), Assert.Single(category.SelectedSeats))
        ' Reserving a seat in the copy raises the copy's count to 2, while the original's count
        ' stays at 1, so the two graphs are independent.
        copiedArea(0, 1).Status = SeatStatus.Reserved
        Assert.Equal(2, category.SeatsAllocatedCount)
        Assert.Equal(1, theatre.AreaCategories("STD").SeatsAllocatedCount)
    End Sub

End Class
