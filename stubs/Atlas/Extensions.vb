' Stand-in for the maker's framework "Atlas": Atlas.Extensions, the extension methods that Thebe
' calls on strings, rows, files, forms, grids and connections.

Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Atlas.Extensions

    Public Module Extensions_String

        <Extension> Public Function IsEmptyOrNothing(Value As String) As Boolean
            Return String.IsNullOrEmpty(Value)
        End Function

        <Extension> Public Function ReplaceNothing(Value As String) As String
            Return If(Value, String.Empty)
        End Function

        ''' <summary>The text cut to at most Length characters; Nothing gives an empty text.</summary>
        <Extension> Public Function SetLength(Value As String, Length As Integer) As String
            Value = If(Value, String.Empty)
            Return If(Value.Length > Length, Value.Substring(0, Length), Value)
        End Function

        <Extension> Public Function XEquals(Value As String, Other As String) As Boolean
            Return String.Equals(Value, Other, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Substring that never throws: out-of-range parts are cut off.</summary>
        <Extension> Public Function XSubString(Value As String, StartIndex As Integer, Length As Integer) As String
            Value = If(Value, String.Empty)
            If StartIndex >= Value.Length Then Return String.Empty
            Return Value.Substring(StartIndex, Math.Min(Length, Value.Length - StartIndex))
        End Function

        <Extension> Public Function WhereNotIsNullOrEmpty(Values As IEnumerable(Of String)) As IEnumerable(Of String)
            Return Values.Where(Function(q) Not String.IsNullOrEmpty(q))
        End Function

        <Extension> Public Function Joined(Values As IEnumerable(Of String), Separator As String) As String
            Return String.Join(Separator, Values)
        End Function

        <Extension> Public Function Join(Values As IEnumerable(Of String), Separator As String) As String
            Return String.Join(Separator, Values)
        End Function

        ''' <summary>Shows the text in a plain read-only window (debug output of SQL).</summary>
        <Extension> Public Sub Debug(Value As StringBuilder)
            Using f As New Form With {.Text = "Debug", .Width = 900, .Height = 600, .StartPosition = FormStartPosition.CenterScreen}
                f.Controls.Add(New TextBox With {.Name = "tb_Debug", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = Value.ToString})
                f.ShowDialog()
            End Using
        End Sub

    End Module

    Public Module Extensions_Object

        ''' <summary>The public properties of an object, as table columns.</summary>
        <Extension> Public Function GetColumns(Value As Object) As IEnumerable(Of Reflection.PropertyInfo)
            Return Value.GetType.GetProperties()
        End Function

        ''' <summary>A Boolean as SQL literal.</summary>
        <Extension> Public Function ToSql(Value As Boolean, Connection As Connector.ConnectionData) As String
            Return If(Value, "1", "0")
        End Function

        ''' <summary>The numbers as a comma separated SQL list; an empty list gives "0" when NotEmpty.</summary>
        <Extension> Public Function ToSql(Values As IEnumerable(Of Integer), NotEmpty As Boolean) As String
            If NotEmpty AndAlso Not Values.Any Then Return "0"
            Return String.Join(", ", Values)
        End Function

        <Extension> Public Function HasAny(Of T)(Values As IEnumerable(Of T)) As Boolean
            Return Values IsNot Nothing AndAlso Values.Any
        End Function

    End Module

    Public Module Extensions_DataRow

        ''' <summary>
        ''' The column's value converted to the type of DefaultValue; DefaultValue for a missing
        ''' column, DBNull or a value that does not convert (unless ThrowOnError).
        ''' </summary>
        <Extension> Public Function GetValue(Of T)(Row As DataRow, ColumnName As String, DefaultValue As T, Optional ThrowOnError As Boolean = False) As T
            If Row Is Nothing OrElse Row.Table Is Nothing OrElse Not Row.Table.Columns.Contains(ColumnName) Then Return DefaultValue
            Return ConvertValue(Row(ColumnName), DefaultValue, ThrowOnError)
        End Function

        <Extension> Public Function GetValue(Of T)(Row As DataRow, ColumnName As String) As T
            Return GetValue(Row, ColumnName, CType(Nothing, T))
        End Function

        <Extension> Public Function Any(Columns As DataColumnCollection) As Boolean
            Return Columns IsNot Nothing AndAlso Columns.Count > 0
        End Function

        Friend Function ConvertValue(Of T)(Value As Object, DefaultValue As T, ThrowOnError As Boolean) As T
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DefaultValue
            Try
                Dim Target As Type = GetType(T)
                Target = If(Nullable.GetUnderlyingType(Target), Target)
                If TypeOf Value Is T Then Return CType(Value, T)
                If Target.IsEnum Then Return CType([Enum].ToObject(Target, Convert.ToInt64(Value)), T)
                Return CType(Convert.ChangeType(Value, Target, Globalization.CultureInfo.InvariantCulture), T)
            Catch ex As Exception
                If ThrowOnError Then Throw
                Return DefaultValue
            End Try
        End Function

    End Module

    Public Module Extensions_DataGridViewRow

        <Extension> Public Function GetValue(Of T)(Row As DataGridViewRow, ColumnName As String, DefaultValue As T, Optional ThrowOnError As Boolean = False) As T
            If Row Is Nothing OrElse Row.DataGridView Is Nothing OrElse Not Row.DataGridView.Columns.Contains(ColumnName) Then Return DefaultValue
            Return ConvertValue(Row.Cells(ColumnName).Value, DefaultValue, ThrowOnError)
        End Function

    End Module

    Public Module Extensions_DataGridView

        <Extension> Public Sub DoubleBuffered(Grid As DataGridView)
            GetType(DataGridView).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Grid, True, Nothing)
        End Sub

    End Module

    Public Module Extensions_ComboBox

        ''' <summary>The selected item as T; False when nothing of that type is selected.</summary>
        <Extension> Public Function SelectedItemTryParse(Of T As Class)(Box As ComboBox, ByRef Result As T) As Boolean
            Result = TryCast(Box.SelectedItem, T)
            Return Result IsNot Nothing
        End Function

    End Module

    Public Module Extensions_FileInfo

        <Extension> Public Sub CreateDirectory(File As IO.FileInfo)
            If Not File.Directory.Exists Then File.Directory.Create()
        End Sub

        <Extension> Public Function TryDelete(File As IO.FileInfo) As Boolean
            Try
                File.Refresh()
                If File.Exists Then File.Delete()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        <Extension> Public Function NameWithoutExtension(File As IO.FileInfo) As String
            Return IO.Path.GetFileNameWithoutExtension(File.Name)
        End Function

        ''' <summary>Opens the file with the desktop's default program; Wait waits until it is closed.</summary>
        <Extension> Public Sub Show(File As IO.FileInfo, Optional Wait As Boolean = False)
            Using p = Process.Start(New ProcessStartInfo With {.FileName = File.FullName, .UseShellExecute = True})
                If Wait AndAlso p IsNot Nothing Then p.WaitForExit()
            End Using
        End Sub

    End Module

    Public Module Extensions_Sheet

        ''' <summary>The cells of the header row.</summary>
        <Extension> Public Function GetSheetColumns(Sheet As NPOI.SS.UserModel.ISheet) As IEnumerable(Of NPOI.SS.UserModel.ICell)
            Return If(Sheet.GetRow(0)?.Cells, New List(Of NPOI.SS.UserModel.ICell))
        End Function

        <Extension> Public Function GetSheetRows(Sheet As NPOI.SS.UserModel.ISheet) As IEnumerable(Of NPOI.SS.UserModel.IRow)
            Return Enumerable.Range(Sheet.FirstRowNum, Sheet.LastRowNum - Sheet.FirstRowNum + 1).Select(Function(i) Sheet.GetRow(i)).Where(Function(r) r IsNot Nothing).ToList
        End Function

    End Module

    Public Module Extensions_Stopwatch

        <Extension> Public Sub Show(Watch As Stopwatch, Caption As String)
            Diagnostics.Debug.WriteLine($"{Caption}: {Watch.Elapsed}")
        End Sub

    End Module

    Public Module Extensions_Form

        ''' <summary>Takes over the owner's font and colours.</summary>
        <Extension> Public Sub TakeOwnerStyle(Form As Form, TakeSize As Boolean)
            If Form.Owner Is Nothing Then Exit Sub
            Form.Font = Form.Owner.Font
            Form.BackColor = Form.Owner.BackColor
            If TakeSize Then Form.Size = Form.Owner.Size
        End Sub

        <Extension> Public Sub HideOwner(Form As Form)
            If Form.Owner IsNot Nothing Then Form.Owner.Hide()
        End Sub

        <Extension> Public Sub ShowOwner(Form As Form)
            If Form.Owner IsNot Nothing Then Form.Owner.Show()
        End Sub

    End Module

    Public Module Extensions_HttpClient

        ''' <summary>Identifies the program to the server; Host names the service it is meant for.</summary>
        <Extension> Public Sub AddDefaultUserAgent(Client As Net.Http.HttpClient, Optional Host As Object = Nothing)
            Client.DefaultRequestHeaders.UserAgent.ParseAdd($"{Application.ProductName}/{Application.ProductVersion}")
        End Sub

    End Module

    Public Module Extensions_Connection

        Public Function GetAutoIncrementString(Connection As Microsoft.Data.SqlClient.SqlConnection) As String
            Return "INT IDENTITY(1,1) NOT NULL"
        End Function

        Public Function GetAutoIncrementString(Connection As MySqlConnector.MySqlConnection) As String
            Return "INT NOT NULL AUTO_INCREMENT"
        End Function

    End Module

End Namespace


Namespace Atlas.Web

    Public Module Url
        ''' <summary>The address with the parameters as query string; Encode escapes the values.</summary>
        Public Function UrlBuilder(Address As String, Parameters As Dictionary(Of String, Object), Encode As Boolean) As Uri
            Dim Query = String.Join("&", Parameters.Select(Function(p) $"{p.Key}={If(Encode, Uri.EscapeDataString(CStr(p.Value)), CStr(p.Value))}"))
            Return New Uri(If(Query.Length = 0, Address, $"{Address}?{Query}"))
        End Function
    End Module

End Namespace
