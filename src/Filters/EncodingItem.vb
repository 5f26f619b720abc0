Imports System.Text

Namespace Filters
''' <summary>
''' Encapsulates a text encoding
''' </summary>
Public NotInheritable Class EncodingItem

    Private _Encoding As Encoding

    ''' <summary>
    ''' A text encoding
    ''' </summary>
    ReadOnly Property Encoding As Encoding
        Get
            Return _Encoding
        End Get
    End Property

    ''' <summary>
    ''' The name of the character encoding
    ''' </summary>
    ReadOnly Property Name As String
        Get
            Return _Encoding.EncodingName
        End Get
    End Property

    ''' <summary>
    ''' If a byte pattern can be removed from the content
    ''' </summary>
    ReadOnly Property RequiresPreambleRemoval As Boolean
        Get
            ' True only when the encoding writes a byte order mark. For example,
            ' UTF8Encoding(True) yields a three-byte preamble.
            Return _Encoding.GetPreamble.Any
        End Get
    End Property

    ''' <summary>
    ''' The pattern that can be removed before applying text encoding
    ''' </summary>
    ReadOnly Property Preamble As Byte()
        Get
            Return _Encoding.GetPreamble
        End Get
    End Property

    ''' <summary>
    ''' Private, so instances come only from the shared factory methods.
    ''' </summary>
    Private Sub New(encoding As Encoding)
        _Encoding = encoding
    End Sub

    ''' <summary>
    ''' The text encoding implementation
    ''' </summary>
    ''' <returns>The type name of the encoding</returns>
    Public Overrides Function ToString() As String
        ' Returns the encoding's type name rather than EncodingName, so it differs from Name.
        Return _Encoding.ToString()
    End Function

#Region "Static methods"

    ''' <summary>
    ''' Returns the default encoding option (UTF-8)
    ''' </summary>
    ''' <returns>The default encoding selection</returns>
    Public Shared Function GetDefaultItem() As EncodingItem
        Return CreateItemByBOM(Nothing)
    End Function

    ''' <summary>
    ''' Generates a list of encodings
    ''' </summary>
    ''' <param name="encodings">Text encodings</param>
    ''' <returns>Dictonary of the encodings</returns>
    Public Shared Function GetList(ParamArray encodings As Encoding()) As Dictionary(Of String, EncodingItem)
        ' Items are keyed by EncodingName, so two encodings with the same display name make
        ' ToDictionary throw. A Nothing entry becomes the UTF-8 default.
        Return encodings.Select(Function(x) EncodingItem.CreateItemByBOM(x)).ToDictionary(Function(x) x.Name)
    End Function
    ''' <summary>
    ''' Prepare the item for a text encoding
    ''' </summary>
    ''' <param name="encoding">Any text encoding</param>
    ''' <returns>An item</returns>
    Protected Shared Function CreateItemByBOM(encoding As Encoding) As EncodingItem
        ' Nothing falls back to UTF-8 without a byte order mark, so the default item has an empty
        ' preamble and needs no removal.
        Return New EncodingItem(If(encoding, New UTF8Encoding(False)))
    End Function
#End Region


End Class
End Namespace
