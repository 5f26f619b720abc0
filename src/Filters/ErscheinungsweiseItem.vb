Namespace Filters
''' <summary>
''' A item of (bibliographic) Erscheinungsweise
''' </summary>
Public Class ErscheinungsweiseItem
    ''' <summary>
    ''' Plain data holder: all three properties are settable and nothing validates them.
    ''' </summary>
    Property ID As Integer
    Property Name As String
    Property Description As String
End Class
End Namespace
