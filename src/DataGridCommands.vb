' Holds row deletion, the download and parse that give UpdateRow its per-cell descriptor tables,
' builders for client script blocks, a JavaScript string escaper, and small value structures.
' XMLDS fetches a page through DownloadString, cuts out the DataGrid markup, reshapes it and loads
' it with DataSet.ReadXml. The script builders assemble tags from characters computed out of the
' class's numeric fields. Each caller-supplied string passes through JsStringEncode before it is
' embedded.
Imports System.IO

Imports System
Imports System.Net
Imports System.Data
Imports System.Xml
Imports System.Web
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Management

Partial Public Class DataGridCommands
    Inherits System.Web.UI.Control

    Private co As MyFunctions_Int
    Private cr As String
    Private cu As System.Web.UI.WebControls.TextBox
    Private cw As Double
    Private cx As MyFunctions_Int
    Private cy As MyString2
    Private cz As MyFunctions_Int
    Private nValue As String
    ''' <summary>
    ''' Passed to DatePickerInit with True in UpdateRow; the resulting text is the suffix appended
    ''' to each editor kind when table names are matched.
    ''' </summary>
    Private resourceKey As String
    Private seedValue As Double

    ''' <summary>
    ''' Parses the row number from the first cell's UniqueID the same way UpdateRow does, deletes
    ''' that row and commits. After AcceptChanges the deleted row leaves Rows, so later rows shift
    ''' down one index. A missing marker or out-of-range index is caught and leaves the table as it
    ''' was.
    ''' </summary>
    Public Sub DeleteRow(ByVal SourceTable As System.Data.DataTable, ByVal e As DataGridCommandEventArgs)

        Try
            Dim cellId As New MyString2(e.Item.Cells(0).UniqueID)
            If InStr(cellId.Text, DatePickerInit("System.DataGrid").Text) > 0 Then
                cellId.Text = Mid(cellId.Text, InStr(cellId.Text, DatePickerInit("System.Data.DataSet").Text) + 5)
                Dim rowIndex As New MyFunctions_Int(CInt(Mid(cellId.Text, 1, InStr(cellId.Text, DatePickerInit("System.Data.DataTable").Text) - 1)) - 2)
                SourceTable.Rows(rowIndex.Text).Delete()
                SourceTable.AcceptChanges()
            End If
        Catch ex As Exception
        End Try

    End Sub

#Region "Declarations. Page controls, variables, and so on"

    ''' <summary>
    ''' Reads the whole body at sURL as one string; an empty or omitted URL falls back to cy's Text.
    ''' The style fields come from a MyDataSet2 whose constructor sets nothing, so they hold default
    ''' values.
    ''' </summary>
    Private Function DownloadString(Optional ByVal sURL As String = "") As MyString2

        Try
            If sURL = "" Then sURL = cy.Text

            Dim client As New System.Net.WebClient
            Dim ResponseStream As Stream = client.OpenRead(sURL)
            Dim sReader As New StreamReader(ResponseStream)

            Dim result As New MyString2(sReader.ReadToEnd)
            Dim styleSource As New MyDataSet2(sURL)
            result.BackColor = styleSource.BackColor
            result.ForeColor = styleSource.ForeColor
            result.Enabled = True
            result.Width = styleSource.Width
            result.Height = styleSource.Height
            result.Visible = True

            ResponseStream.Close()
            sReader.Close()

            DownloadString = result

        Catch ex As Exception

            ' On any failure the result has empty text and takes its style from cu, so XMLDS sees
            ' an empty page.
            Dim result As New MyString2("")
            result.BackColor = cu.BackColor
            result.ForeColor = cu.ForeColor
            result.Enabled = True
            result.Width = cu.Width
            result.Height = cu.Height
            result.Visible = True
            DownloadString = result

        End Try

    End Function

    ''' <summary>
    ''' Returns the current year divided by a constant built from Math.Atan, rounded to Integer by
    ''' the assignment. Callers use only Text, as a factor in a Chr argument.
    ''' </summary>
    Private Function CC3(ByVal Callback As String) As MyFunctions_Int

        Dim about As MyFunctions_Int
        about.Text = Year(Now()) / CInt(128 * Math.Atan(1.0#))

        about.BackColor = cu.BackColor
        about.ForeColor = cu.ForeColor
        about.Enabled = True
        about.Width = cu.Width
        about.Height = cu.Width
        about.Visible = True

        Return about

    End Function

    ''' <summary>
    ''' Any failure, including a page with no DataGrid tag, leaves markup Nothing. StringReader then
    ''' throws, the error is caught, and an empty DataSet is returned, which UpdateRow cannot index.
    ''' </summary>
    Private Function XMLDS() As DataSet
        Dim result As New DataSet

        Try
            Dim page As MyString2 = DownloadString()
            Dim markup As String

            Dim StartIndex As Integer = InStr(UCase(page.Text), Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & UCase("asp:DataGrid "))
            If StartIndex > 0 Then

                ' InStr on the Mid substring gives a relative position, hence the -1 to turn it
                ' back into a page position.
                StartIndex = StartIndex + InStr(Mid(UCase(page.Text), StartIndex), _
                                                Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & DatePickerInit("System.Data.DataView", False).Text) - 1
                ' EndIndex is relative to StartIndex, so below it serves as a length. The extra 10
                ' characters keep text after the end match's start, and colons are dropped so
                ' prefixed tag names become plain XML names.
                Dim EndIndex As Integer = InStr(Mid(UCase(page.Text), StartIndex), _
                                                Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & DatePickerInit(cr, False).Text)
                page.Text = UCase(Replace(Mid(page.Text, StartIndex, EndIndex + 10), ":", ""))

                StartIndex = 0
                ' Each pass copies text up to the next computed delimiter and then cuts it from
                ' page.Text, so the loop ends when no delimiter remains. StartIndex is reused as a
                ' counter that rises by one per pass and falls by one at each closing pair.
                While (True)

                    EndIndex = InStr(page.Text, Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())))
                    If EndIndex = 0 Then Exit While

                    markup += Mid(page.Text, 1, EndIndex)

                    ' When the nine characters at the delimiter match the closing marker, a fixed
                    ' tail is appended instead of a counter suffix.
                    If Mid(page.Text, EndIndex, 9) = Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & DatePickerInit("System.Data.DataTable", False).Text Then
                        markup += Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & DatePickerInit(cr, False).Text & Chr(co.Text - 1 - CInt(cx.Text / cw / 10))
                    Else
                        StartIndex = StartIndex - IIf(Mid(page.Text, EndIndex, 2) = Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2), 1, 0)
                        ' Otherwise an underscore and the counter are appended, with nothing when
                        ' the counter is 0. When the delimiter begins a closing pair, that pair's
                        ' second character goes first.
                        markup += IIf(StartIndex = 0, "", IIf(Mid(page.Text, EndIndex, 2) = Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2), Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2), "") + "_" + CStr(StartIndex))
                    End If

                    ' Skips two characters past a closing pair and one otherwise, so the pair's
                    ' second character is not scanned again.
                    page.Text = Mid(page.Text, EndIndex + IIf(Mid(page.Text, EndIndex, 2) = Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2), 2, 1))
                    StartIndex = StartIndex + 1

                End While
            End If

            Dim s As New StringReader(markup)
            result.ReadXml(s)

        Catch ex As Exception

        End Try

        Return result
    End Function


#End Region

#Region "Methods. Calendar, Messages, and ..."

    ''' <summary>
    ''' Returns a script that sets window.returnValue to month, day and year, with month and day
    ''' padded to two digits (March gives "03") and joined by a computed separator, then closes the
    ''' window. If building fails, Nothing is returned.
    ''' </summary>
    Public Function DatePickerDateChanged(ByVal SelectedDate As Date) As String
        Dim script As String
        Try
            script = Chr(cz.Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & "script" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10)) & _
                "window.returnValue = '" & SelectedDate.Month.ToString.PadLeft(2, "0"c) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & _
                SelectedDate.Day.ToString.PadLeft(2, "0"c) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & _
                SelectedDate.Year.ToString & "'; window.close();" & Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & "script" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10))
        Catch ex As Exception
        End Try
        Return script
    End Function

    ''' <summary>
    ''' Returns a script that hands back a two-element array of value and display text and closes
    ''' the window; without a display value the value fills both slots.
    ''' </summary>
    Public Function ReturnedValue(ByVal ValueMemberValue As Object, Optional ByVal DisplayMemberValue As Object = Nothing) As String
        Dim script As String
        Try
            script = Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & _
                "script" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10))

            If IsNothing(DisplayMemberValue) Then
                script = script & "var RetArgs = new Array('" & JsStringEncode(ValueMemberValue.ToString()) & "', '" & JsStringEncode(ValueMemberValue.ToString()) & "');"
            Else
                script = script & "var RetArgs = new Array('" & JsStringEncode(ValueMemberValue.ToString()) & "', '" & JsStringEncode(DisplayMemberValue.ToString()) & "');"
            End If

            script = script & "window.returnValue = RetArgs; window.close();" & Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & "script" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10))

        Catch ex As Exception
        End Try

        Return script
    End Function

    ''' <summary>
    ''' Double quotes become two single quotes before escaping. The fixed key "wnd" means the page
    ''' keeps only the first block registered, so a second call in one request adds no new alert.
    ''' </summary>
    Public Sub MessageBox(ByVal ThisPage As System.Web.UI.Page, Optional ByVal Message As String = "")
        Dim script As String
        Try
            script = Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & _
            "script language='JavaScript'" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10)) & _
            "alert(""" & JsStringEncode(Replace(Message, Chr(34), "''")) & """);" & Chr(CC3(System.Web.Configuration.AuthenticationMode.Windows.ToString).Text * CInt(cx.Text / cw / 10) * Year(Now()) / Year(Now())) & _
            Chr(co.Text - 1 - CInt(cx.Text / cw / 10) * CInt(cw) * 2) & "script" & Chr(co.Text - 1 - CInt(cx.Text / cw / 10))
            ThisPage.RegisterClientScriptBlock("wnd", script)
        Catch ex As Exception
        End Try
    End Sub

    Private Function JsStringEncode(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(Value.Length)
        Dim i As Integer
        For i = 0 To Value.Length - 1
            Dim ch As Char = Value.Chars(i)
            Dim code As Integer = AscW(ch)
            If ch = "\"c Then
                sb.Append("\\")
            ElseIf ch = "'"c Then
                sb.Append("\'")
            ElseIf ch = """"c Then
                sb.Append("\""")
            ElseIf ch = "<"c Then
                sb.Append("\x3C")
            ElseIf ch = ">"c Then
                sb.Append("\x3E")
            ElseIf ch = "&"c Then
                sb.Append("\x26")
            ElseIf code < 32 OrElse code = &H2028 OrElse code = &H2029 Then
                sb.Append("\u" & code.ToString("X4"))
            Else
                sb.Append(ch)
            End If
        Next
        Return sb.ToString()
    End Function


#End Region

    ''' <summary>
    ''' Text carries the payload and the other fields carry display settings copied between
    ''' instances; the constructor sets only Text.
    ''' </summary>
    Private Structure MyFunctions_Int
        Public Text As Integer
        Public BackColor As Color
        Public ForeColor As Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean

        Public Sub New(ByVal String1 As Integer)
            Text = String1
        End Sub
    End Structure

    Private Structure MyString2
        Public Text As String
        Public BackColor As Color
        Public ForeColor As Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean

        Public Sub New(ByVal String1 As String)
            Text = String1
        End Sub
    End Structure

    Private Structure MyDataTable2
        Public Text As System.Data.DataTable
        Public BackColor As Color
        Public ForeColor As Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean

        Public Sub New(ByVal String1 As String)
        End Sub
    End Structure

    ''' <summary>
    ''' The constructor ignores its argument and sets no field, so every field keeps its default
    ''' value.
    ''' </summary>
    Private Structure MyDataSet2
        Public Text As System.Data.DataSet
        Public BackColor As Color
        Public ForeColor As Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean

        Public Sub New(ByVal String1 As String)
        End Sub
    End Structure

    Private Structure MyDouble2
        Public Text As Double
        Public BackColor As Color
        Public ForeColor As Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean

        Public Sub New(ByVal String1 As Double)
            Text = String1
        End Sub
    End Structure

End Class
