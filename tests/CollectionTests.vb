Imports System.ComponentModel
Imports Xunit

Public Class CollectionTests


    <Fact>
    Public Sub AreaCollectionReportsChangesBeforeAndAfter()
        Dim areas As New AreaCollection()
        Dim log As New List(Of String)
        ' The log records the order of the before and after events, which the final assertion
        ' compares.
        AddHandler areas.CollectionChanging, Sub(sender, e) log.Add("changing " & e.Action.ToString())
        AddHandler areas.CollectionChanged, Sub(sender, e) log.Add("changed " & e.Action.ToString())
        Dim first As New Area()
        Dim second As New Area()

        areas.Add(first)
        ' Replacing an item logs both "changing" events (Remove, then Add) before both "changed"
        ' events.
        areas(0) = second
        ' The first area is no longer present after the replacement. Removing it logs only
        ' "changing Remove" and no matching "changed".
        areas.Remove(first)
        Dim list As IList = areas
        ' A non-Area item added through the untyped IList throws InvalidCastException and logs
        ' nothing.
        Assert.Throws(Of InvalidCastException)(Sub() list.Add("not an area"))
        Assert.Equal(0, list.IndexOf(second))
        list.RemoveAt(0)

        Assert.Equal({"changing Add", "changed Add",
                      "changing Remove", "changing Add", "changed Remove", "changed Add",
                      "changing Remove",
                      "changing Remove", "changed Remove"}, log)
        Assert.Empty(areas)
    End Sub

    <Fact>
    Public Sub CategoriesComeBackInOrder()
        Dim categories As New AreaCategoryCollection()
        Dim first As New AreaCategory()
        Dim second As New AreaCategory()
        Dim third As New AreaCategory()

        categories.Add(first)
        categories.Add(third)
        ' Inserting at index 1 places the item between the other two, so indexing, IndexOf and
        ' enumeration all follow insertion position.
        categories.Insert(1, second)
        Assert.Equal(3, categories.Count)
        Assert.Same(second, categories(1))
        Assert.Equal(2, categories.IndexOf(third))
        Assert.Equal({first, second, third}, categories)
    End Sub

    <Fact>
    Public Sub CategoryCollectionReportsChangesAsAreaCollectionDoes()
        Dim categories As New AreaCategoryCollection()
        Dim log As New List(Of String)
        AddHandler categories.CollectionChanging, Sub(sender, e) log.Add("changing " & e.Action.ToString())
        AddHandler categories.CollectionChanged, Sub(sender, e) log.Add("changed " & e.Action.ToString())
        Dim first As New AreaCategory()
        Dim second As New AreaCategory()
        categories.Add(first)
        ' The log is cleared so that only the replace, remove and clear steps are compared.
        log.Clear()

        categories(0) = second
        ' Removing an item that is no longer present returns False but still raises "changing
        ' Remove".
        Assert.False(categories.Remove(first))
        ' Clear is reported as a single Refresh pair, not as one Remove per item.
        categories.Clear()

        Assert.Equal({"changing Remove", "changing Add", "changed Remove", "changed Add",
                      "changing Remove",
                      "changing Refresh", "changed Refresh"}, log)
        Assert.Empty(categories)
    End Sub

End Class
