' Provides every VerbrauchValue member as a VerbrauchItem in a read-only list sorted by ID. The
' shared lookups find a single item by ID, by value or for the None default. Selectable returns a
' new collection holding only items whose IsSelectable is True. Items are regenerated from the
' enum on every call.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Thebe.Filters

Namespace Filters
Public NotInheritable Class VerbrauchCollection
    Inherits ReadOnlyCollection(Of VerbrauchItem)

#Region " Shared "

    Private Shared Function ListItems() As IEnumerable(Of VerbrauchItem)
        ' Sorting by ID means the list order follows ID, not declaration order, wherever the two
        ' differ.
        Return [Enum].GetValues(GetType(VerbrauchValue)).Cast(Of VerbrauchValue).Select(Function(q) New VerbrauchItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of VerbrauchItem, Boolean)) As IEnumerable(Of VerbrauchItem)

        Return ListItems().Where(predicate)

    End Function

    Public Shared Function GetDefault() As VerbrauchItem

        ' Unlike the other collections, the default here is the None member; if it has no item,
        ' Nothing is returned.
        Return ListItems().FirstOrDefault(Function(f) f.Value = VerbrauchValue.None)

    End Function

    Public Shared Function GetByID(ID As Integer) As VerbrauchItem

        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))

    End Function

    Public Shared Function GetByValue(Value_ As VerbrauchValue) As VerbrauchItem

        ' A value outside the enum's defined members finds no item and yields Nothing.
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)

    End Function

#End Region

    Public Sub New()

        MyBase.New(ListItems.ToList)

    End Sub

    Private Sub New(predicate As Func(Of VerbrauchItem, Boolean))

        ' Only items passing the predicate are copied into the underlying list.
        MyBase.New(ListItems(predicate).ToList)

    End Sub

    Public Function Selectable() As VerbrauchCollection

        ' Filtering starts from the full member list again, so calling Selectable on an already
        ' filtered collection gives the same result.
        Return New VerbrauchCollection(Function(w) w.IsSelectable)

    End Function

End Class
End Namespace
