' Plain settable history category (ID, name, description), filled either by hand or from a data
' row.
Imports System.Data.SqlClient
Imports Atlas.Extensions

Public Class HistorieKategorieItem

    Public Property HistorieKategorieID As Integer = 0
    Public Property Kategorie As String = String.Empty
    Public Property Beschreibung As String = String.Empty

    Public Sub New()
    End Sub

    Protected Friend Sub New(Row As DataRow)
        ' A Nothing row leaves the defaults: ID 0 and empty texts.
        If Row Is Nothing Then Exit Sub

        HistorieKategorieID = Row.GetValue("HistorieKategorieID", HistorieKategorieID, False)
        Kategorie = Row.GetValue("Kategorie", Kategorie, False)
        Beschreibung = Row.GetValue("Beschreibung", Beschreibung, False)
    End Sub

End Class
