' Exposes every AuflageValue member as an AuflagenItem in a read-only list ordered by item ID,
' with static lookups by value or ID. ListItems rebuilds the items from the enum on each call, so
' no state is shared between calls.
Imports System.Collections.ObjectModel

Namespace Filters

Public NotInheritable Class AuflageCollection
    Inherits ReadOnlyCollection(Of AuflagenItem)

#Region "Methods for Items"

    Private Shared Function ListItems() As IEnumerable(Of AuflagenItem)
        ' Each call makes new items, so a lookup never returns an instance held by a collection.
        Return [Enum].GetValues(GetType(AuflageValue)).Cast(Of AuflageValue).
                                                       Select(Function(q) New AuflagenItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(ByVal predicate As Func(Of AuflagenItem, Boolean)) As IEnumerable(Of AuflagenItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems.ToList)
    End Sub

    Private Sub New(ByVal predicate As Func(Of AuflagenItem, Boolean))
        MyBase.New(ListItems(predicate).ToList)
    End Sub

    Public Shared Function GetDefault() As AuflagenItem
        Return ListItems.FirstOrDefault(Function(f) f.Value = AuflageValue.Auflage)
    End Function

    Public Shared Function GetByID(ByVal ID As Integer) As AuflagenItem
        ' An ID matching no item gives Nothing.
        Return ListItems.FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(ByVal Value_ As AuflageValue) As AuflagenItem
        Return ListItems.FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    Public Function Selectable() As AuflageCollection
        ' Starts again from the whole enum, not from this instance's items.
        Return New AuflageCollection(Function(w) w.IsSelectable)
    End Function

#End Region

End Class
End Namespace
