' Lists one GenehmigungItem per GenehmigungValue enum member, in ascending ID order, as a
' read-only collection. A filtered copy holds only items whose IsSelectable is true. The shared
' lookups rebuild the full list each time rather than reading an existing instance.
Namespace Filters
Public NotInheritable Class GenehmigungCollection
    Inherits ObjectModel.ReadOnlyCollection(Of GenehmigungItem)

    Private Shared Function ListItems() As IEnumerable(Of GenehmigungItem)
        Return [Enum].GetValues(GetType(GenehmigungValue)). _
            Cast(Of GenehmigungValue)(). _
            Select(Function(q) New GenehmigungItem(q)). _
            OrderBy(Function(NewItem) NewItem.ID)
    End Function

    Private Shared Function ListItems(predicate As Func(Of GenehmigungItem, Boolean)) As IEnumerable(Of GenehmigungItem)
        Return ListItems().Where(predicate)
    End Function

    Public Sub New()
        MyBase.New(ListItems().ToList())
    End Sub

    Private Sub New(predicate As Func(Of GenehmigungItem, Boolean))
        MyBase.New(ListItems(predicate).ToList())
    End Sub

    ''' <summary>
    ''' The default is the item whose Value is GenehmigungValue.Mittel. It is found by a linear scan
    ''' over a newly built list, so each call enumerates the whole enum.
    ''' </summary>
    Public Shared Function GetDefault() As GenehmigungItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = GenehmigungValue.Mittel)
    End Function

    Public Shared Function GetByID(ID As Integer) As GenehmigungItem
        Return ListItems().FirstOrDefault(Function(f) f.ID.Equals(ID))
    End Function

    Public Shared Function GetByValue(Value_ As GenehmigungValue) As GenehmigungItem
        Return ListItems().FirstOrDefault(Function(f) f.Value = Value_)
    End Function

    ''' <summary>
    ''' The predicate reaches the private constructor, which filters after sorting, so the result
    ''' keeps ID order.
    ''' </summary>
    Public Function Selectable() As GenehmigungCollection
        Return New GenehmigungCollection(Function(w) w.IsSelectable)
    End Function
End Class
End Namespace
