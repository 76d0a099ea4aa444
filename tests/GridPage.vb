Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Joins a column to a DataGrid as a page does, binds a table and reads the rendered rows.
''' </summary>
Friend Module GridPage

    Function Bind(ByVal column As DataGridColumn, ByVal source As Object) As DataGrid
        Dim grid As New DataGrid
        grid.AutoGenerateColumns = False
        grid.Columns.Add(column)
        grid.DataSource = source
        grid.DataBind()
        Return grid
    End Function

    Function Render(ByVal column As DataGridColumn, ByVal source As Object) As String
        Return Html(Bind(column, source))
    End Function

    Function Html(ByVal grid As DataGrid) As String
        Dim writer As New StringWriter
        grid.RenderControl(New HtmlTextWriter(writer))
        Return writer.ToString()
    End Function

    Function Table(ByVal ParamArray values() As Object) As DataTable
        Dim result As New DataTable
        result.Columns.Add("Value", GetType(Object))
        For Each value As Object In values
            result.Rows.Add(value)
        Next
        Return result
    End Function

    ''' <summary>Runs read with the thread's culture set to name.</summary>
    Function InCulture(Of T)(ByVal name As String, ByVal read As Func(Of T)) As T
        Dim previous As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
        Try
            Return read()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Function

    ''' <summary>The value of each text box, in row order.</summary>
    Function TextValues(ByVal html As String) As String()
        Return (From m As Match In Regex.Matches(html, "<input type=""text""(?: value=""([^""]*)"")?")
                Select m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>The selected option of each list, in row order.</summary>
    Function Selected(ByVal html As String) As String()
        Return (From m As Match In Regex.Matches(html, "<option selected=""selected"" value=""([^""]*)"">")
                Select m.Groups(1).Value).ToArray()
    End Function

End Module
