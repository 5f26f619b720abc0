' Builds a FristItem for each FristValue enum member and holds them as a read-only list sorted by
' ID. Shared lookups find an item by ID, by enum value, or return the default KodeID item.
Namespace Filters
Public NotInheritable Class FristCollection
    Inherits ObjectModel.ReadOnlyCollection(Of FristItem)

    Private Shared Function ListItems() As IEnumerable(Of FristItem)
        Return [Enum].GetValues(GetType(FristValue)). _
            Cast(Of FristValue)(). _
            Select(Function(q) New FristItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of FristItem, Boolean)) As IEnumerable(Of FristItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    ''' <summary>
    ''' ToList runs the filter once here, so later reads of the collection do not evaluate the
    ''' predicate again.
    ''' </summary>
    Private Sub New(predicate As Func(Of FristItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    Public Shared Function GetDefault() As FristItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = FristValue.KodeID)
    End Function

    ''' <summary>
    ''' Returns the type's default value when no item has this ID. If two items shared an ID, the
    ''' stable OrderBy keeps the order Enum.GetValues gave, so the earlier one wins.
    ''' </summary>
    Public Shared Function GetByID(ID As Integer) As FristItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(Value_ As FristValue) As FristItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    Public Function Selectable() As FristCollection
        Return New FristCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
