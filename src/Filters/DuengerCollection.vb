' Turns every DuengerValue enum member into a DuengerItem and exposes them as a read-only list
' sorted by item ID. The constructors and the shared lookups all rebuild this list from the enum
' on each call, so no state is kept between calls and new item objects are made every time.
Namespace Filters
Public NotInheritable Class DuengerCollection
    Inherits ObjectModel.ReadOnlyCollection(Of DuengerItem)

    Private Shared Function ListItems() As IEnumerable(Of DuengerItem)
        Return [Enum].GetValues(GetType(DuengerValue)). _
            Cast(Of DuengerValue)(). _
            Select(Function(q) New DuengerItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    ''' <summary>
    ''' Filters the freshly built, ID-ordered sequence, so the kept items stay in ID order.
    ''' </summary>
    Private Shared Function ListItems(predicate As Func(Of DuengerItem, Boolean)) As IEnumerable(Of DuengerItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    Private Sub New(predicate As Func(Of DuengerItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    Public Shared Function GetDefault() As DuengerItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = DuengerValue.Bezeichnung)
    End Function

    Public Shared Function GetByID(ID As Integer) As DuengerItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(Value_ As DuengerValue) As DuengerItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    ''' <summary>
    ''' Ignores this instance's contents and starts again from all enum values, so calling it on an
    ''' already filtered collection gives the same result.
    ''' </summary>
    Public Function Selectable() As DuengerCollection
        Return New DuengerCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
