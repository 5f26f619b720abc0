' Holds one Auflage record (AuflageID, Auflage, Bemerkung), created empty or filled from a grid
' row or a data row.
Option Explicit On
Option Infer On
Option Strict On

Imports System.Windows.Forms
Imports Atlas.Common
Imports Atlas.Common.Cnst
Imports Atlas.Common.DefaultValues
Imports Atlas.Extensions

Public Class AuflageItem

   Public Sub New()
      AuflageID = 0
      Auflage = String.Empty
      Bemerkung = String.Empty
   End Sub

   ''' <summary>
   ''' Defaults are set first, so a Nothing row leaves ID 0 and empty strings; each GetValue call
   ''' gets the current default as its second argument.
   ''' </summary>
   Public Sub New(ByVal Row As DataGridViewRow)
      AuflageID = 0
      Auflage = String.Empty
      Bemerkung = String.Empty

      If Row Is Nothing Then Exit Sub

      AuflageID = Row.GetValue(NameOf(AuflageID), AuflageID)
      Auflage = Row.GetValue(NameOf(Auflage), Auflage)
      Bemerkung = Row.GetValue(NameOf(Bemerkung), Bemerkung)
   End Sub

   Protected Friend Sub New(ByVal Row As DataRow)
      AuflageID = 0
      Auflage = String.Empty
      Bemerkung = String.Empty

      If Row Is Nothing Then Exit Sub

      AuflageID = Row.GetValue(NameOf(AuflageID), AuflageID)
      Auflage = Row.GetValue(NameOf(Auflage), Auflage)
      Bemerkung = Row.GetValue(NameOf(Bemerkung), Bemerkung)
   End Sub

   ''' <summary>
   ''' ReadOnly, so only the constructors can set it.
   ''' </summary>
   Public ReadOnly Property AuflageID As Integer

   Public Property Auflage As String

   Public Property Bemerkung As String

End Class
