' Presents every HistorieValue enum member as a HistorieItem in a read-only list ordered by ID.
' The public constructor keeps all members, and Selectable keeps those marked selectable. The
' shared methods search a fresh copy for a given ID, value or the Sichtbar_Ja default.
Namespace Filters
Public NotInheritable Class HistorieCollection
    Inherits ObjectModel.ReadOnlyCollection(Of HistorieItem)

    Private Shared Function ListItems() As IEnumerable(Of HistorieItem)
        Return [Enum].GetValues(GetType(HistorieValue)). _
            Cast(Of HistorieValue)(). _
            Select(Function(q) New HistorieItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of HistorieItem, Boolean)) As IEnumerable(Of HistorieItem)
        Return ListItems().Where(predicate)
    End Function

    ''' <summary>
    ''' Keeps every enum member, including those whose IsSelectable is false.
    ''' </summary>
    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    Private Sub New(predicate As Func(Of HistorieItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    Public Shared Function GetDefault() As HistorieItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = HistorieValue.Sichtbar_Ja)
    End Function

    ''' <summary>
    ''' The returned object is newly built and is not an element of any existing HistorieCollection
    ''' instance.
    ''' </summary>
    Public Shared Function GetByID(ID As Integer) As HistorieItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(Value_ As HistorieValue) As HistorieItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    Public Function Selectable() As HistorieCollection
        Return New HistorieCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
