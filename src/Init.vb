' Creates a SampleCollection covering the range Int32.MinValue through Int32.MaxValue.
Option Explicit On
Option Infer On
Option Strict On

Imports Atlas

Public Module Init

#Region "DoStuff"

   Public Sub DoStuff()
      Dim ItemCollection As New SampleCollection(Int32.MinValue, Int32.MaxValue)
   End Sub

#End Region

End Module
