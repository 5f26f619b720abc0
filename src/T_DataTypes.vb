' Exposes the SortierungValue and VerwendbarValue enums as read-only, text-sorted collections of
' item wrappers with lookup helpers. Every shared lookup calls ListItems, which enumerates all
' enum values and creates fresh items, so two calls never return the same instance.
Imports System.Collections.ObjectModel
Imports Atlas.Dialog.DataType_

Public NotInheritable Class SortierungCollection
	Inherits ReadOnlyCollection(Of SortierungItem)

	''' <summary>
	''' One item per enum value, ordered alphabetically by the item's Text rather than by the
	''' numeric enum value.
	''' </summary>
	Private Shared Function ListItems() As IEnumerable(Of SortierungItem)
		Return [Enum].GetValues(GetType(SortierungValue)).Cast(Of SortierungValue).Select(Function(q) New SortierungItem(q)).OrderBy(Function(NewItem) NewItem.Text)
	End Function

	Public Sub New()
		' ToList materialises the sequence because ReadOnlyCollection wraps an IList.
		MyBase.New(ListItems.ToList)
	End Sub

	''' <summary>
	''' Gives the same result as GetBezeichnungTyp.
	''' </summary>
	Public Shared Function GetDefault() As SortierungItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = SortierungValue.BezeichnungTyp)
	End Function

	Public Shared Function GetByID(ID As Integer) As SortierungItem
		' Returns Nothing when no item has the given ID.
		Return ListItems.FirstOrDefault(Function(f) f.ID.Equals(ID))
	End Function

	Public Shared Function GetByValue(Value_ As SortierungValue) As SortierungItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = Value_)
	End Function

	Public Shared Function GetBezeichnungTyp() As SortierungItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = SortierungValue.BezeichnungTyp)
	End Function

	Public Shared Function GetTypBezeichnung() As SortierungItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = SortierungValue.TypBezeichnung)
	End Function

End Class

Public NotInheritable Class VerwendbarCollection
	Inherits ReadOnlyCollection(Of VerwendbarItem)

	Private Shared Function ListItems() As IEnumerable(Of VerwendbarItem)
		Return [Enum].GetValues(GetType(VerwendbarValue)).Cast(Of VerwendbarValue).Select(Function(q) New VerwendbarItem(q)).OrderBy(Function(NewItem) NewItem.Text)
	End Function

	Public Sub New()
		MyBase.New(ListItems.ToList)
	End Sub

	''' <summary>
	''' Picks the item that wraps VerwendbarValue.Yes.
	''' </summary>
	Public Shared Function GetDefault() As VerwendbarItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = VerwendbarValue.Yes)
	End Function

	Public Shared Function GetByID(ID As Integer) As VerwendbarItem
		Return ListItems.FirstOrDefault(Function(f) f.ID.Equals(ID))
	End Function

	Public Shared Function GetByValue(Value_ As VerwendbarValue) As VerwendbarItem
		Return ListItems.FirstOrDefault(Function(f) f.Value = Value_)
	End Function

End Class
