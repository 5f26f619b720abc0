Namespace Api.PSM

    Partial Public NotInheritable Class ImportAgent

        Inherits Atlas.Quartier.Api.PSM.Agent

    End Class

End Namespace
