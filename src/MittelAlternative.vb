' Bundles three filter selections (a MittelItem, a KennzeichnungItem and an AuflageItem) into one
' object whose read-only properties are set once by the constructor.
Imports Thebe.Filters

Public NotInheritable Class MittelAlternative
    Public ReadOnly Property MittelFilter As MittelItem
    Public ReadOnly Property Kennzeichnung As KennzeichnungItem
    Public ReadOnly Property Auflage As AuflageItem

    Public Sub New(Selected_Filter As MittelItem,
                   Selected_Kennzeichnung As KennzeichnungItem,
                   Selected_Auflage As AuflageItem)

        MittelFilter = Selected_Filter

        Kennzeichnung = Selected_Kennzeichnung

        Auflage = Selected_Auflage

    End Sub

End Class
