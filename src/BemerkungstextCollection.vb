''' <summary>
''' Lists every BemerkungstextValue member as a read-only collection of display items, sorted by
''' their label text. The shared lookup functions build a fresh, independent list on each call and
''' never read an instance's contents.
''' </summary>
Public NotInheritable Class BemerkungstextCollection
    Inherits ObjectModel.ReadOnlyCollection(Of BemerkungstextItem)

    ''' <summary>
    ''' Builds one item per enum member. Because the items are ordered by Text, Leer, whose label is
    ''' an empty string, comes first.
    ''' </summary>
    Private Shared Function ListItems() As IEnumerable(Of BemerkungstextItem)
        Return From NewValue As BemerkungstextValue In [Enum].GetValues(GetType(BemerkungstextValue)).Cast(Of BemerkungstextValue)()
               Let NewItem As BemerkungstextItem = New BemerkungstextItem(NewValue)
               Order By NewItem.Text Ascending
               Select NewItem
    End Function

    Sub New()
        MyBase.New(ListItems().ToList())

    End Sub

    ''' <summary>
    ''' Searches the freshly built list, so each call allocates every item again.
    ''' </summary>
    Public Shared Function [GetDefault]() As BemerkungstextItem
        Return (From C As BemerkungstextItem In ListItems()
                Where C.Value = BemerkungstextValue.Einzelantrag).FirstOrDefault()

    End Function

    ''' <summary>
    ''' An ID that matches no member yields Nothing rather than an exception.
    ''' </summary>
    Public Shared Function GetByID(ID As Integer) As BemerkungstextItem
        Return (From C As BemerkungstextItem In ListItems()
                Where C.ID.Equals(ID)).FirstOrDefault()

    End Function

    Public Shared Function GetByValue(Value_ As BemerkungstextValue) As BemerkungstextItem
        Return (From C As BemerkungstextItem In ListItems()
                Where C.Value = Value_).FirstOrDefault()

    End Function

End Class
