Imports Atlas.Quartier.Api.PSM

Namespace Api.PSM
Partial Public NotInheritable Class ImportAgent : Inherits Agent

    '-- waehrend der laufzeit eines imports gesammelte daten
    Private Property TmpMittelCollection As Thebe.MittelCollection

    Private ReadOnly Property CodeFilter() As IEnumerable(Of String)
        Get
            ' Fresh array per call; callers cannot change the filter for later reads.
            Return New String() {"SF", "EO"}
        End Get
    End Property

    Private ReadOnly Property TmpDataOverallCount As Integer
        Get
            Dim ret As Integer = 0

            ' No collection yet counts as zero items.
            ret += If(TmpMittelCollection Is Nothing, 0, TmpMittelCollection.Count)

            Return ret
        End Get
    End Property

End Class
End Namespace
