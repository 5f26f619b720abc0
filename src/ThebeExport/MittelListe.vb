' Groups a list of Mittel with a top and a bottom TextItem, and its getters never return Nothing.
Imports Atlas.Quartier

Namespace ThebeExport

    Public NotInheritable Class MittelListe

        Private Property FieldItems As List(Of Mittel) = New List(Of Mittel)
        Public Property Items As List(Of Mittel)
            Get
                ' A fresh empty instance is returned but not stored, so edits to it are lost while
                ' the backing field is Nothing.
                Return If(FieldItems Is Nothing, New List(Of Mittel), FieldItems)
            End Get
            Set(ByVal Value As List(Of Mittel))
                ' Setting appends the given items to the existing list instead of replacing it,
                ' and Nothing appends nothing.
                FieldItems.AddRange(If(Value Is Nothing, New List(Of Mittel), Value))
            End Set
        End Property

        Private Property FieldTop As TextItem = New TextItem
        Public Property Top As TextItem
            Get
                Return If(FieldTop Is Nothing, New TextItem, FieldTop)
            End Get
            Set(ByVal Value As TextItem)
                ' Nothing is accepted here, after which every read returns a new, unstored
                ' TextItem.
                FieldTop = Value
            End Set
        End Property

        Private Property FieldBottom As TextItem = New TextItem
        Public Property Bottom As TextItem
            Get
                Return If(FieldBottom Is Nothing, New TextItem, FieldBottom)
            End Get
            Set(ByVal Value As TextItem)
                FieldBottom = Value
            End Set
        End Property

    End Class

End Namespace
