' Wraps each ResistenzgruppeValue member in a ResistenzgruppeItem and holds them, ordered by ID,
' in a read-only collection. The shared functions look items up by ID, by value or as the
' Gruppenname default, while Selectable narrows the set to items whose IsSelectable is True.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Thebe.Filters

Namespace Filters
Public NotInheritable Class ResistenzgruppeCollection
    Inherits ReadOnlyCollection(Of ResistenzgruppeItem)

#Region " Shared "

    Private Shared Function ListItems() As IEnumerable(Of ResistenzgruppeItem)
        ' The query is lazy and new items are created on each enumeration, so two calls return
        ' different item objects for the same member.
        Return [Enum].GetValues(GetType(ResistenzgruppeValue)).Cast(Of ResistenzgruppeValue).Select(Function(q) New ResistenzgruppeItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of ResistenzgruppeItem, Boolean)) As IEnumerable(Of ResistenzgruppeItem)

        ' The predicate runs once per item when the caller enumerates, here through ToList in the
        ' private constructor.
        Return ListItems().Where(predicate)

    End Function

    Public Shared Function GetDefault() As ResistenzgruppeItem

        ' If no member maps to Gruppenname, the result is Nothing rather than an exception.
        Return ListItems().FirstOrDefault(Function(f) f.Value = ResistenzgruppeValue.Gruppenname)

    End Function

    Public Shared Function GetByID(ID As Integer) As ResistenzgruppeItem

        ' This is a linear scan over all members on each call; with duplicate IDs the first in ID
        ' order wins.
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))

    End Function

    Public Shared Function GetByValue(Value_ As ResistenzgruppeValue) As ResistenzgruppeItem

        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)

    End Function

#End Region

    Public Sub New()

        MyBase.New(ListItems.ToList)

    End Sub

    Private Sub New(predicate As Func(Of ResistenzgruppeItem, Boolean))

        ' The predicate is applied before ToList, so only matching items are stored.
        MyBase.New(ListItems(predicate).ToList)

    End Sub

    Public Function Selectable() As ResistenzgruppeCollection

        Return New ResistenzgruppeCollection(Function(w) w.IsSelectable)

    End Function

End Class
End Namespace
