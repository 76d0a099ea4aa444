Imports System.Web.UI.WebControls

''' <summary>
''' The code-behind of Default.aspx: binds a few products to the grid.
''' </summary>
Public Class DefaultPage
    Inherits System.Web.UI.Page

    Protected Products As DataGrid

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim categories As New DataTable
        categories.Columns.Add("Id")
        categories.Columns.Add("Name")
        categories.Rows.Add("1", "Tools")
        categories.Rows.Add("2", "Garden")
        CType(Products.Columns(5), DrareRen.UpDownColumn).DataSource = categories

        Dim table As New DataTable
        table.Columns.Add("Product", GetType(String))
        table.Columns.Add("Price", GetType(Decimal))
        table.Columns.Add("InStock", GetType(Boolean))
        table.Columns.Add("Added", GetType(Date))
        table.Columns.Add("Delivery", GetType(Date))
        table.Columns.Add("Category", GetType(String))
        table.Rows.Add("Hammer", 12.5D, True, New Date(2024, 3, 5), New Date(2024, 3, 5, 14, 30, 0), "1")
        table.Rows.Add("Rake", 8.75D, False, New Date(2024, 4, 18), New Date(2024, 4, 18, 9, 5, 0), "2")
        table.Rows.Add("Saw", 21D, True, New Date(2024, 5, 2), New Date(2024, 5, 2, 16, 45, 0), "1")

        Products.DataSource = table
        Products.DataBind()
    End Sub

End Class
