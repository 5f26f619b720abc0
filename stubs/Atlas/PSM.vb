' Stand-in for the maker's framework "Atlas": Atlas.Quartier.Api.PSM, the client of the federal
' plant-protection (PSM) API. The federal server can't be reached here: the lists are read from
' JSON files in the API's own shapes, from the folder that the setting "Atlas.PsmApiDirectory"
' (appSettings) names.

Namespace Atlas.Quartier.Api.PSM

    ''' <summary>An active substance of the API (wirkstoff).</summary>
    Public Class WirkstoffItem
        Public Property WirkstoffID As String = String.Empty
        Public Property WirkstoffBezeichnung As String = String.Empty
        Public Property WirkstoffBezeichnungEN As String = String.Empty
    End Class

    ''' <summary>A code with its text (kode).</summary>
    Public Class KodeItem
        Public Property KodeID As String = String.Empty
        Public Property KodeText As String = String.Empty
    End Class

    ''' <summary>What a merge into the server database did.</summary>
    Public Class MergeResult
        Public Property UpdatedOrInserted As Integer
    End Class

End Namespace
