' Lists every BetriebValue member as a BetriebItem in a read-only collection sorted by item ID,
' and offers static lookups by value or ID plus a default of Aktiv_Ja. Items come from the enum
' each time ListItems runs, so nothing is cached or shared.
Imports System.Collections.ObjectModel

Namespace Filters

Public NotInheritable Class BetriebCollection
    Inherits ReadOnlyCollection(Of BetriebItem)

#Region "Methods for Items"

    Private Shared Function ListItems() As IEnumerable(Of BetriebItem)
        ' Creates new items per call, so a looked-up item is never the same instance as one in a
        ' collection.
        Return [Enum].GetValues(GetType(BetriebValue)).Cast(Of BetriebValue).
                                                       Select(Function(q) New BetriebItem(q)).OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(ByVal predicate As Func(Of BetriebItem, Boolean)) As IEnumerable(Of BetriebItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems.ToList)
    End Sub

    Private Sub New(ByVal predicate As Func(Of BetriebItem, Boolean))
        MyBase.New(ListItems(predicate).ToList)
    End Sub

    Public Shared Function GetDefault() As BetriebItem
        Return ListItems.FirstOrDefault(Function(f) f.Value = BetriebValue.Aktiv_Ja)
    End Function

    Public Shared Function GetByID(ByVal ID As Integer) As BetriebItem
        ' Gives Nothing when no item has the ID.
        Return ListItems.FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(ByVal Value_ As BetriebValue) As BetriebItem
        Return ListItems.FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    Public Function Selectable() As BetriebCollection
        ' Filters the whole enum afresh, ignoring what this instance already holds.
        Return New BetriebCollection(Function(w) w.IsSelectable)
    End Function

#End Region

End Class
End Namespace
