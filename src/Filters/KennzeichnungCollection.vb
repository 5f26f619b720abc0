' Exposes all KennzeichnungValue enum members as KennzeichnungItem objects in a read-only list
' ordered by ID. A private predicate constructor produces the selectable subset. The shared
' lookups by ID, by value and for the KodeID default each build their own temporary list and take
' its first match.
Namespace Filters
Public NotInheritable Class KennzeichnungCollection
    Inherits ObjectModel.ReadOnlyCollection(Of KennzeichnungItem)

    Private Shared Function ListItems() As IEnumerable(Of KennzeichnungItem)
        Return [Enum].GetValues(GetType(KennzeichnungValue)). _
            Cast(Of KennzeichnungValue)(). _
            Select(Function(q) New KennzeichnungItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    ''' <summary>
    ''' Filtering happens after OrderBy, so the subset keeps the same relative ID order as the full
    ''' list.
    ''' </summary>
    Private Shared Function ListItems(predicate As Func(Of KennzeichnungItem, Boolean)) As IEnumerable(Of KennzeichnungItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    Private Sub New(predicate As Func(Of KennzeichnungItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    Public Shared Function GetDefault() As KennzeichnungItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = KennzeichnungValue.KodeID)
    End Function

    Public Shared Function GetByID(ID As Integer) As KennzeichnungItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(Value_ As KennzeichnungValue) As KennzeichnungItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    ''' <summary>
    ''' Builds from all enum values, not from this instance, so the result does not depend on which
    ''' collection it is called on.
    ''' </summary>
    Public Function Selectable() As KennzeichnungCollection
        Return New KennzeichnungCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
