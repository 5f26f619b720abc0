' Maps each HistorieKategorieValue enum member to a HistorieKategorieItem and stores the results,
' sorted by ID, in a read-only collection. Every constructor and shared lookup calls ListItems,
' which enumerates the enum anew, so a change to the enum or to the item's ID or IsSelectable
' logic shows up everywhere at once.
Namespace Filters
Public NotInheritable Class HistorieKategorieCollection
    Inherits ObjectModel.ReadOnlyCollection(Of HistorieKategorieItem)

    Private Shared Function ListItems() As IEnumerable(Of HistorieKategorieItem)
        Return [Enum].GetValues(GetType(HistorieKategorieValue)). _
            Cast(Of HistorieKategorieValue)(). _
            Select(Function(q) New HistorieKategorieItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of HistorieKategorieItem, Boolean)) As IEnumerable(Of HistorieKategorieItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    Private Sub New(predicate As Func(Of HistorieKategorieItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    ''' <summary>
    ''' Picks the item for HistorieKategorieValue.Kategorie. This relies on that member existing in
    ''' the enum, or the result is the type's default.
    ''' </summary>
    Public Shared Function GetDefault() As HistorieKategorieItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = HistorieKategorieValue.Kategorie)
    End Function

    Public Shared Function GetByID(ID As Integer) As HistorieKategorieItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    ''' <summary>
    ''' A linear search. If several enum names share one underlying value, GetValues yields that
    ''' value for each name, and the first match is returned.
    ''' </summary>
    Public Shared Function GetByValue(Value_ As HistorieKategorieValue) As HistorieKategorieItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    Public Function Selectable() As HistorieKategorieCollection
        Return New HistorieKategorieCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
