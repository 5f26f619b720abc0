' SampleCollection turns a numeric range into a read-only list of SampleItem objects, one per ID,
' and MachWas filters it with a predicate and shows the matches in a modal debug list.
Option Explicit On
Option Infer On
Option Strict On

Imports System.Collections.ObjectModel

Public NotInheritable Class SampleCollection
   Inherits ReadOnlyCollection(Of SampleItem)

   Private Shared Function GetItems(ByVal IDs As IEnumerable(Of Int32)) As IEnumerable(Of SampleItem)
      Return IDs.Select(Function(q) New SampleItem With {.ID = q})
   End Function

   Public Sub New(ByVal RangeFrom As Int32, ByVal RangeTo As Int32)
      ' Count is RangeTo - RangeFrom + 1, so 3 to 5 yields items with IDs 3, 4 and 5.
      MyBase.New(GetItems(Enumerable.Range(RangeFrom, (RangeTo - RangeFrom) + 1)).ToList)
   End Sub

   Public Sub MachWas(ByVal predicate As Func(Of SampleItem, Boolean))
      Dim t As IEnumerable(Of SampleItem) = Items.Where(predicate)

      Using fLD As New Atlas.frm_ListDebug(t.ToList, "", True, False)
         fLD.ShowDialog()
      End Using
   End Sub

End Class

Public Class SampleItem
   Public Sub New()
      ID = 0
   End Sub

   Public Property ID As Int32
   Public Property Text As String

   ''' <summary>
   ''' IDs of zero or below count as invalid.
   ''' </summary>
   Public ReadOnly Property IDInvalid As Boolean
      Get
         Return ID <= 0
      End Get
   End Property


#Region "Overrides"

   Public Overrides Function ToString() As String
      Return String.Join(", ", New Object() {ID, Text})
   End Function

#End Region

End Class
