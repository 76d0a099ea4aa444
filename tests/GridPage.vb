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

    ''' <summary>
    ''' On a month-first (en-US) server, binds 12 Nov 2024 and a second row, posts "05/12/2026" into
    ''' the second row's box as a postback would, and renders.
    ''' </summary>
    Function RenderWithPostedDate(ByVal column As DataGridColumn) As String
        Return InCulture("en-US", Function()
                                      Dim grid As DataGrid = Bind(column, Table(New Date(2024, 11, 12), Now))
                                      CObj(grid.Items(1).Cells(0).Controls(0)).txtBox.Text = "05/12/2026"
                                      Return Html(grid)
                                  End Function)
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
