Imports DrareRen
Imports Xunit

Public Class NumericColumnTests

    <Fact>
    Public Sub ShowsValuesAndTheDefaultForNull()
        Assert.Equal({"12.5", "7"}, TextValues(Render(New NumericColumn With {.DataField = "Value", .DefaultValue = 7}, Table(12.5, DBNull.Value))))
    End Sub

    <Fact>
    Public Sub ScriptChecksTheRangeWithItsMessages()
        Dim html As String = Render(New NumericColumn With {.DataField = "Value", .MinValue = 2, .MaxValue = 50}, Table(3))
        Assert.Contains("if (number < 2) {", html)
        Assert.Contains("alert('Min value is 2! Please reenter.');", html)
        Assert.Contains("if (number > 50) {", html)
        Assert.Contains("alert('Max value is 50! Please reenter.');", html)

        html = Render(New NumericColumn With {.DataField = "Value", .MinValue = 2, .MaxValue = 50,
                                              .ErrMessageMinValue = "It's too small", .ErrMessageMaxValue = "Too big"}, Table(3))
        Assert.Contains("alert('It\u0027s too small');", html)
        Assert.Contains("alert('Too big');", html)

        html = Render(New NumericColumn With {.DataField = "Value", .MinValue = 2, .MaxValue = 50, .ErrMessageVisible = False}, Table(3))
        Assert.Contains("if (number < 2) {", html)
        Assert.DoesNotContain("alert(", html)

        html = Render(New NumericColumn With {.DataField = "Value", .MinValue = 0}, Table(3))
        Assert.Contains("if (number < 0) {", html)
        Assert.DoesNotContain("if (number > ", html)

        html = InCulture("de-DE", Function() Render(New NumericColumn With {.DataField = "Value", .MinValue = 1.5}, Table(3)))
        Assert.Contains("if (number < 1.5) {", html)
    End Sub

    <Fact>
    Public Sub IntegerAndPositiveOnlyNarrowTheScript()
        Dim plain As String = Render(New NumericColumn With {.DataField = "Value"}, Table(3))
        Assert.Contains(".value.substr(text.length - 1, 1) ==", plain)
        Assert.Contains("var keyCodes = '45,47,", plain)
        Assert.DoesNotContain("substr(0, 1) == '-'", plain)

        Dim whole As String = Render(New NumericColumn With {.DataField = "Value", .IntegerOnly = True}, Table(3))
        Assert.DoesNotContain(".value.substr(text.length - 1, 1) ==", whole)

        Dim positive As String = Render(New NumericColumn With {.DataField = "Value", .PositiveOnly = True}, Table(3))
        Assert.Contains("var keyCodes = '47,", positive)
        Assert.Contains("substr(0, 1) == '-'", positive)
    End Sub

End Class
