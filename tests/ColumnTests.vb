Imports System.Web.UI.WebControls
Imports DrareRen
Imports Xunit

Public Class CheckBoxColumnTests

    <Fact>
    Public Sub TicksTrueRowsOnly()
        Dim html As String = Render(New CheckBoxColumn With {.DataField = "Value"}, Table(True, False, DBNull.Value))
        Dim boxes = Text.RegularExpressions.Regex.Matches(html, "<input [^>]*type=""checkbox""[^>]*>")
        Assert.Equal(3, boxes.Count)
        Assert.Contains("checked", boxes(0).Value)
        Assert.DoesNotContain("checked", boxes(1).Value)
        Assert.DoesNotContain("checked", boxes(2).Value)
    End Sub

End Class

Public Class UpDownColumnTests

    <Fact>
    Public Sub ListsTableRowsAndSelectsTheRowsValue()
        Dim column As New UpDownColumn With {.DataField = "Value", .DisplayMember = "Name", .ValueMember = "Id"}
        column.DataSource = Choices()

        Dim html As String = Render(column, Table("2", "1", DBNull.Value))

        Dim options = From m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "<option(?: selected=""selected"")? value=""([^""]*)"">([^<]*)<")
                      Select m.Groups(1).Value & "=" & m.Groups(2).Value
        Assert.Equal({"=", "1=One", "2=Two", "=", "1=One", "2=Two", "=", "1=One", "2=Two"}, options.ToArray())
        Assert.Equal({"2", "1", ""}, Selected(html))
    End Sub

    <Fact>
    Public Sub ReportsAnUnknownSourceTypeOrField()
        Dim numbers As New UpDownColumn With {.DataField = "Value", .DataSource = New Integer() {1, 2}}
        Assert.Equal("Invalid DataSource type.", Assert.Throws(Of Exception)(Sub() Render(numbers, Table("1"))).Message)

        Dim missing As New UpDownColumn With {.DataField = "Missing", .DataSource = New String() {"a"}}
        Assert.Equal("Specified DataField was not found.", Assert.Throws(Of Exception)(Sub() Render(missing, Table("a"))).Message)
    End Sub

    <Fact>
    Public Sub TakesStringArraysAndDataViews()
        Dim fromArray As New UpDownColumn With {.DataField = "Value"}
        fromArray.DataSource = New String() {"Red", "Green"}
        Dim html As String = Render(fromArray, Table("Green", "Red"))
        Assert.DoesNotContain("<option value=""""></option>", html)
        Assert.Equal({"Green", "Red"}, Selected(html))

        Dim fromView As New UpDownColumn With {.DataField = "Value", .DisplayMember = "Name", .ValueMember = "Id"}
        fromView.DataSource = New DataView(Choices(), "", "Name DESC", DataViewRowState.CurrentRows)
        html = Render(fromView, Table("1"))
        Assert.True(html.IndexOf(">Two<") < html.IndexOf(">One<"))
        Assert.Equal({"1"}, Selected(html))
    End Sub

    Private Function Choices() As DataTable
        Dim result As New DataTable
        result.Columns.Add("Id")
        result.Columns.Add("Name")
        result.Rows.Add("1", "One")
        result.Rows.Add("2", "Two")
        Return result
    End Function

End Class

Public Class TextEditColumnTests

    <Fact>
    Public Sub ShowsEachRowsValue()
        Assert.Equal({"Alpha", "Beta", ""}, TextValues(Render(New TextEditColumn With {.DataField = "Value"}, Table("Alpha", "Beta", DBNull.Value))))
    End Sub

End Class

Public Class ColumnSizeTests

    <Fact>
    Public Sub SetSizeWinsOverTheFallback()
        Dim unset As String = Render(New NumericColumn With {.DataField = "Value"}, Table(1))
        Assert.Contains("height:15pt;width:100pt;", unset)

        Dim sized As String = Render(New NumericColumn With {.DataField = "Value", .Height = Unit.Point(22), .Width = Unit.Point(60)}, Table(1))
        Assert.Contains("height:22pt;width:60pt;", sized)

        Assert.Contains("height:18pt;", Render(New UpDownColumn With {.DataField = "Value", .DataSource = New String() {"a"}}, Table("a")))
        Assert.Contains("height:30pt;", Render(New UpDownColumn With {.DataField = "Value", .DataSource = New String() {"a"}, .Height = Unit.Point(30)}, Table("a")))

        Assert.Contains("width:40pt;", Render(New CheckBoxColumn With {.DataField = "Value", .Width = Unit.Point(40)}, Table(True)))
    End Sub

End Class
