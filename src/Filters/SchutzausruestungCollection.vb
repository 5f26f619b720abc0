' Builds a read-only, ID-ordered collection of SchutzausruestungItem objects, one per
' SchutzausruestungValue member, created from the enum each time it is needed. The shared lookups
' scan that generated sequence by ID or value, or for the KodeID default. Selectable passes
' IsSelectable to the private constructor to create a filtered instance.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Thebe.Filters

Namespace Filters
Public NotInheritable Class SchutzausruestungCollection
    Inherits ReadOnlyCollection(Of SchutzausruestungItem)

#Region " Shared "

    Private Shared Function ListItems() As IEnumerable(Of SchutzausruestungItem)
        ' The Cast succeeds because Enum.GetValues returns an array typed as the enum itself.
        Return [Enum].GetValues(GetType(SchutzausruestungValue)).Cast(Of SchutzausruestungValue).Select(Function(q) New SchutzausruestungItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of SchutzausruestungItem, Boolean)) As IEnumerable(Of SchutzausruestungItem)

        Return ListItems().Where(predicate)

    End Function

    Public Shared Function GetDefault() As SchutzausruestungItem

        ' KodeID is the default member, and Nothing is returned if no item holds that value.
        Return ListItems().FirstOrDefault(Function(f) f.Value = SchutzausruestungValue.KodeID)

    End Function

    Public Shared Function GetByID(ID As Integer) As SchutzausruestungItem

        ' ID.Equals compares by value, and an ID with no match returns Nothing.
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))

    End Function

    Public Shared Function GetByValue(Value_ As SchutzausruestungValue) As SchutzausruestungItem

        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)

    End Function

#End Region

    Public Sub New()

        ' The whole sequence is materialised here, so later enumeration does not recreate items.
        MyBase.New(ListItems.ToList)

    End Sub

    Private Sub New(predicate As Func(Of SchutzausruestungItem, Boolean))

        MyBase.New(ListItems(predicate).ToList)

    End Sub

    Public Function Selectable() As SchutzausruestungCollection

        ' The result is a new instance, and this collection is left unchanged.
        Return New SchutzausruestungCollection(Function(w) w.IsSelectable)

    End Function

End Class
End Namespace
