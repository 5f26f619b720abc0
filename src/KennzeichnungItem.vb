' Marking entry on top of Kode, combining a KodeID with a marking text and an addition, built from
' a row, from a KodeItem or by hand, with two display forms for lists.
Imports System.Data.SqlClient
Imports Atlas.Extensions
Imports Atlas.Quartier.Api.PSM

Public Class KennzeichnungItem
    Inherits Kode

    Public ReadOnly Property KennzeichnungID As Integer = 0

    Private Property FieldKennzeichnung As String = String.Empty

    Public Property Kennzeichnung As String
        Get
            Return FieldKennzeichnung.ReplaceNothing
        End Get
        Set(value As String)
            FieldKennzeichnung = value
        End Set
    End Property

    Private Property FieldZusatz As String = String.Empty

    Public Property Zusatz As String
        Get
            Return FieldZusatz.ReplaceNothing
        End Get
        Set(value As String)
            FieldZusatz = value
        End Set
    End Property

    Public ReadOnly Property DisplayMember As String
        Get
            ' Empty parts are skipped: KodeID k with marking "X" gives "k: X", and with no marking
            ' just "k".
            Return String.Join(": ", {KodeID, Kennzeichnung}.WhereNotIsNullOrEmpty)
        End Get
    End Property

    Public ReadOnly Property DisplayMemberReverse As String
        Get
            ' The bracketed part is never empty, so an empty marking still gives "(k)".
            Return String.Join(" ", {Kennzeichnung, $"({KodeID})"}.WhereNotIsNullOrEmpty)
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Takes the code's ID and uses its text as Zusatz, while the marking starts empty and
    ''' KennzeichnungID stays 0.
    ''' </summary>
    Protected Friend Sub New(Kode As KodeItem)
        KodeID = Kode.KodeID
        Kennzeichnung = String.Empty
        Zusatz = Kode.KodeText
    End Sub

    Protected Friend Sub New(Row As DataRow)
        ' A Nothing row keeps every default.
        If Row Is Nothing Then Exit Sub

        _KennzeichnungID = Row.GetValue("KennzeichnungID", KennzeichnungID, False)
        KodeID = Row.GetValue("KodeID", KodeID, False)
        Kennzeichnung = Row.GetValue("Kennzeichnung", Kennzeichnung, False)
        Zusatz = Row.GetValue("Zusatz", Zusatz, False)
    End Sub

End Class
