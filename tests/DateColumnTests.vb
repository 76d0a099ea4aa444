Imports System.Web.UI.WebControls
Imports DrareRen
Imports Xunit

Public Class DatePickerColumnTests

    <Theory>
    <InlineData(DatePickerColumn.DateFormats.MMDDYYYY, "03-05-2024")>
    <InlineData(DatePickerColumn.DateFormats.MMDDYY, "03-05-24")>
    <InlineData(DatePickerColumn.DateFormats.DDMMYYYY, "05-03-2024")>
    <InlineData(DatePickerColumn.DateFormats.DDMMYY, "05-03-24")>
    <InlineData(DatePickerColumn.DateFormats.YYYYMMDD, "2024-03-05")>
    Public Sub ShowsTheDateInItsFormatAndTagsTheEditor(ByVal format As DatePickerColumn.DateFormats, ByVal shown As String)
        Dim column As New DatePickerColumn With {.DataField = "Value", .Format = format, .DelimiterChar = "-", .yearGreaterThanPresentYear = 5}
        Dim grid As DataGrid = Bind(column, Table(New Date(2024, 3, 5)))
        Assert.Equal("05" & format.ToString, CType(grid.Items(0).Cells(0).Controls(0), WebControl).Attributes("tag"))
        Assert.Equal({shown}, TextValues(Html(grid)))
    End Sub

    <Fact>
    Public Sub KeepsAPostedDayFirstDateOnAMonthFirstServer()
        Dim html As String = RenderWithPostedDate(New DatePickerColumn With {.DataField = "Value", .Format = DatePickerColumn.DateFormats.DDMMYYYY})
        Assert.Equal({"12/11/2024", "05/12/2026"}, TextValues(html))
    End Sub

End Class

Public Class DateTimeColumnTests

    <Theory>
    <InlineData(DateTimeColumn.DateTimeFormats.MMDDYYYY, "/", "03/05/2024")>
    <InlineData(DateTimeColumn.DateTimeFormats.MMDDYY, "/", "03/05/24")>
    <InlineData(DateTimeColumn.DateTimeFormats.DDMMYYYY, ".", "05.03.2024")>
    <InlineData(DateTimeColumn.DateTimeFormats.DDMMYY, ".", "05.03.24")>
    <InlineData(DateTimeColumn.DateTimeFormats.YYYYMMDD, "-", "2024-03-05")>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMMSS24, ":", "14:30:15")>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMMSS12, ":", "02:30:15")>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMM24, ":", "14:30")>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMM12, ":", "02:30")>
    Public Sub ShowsTheValueInItsFormat(ByVal format As DateTimeColumn.DateTimeFormats, ByVal delimiter As String, ByVal shown As String)
        Dim column As New DateTimeColumn With {.DataField = "Value", .Format = format, .DelimiterChar = delimiter}
        Assert.Equal({shown}, TextValues(Render(column, Table(New Date(2024, 3, 5, 14, 30, 15)))))
    End Sub

    <Theory>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMM12, "02:30", "09:05", "12:30")>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMMSS12, "02:30:00", "09:05:00", "12:30:00")>
    Public Sub TwelveHourFormatsSelectAmOrPm(ByVal format As DateTimeColumn.DateTimeFormats, ByVal afternoon As String, ByVal morning As String, ByVal noon As String)
        Dim html As String = Render(New DateTimeColumn With {.DataField = "Value", .Format = format, .DelimiterChar = ":"},
                                    Table(New Date(2024, 3, 5, 14, 30, 0), New Date(2024, 3, 5, 9, 5, 0), New Date(2024, 3, 5, 12, 30, 0)))
        Assert.Equal({afternoon, morning, noon}, TextValues(html))
        Assert.Equal({"PM", "AM", "PM"}, Selected(html))
    End Sub

    <Fact>
    Public Sub KeepsAPostedDayFirstDateOnAMonthFirstServer()
        Dim html As String = RenderWithPostedDate(New DateTimeColumn With {.DataField = "Value", .Format = DateTimeColumn.DateTimeFormats.DDMMYYYY})
        Assert.Equal({"12/11/2024", "05/12/2026"}, TextValues(html))
    End Sub

    <Theory>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMM24)>
    <InlineData(DateTimeColumn.DateTimeFormats.HHMMSS24)>
    Public Sub TimeScriptAlertsOnlyWhenMessagesAreVisible(ByVal format As DateTimeColumn.DateTimeFormats)
        Dim quiet As String = Render(New DateTimeColumn With {.DataField = "Value", .Format = format, .ErrMessageVisible = False}, Table(Now))
        Assert.Contains("function ", quiet)
        Assert.DoesNotContain("alert(", quiet)

        Dim loud As String = Render(New DateTimeColumn With {.DataField = "Value", .Format = format}, Table(Now))
        Assert.Contains("alert('Invalid Time! Please reenter.');", loud)

        Dim own As String = Render(New DateTimeColumn With {.DataField = "Value", .Format = format, .ErrMessage = "That's no time"}, Table(Now))
        Assert.Contains("alert('That\u0027s no time');", own)
        Assert.DoesNotContain("Invalid Time!", own)
    End Sub

End Class
