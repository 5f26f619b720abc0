' Lists every MittelValue member as a MittelItem in a read-only collection ordered by ID, with
' shared lookups by ID, by value and for a fixed default. Each constructor and lookup rebuilds the
' items from the enum on every call, so separate calls never share item instances.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Thebe.Filters

Namespace Filters
Public NotInheritable Class MittelCollection
    Inherits ReadOnlyCollection(Of MittelItem)

#Region " Shared "

    Private Shared Function ListItems() As IEnumerable(Of MittelItem)
        ' Enum.GetValues returns members sorted by underlying value, and OrderBy is stable, so
        ' items with equal IDs keep that enum order.
        Return [Enum].GetValues(GetType(MittelValue)).Cast(Of MittelValue).Select(Function(q) New MittelItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of MittelItem, Boolean)) As IEnumerable(Of MittelItem)

        Return ListItems().Where(predicate)

    End Function

    Public Shared Function GetDefault() As MittelItem

        ' The default is the item for Bezeichnung; if no item matches, FirstOrDefault yields
        ' Nothing.
        Return ListItems().FirstOrDefault(Function(f) f.Value = MittelValue.Bezeichnung)

    End Function

    Public Shared Function GetByID(ID As Integer) As MittelItem

        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))

    End Function

    Public Shared Function GetByValue(Value_ As MittelValue) As MittelItem

        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)

    End Function

#End Region

    Public Sub New()

        ' ToList copies the sequence once, so the collection's contents are fixed at construction.
        MyBase.New(ListItems.ToList)

    End Sub

    Private Sub New(predicate As Func(Of MittelItem, Boolean))

        MyBase.New(ListItems(predicate).ToList)

    End Sub

    Public Function Selectable() As MittelCollection

        ' This filters a fresh enumeration of every member, not this instance's contents.
        Return New MittelCollection(Function(w) w.IsSelectable)

    End Function

End Class
End Namespace
