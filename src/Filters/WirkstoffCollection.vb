' Turns each WirkstoffValue member into a WirkstoffItem and exposes them, ordered by ID, as a
' read-only collection. The shared lookups return the item for an ID, a value or the Wirkstoff
' default. The private predicate constructor underlies Selectable, and both constructors copy the
' generated items once with ToList.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Thebe.Filters

Namespace Filters
Public NotInheritable Class WirkstoffCollection
    Inherits ReadOnlyCollection(Of WirkstoffItem)

#Region " Shared "

    Private Shared Function ListItems() As IEnumerable(Of WirkstoffItem)
        ' A new WirkstoffItem is built for each member whenever this runs, including for every
        ' single lookup.
        Return [Enum].GetValues(GetType(WirkstoffValue)).Cast(Of WirkstoffValue).Select(Function(q) New WirkstoffItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of WirkstoffItem, Boolean)) As IEnumerable(Of WirkstoffItem)

        ' Where defers evaluation, so the predicate only runs once the result is enumerated.
        Return ListItems().Where(predicate)

    End Function

    Public Shared Function GetDefault() As WirkstoffItem

        ' Returns the Wirkstoff member's item, or Nothing if none carries that value.
        Return ListItems().FirstOrDefault(Function(f) f.Value = WirkstoffValue.Wirkstoff)

    End Function

    Public Shared Function GetByID(ID As Integer) As WirkstoffItem

        ' With equal IDs, the stable sort returns the member whose underlying value is lowest.
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))

    End Function

    Public Shared Function GetByValue(Value_ As WirkstoffValue) As WirkstoffItem

        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)

    End Function

#End Region

    Public Sub New()

        MyBase.New(ListItems.ToList)

    End Sub

    Private Sub New(predicate As Func(Of WirkstoffItem, Boolean))

        MyBase.New(ListItems(predicate).ToList)

    End Sub

    Public Function Selectable() As WirkstoffCollection

        ' IsSelectable is read from freshly created items, not from this collection's items.
        Return New WirkstoffCollection(Function(w) w.IsSelectable)

    End Function

End Class
End Namespace
