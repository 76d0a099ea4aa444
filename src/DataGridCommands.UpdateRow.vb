' Writes the edited values of one DataGrid item back into a DataTable row. The row index is parsed
' from text that CommandService builds for the table and event, and the column layout comes from
' XMLDS, which yields one descriptor table per grid cell. Each cell is matched to an editor kind
' by its descriptor's table name, and its control is read late-bound. The value, or DBNull for
' empty input, goes into the column named by the descriptor's DataField. Failures inside one cell
' are caught so the remaining cells still run, and after the loop AcceptChanges commits the edits.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DataGridCommands
    Inherits Control

    ''' <summary>
    ''' SourceTable must already hold the edited row at the parsed index. e supplies both the edit
    ''' controls, one per cell, and the text the row number comes from. Any failure before the loop
    ''' leaves the table untouched.
    ''' </summary>
    Public Sub UpdateRow(ByVal SourceTable As DataTable, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'puts into it values from editing fields
        Try
            ' ReturnText produces the text that carries the row number; only the DatePickerInit
            ' markers and the digits between them are used below.
            Dim objService As New CommandService
            Dim strText As String = objService.ReturnText(SourceTable, e)
            ' When the first marker is absent the whole update is skipped, including
            ' AcceptChanges.
            If InStr(strText, DatePickerInit("System.DataGrid").Text) > 0 Then
                ' Keeps the text from five characters past where the second marker starts, so the
                ' row number sits at its front.
                strText = Mid(strText, InStr(strText, DatePickerInit("System.Data.DataSet").Text) + 5)
                ' Takes everything before the third marker as an integer and subtracts 2, so "05"
                ' yields row index 3. If that marker is missing, Mid gets a negative length and
                ' throws, and the outer handler catches it before any write.
                Dim intRowNumber As Integer = CType(Mid(strText, 1, InStr(strText, DatePickerInit("System.Data.DataTable").Text) - 1), Integer) - 2
                ' XMLDS downloads and parses markup on every call. If it returns an empty DataSet,
                ' Tables(0) throws in the loop and the update ends.
                Dim dataSetReady As DataSet = XMLDS()

                Dim intColumn As Integer
                ' intColumn is both the cell index and the table index in dataSetReady, so that set
                ' must hold one table per grid cell, in the same order. Each table's name carries
                ' the editor kind, and its Rows(0) "DataField" names the target column. A missing
                ' table throws to the outer handler and stops the loop.
                For intColumn = 0 To e.Item.Cells.Count - 1
                    If InStr(dataSetReady.Tables(intColumn).TableName, "TEXTBOX" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        Try
                            ' Controls(0) is held as Object so Text is resolved late-bound; a
                            ' control without that member throws and the column keeps its old
                            ' value.
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            ' An empty box clears the column to DBNull rather than storing an
                            ' empty string; a column that disallows nulls throws here and keeps
                            ' its old value.
                            If controlToEdit.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = controlToEdit.Text
                            End If
                        Catch err As Exception
                        End Try
                    ElseIf InStr(dataSetReady.Tables(intColumn).TableName, "NUMERIC" & DatePickerInit(resourceKey, True).Text) > 0 _
                           Or InStr(dataSetReady.Tables(intColumn).TableName, "TEXTFRACTIONS" & DatePickerInit(resourceKey, True).Text) > 0 _
                           Or InStr(dataSetReady.Tables(intColumn).TableName, "TEXTEDIT" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        Try
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            ' These editors wrap their text box in a txtBox member, so the value
                            ' is read from it rather than from the control itself.
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = controlToEdit.txtBox.Text
                            End If
                        Catch err As Exception
                        End Try
                    ElseIf InStr(dataSetReady.Tables(intColumn).TableName, "DROPDOWN" & DatePickerInit(resourceKey, True).Text) > 0 _
                           Or InStr(dataSetReady.Tables(intColumn).TableName, "UPDOWN" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        Try
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            ' Emptiness is judged by the selected item's display text, but the
                            ' stored value is its Value. With no selection SelectedItem is
                            ' Nothing, the access throws and the column is left unchanged.
                            If controlToEdit.SelectedItem.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = controlToEdit.SelectedItem.Value
                            End If
                        Catch err As Exception
                        End Try
                    ElseIf InStr(dataSetReady.Tables(intColumn).TableName, "DATEPICKER" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        Try
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                ' dateCurrentValue supplies what the typed text lacks: the time of
                                ' day for date formats, and the fallback when parsing fails.
                                Dim dateSaveValue As Date
                                Dim dateCurrentValue As Date
                                Try
                                    dateCurrentValue = Convert.ToDateTime(SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    ' A DBNull or unconvertible stored value falls back to the
                                    ' current time.
                                    dateCurrentValue = Now
                                End Try
                                Try
                                    Dim strFormat As String
                                    ' The tag attribute holds a two-character offset followed by
                                    ' the format name, so dropping two characters leaves the name;
                                    ' a missing tag throws into the handler below.
                                    strFormat = controlToEdit.Attributes.item("tag").ToString.Substring(2)
                                    If strFormat = "MMDDYYYY" Then
                                        ' Month from characters 0–1, day from 3–4 and year from 6
                                        ' to the end. The string parts are converted to Integer by
                                        ' late binding, and hour, minute and second come from the
                                        ' stored value.
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(6), controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "MMDDYY" Then
                                        ' The tag's first two characters are read as an integer
                                        ' offset added to the current year's last two digits. A
                                        ' two-digit year greater than that sum goes in the 1900s; any other goes
                                        ' in the 2000s. Month is read from positions 0–1, day from
                                        ' 3–4 and year from 6–7.
                                        dateSaveValue = New Date(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) + IIf(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) > (Now.Year Mod 100) + CInt(controlToEdit.Attributes.item("tag").ToString.Substring(0, 2)), 1900, 2000), controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYYYY" Then
                                        ' Same as MMDDYYYY with day and month swapped: day from
                                        ' 0–1, month from 3–4.
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(6), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(0, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYY" Then
                                        ' Uses the MMDDYY year rule. With the current year ending
                                        ' in 24 and an offset of 10 the cut-off is 34, so "40"
                                        ' becomes 1940 and "34" becomes 2034. Day and month are
                                        ' read in DD/MM order.
                                        dateSaveValue = New Date(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) + IIf(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) > (Now.Year Mod 100) + CInt(controlToEdit.Attributes.item("tag").ToString.Substring(0, 2)), 1900, 2000), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(0, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "YYYYMMDD" Then
                                        ' Year from 0–3, month from 5–6 and day from 8–9, leaving
                                        ' positions 4 and 7 for separators.
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(0, 4), controlToEdit.txtBox.Text.Substring(5, 2), controlToEdit.txtBox.Text.Substring(8, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    End If
                                Catch err As Exception
                                    ' A bad tag, short text or impossible date keeps the stored
                                    ' value, or the current time if that was unreadable, instead
                                    ' of failing the cell.
                                    dateSaveValue = dateCurrentValue
                                End Try
                                ' The value is written even after a fallback, so a column that
                                ' held DBNull gets the current time when a non-empty entry cannot
                                ' be parsed.
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = dateSaveValue
                            End If
                        Catch err As Exception
                        End Try
                    ElseIf InStr(dataSetReady.Tables(intColumn).TableName, "DATETIME" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        ' Accepts the same date formats as DATEPICKER plus time formats. For the
                        ' time formats the date part is kept from the stored value and only the
                        ' time changes.
                        Try
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                Dim dateSaveValue As Date
                                Dim dateCurrentValue As Date

                                Try
                                    dateCurrentValue = Convert.ToDateTime(SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    dateCurrentValue = Now
                                End Try

                                Try
                                    Dim strFormat As String
                                    strFormat = controlToEdit.Attributes.item("tag").ToString.Substring(2)
                                    If strFormat = "MMDDYYYY" Then
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(6), controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "MMDDYY" Then
                                        dateSaveValue = New Date(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) + IIf(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) > (Now.Year Mod 100) + CInt(controlToEdit.Attributes.item("tag").ToString.Substring(0, 2)), 1900, 2000), controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYYYY" Then
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(6), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(0, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYY" Then
                                        dateSaveValue = New Date(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) + IIf(CInt(controlToEdit.txtBox.Text.Substring(6, 2)) > (Now.Year Mod 100) + CInt(controlToEdit.Attributes.item("tag").ToString.Substring(0, 2)), 1900, 2000), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(0, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "YYYYMMDD" Then
                                        dateSaveValue = New Date(controlToEdit.txtBox.Text.Substring(0, 4), controlToEdit.txtBox.Text.Substring(5, 2), controlToEdit.txtBox.Text.Substring(8, 2), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMM12" Then
                                        Dim AmPm As Object = e.Item.Cells(intColumn).Controls(1)
                                        ' Controls(1) is the AM/PM selector, and index 1 adds 12,
                                        ' so "07:30" gives 19:30. "12" counts as 0, so 12 AM is
                                        ' midnight and 12 PM is noon.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CInt(controlToEdit.txtBox.Text.Substring(0, 2)) Mod 12 + IIf(AmPm.SelectedIndex = 1, 12, 0), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMM24" Then
                                        ' Hours from 0–1 and minutes from 3–4 on a 24-hour clock;
                                        ' seconds keep their stored value.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMMSS12" Then
                                        Dim AmPm As Object = e.Item.Cells(intColumn).Controls(1)
                                        ' As HHMM12, with seconds read from position 6 to the end;
                                        ' Controls(1) must be the AM/PM selector here too.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CInt(controlToEdit.txtBox.Text.Substring(0, 2)) Mod 12 + IIf(AmPm.SelectedIndex = 1, 12, 0), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(6))
                                    ElseIf strFormat = "HHMMSS24" Then
                                        ' 24-hour variant: "14:05:09" gives 14:05:09 on the stored
                                        ' date.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, controlToEdit.txtBox.Text.Substring(0, 2), controlToEdit.txtBox.Text.Substring(3, 2), controlToEdit.txtBox.Text.Substring(6))
                                    End If
                                Catch err As Exception
                                    dateSaveValue = dateCurrentValue
                                End Try

                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = dateSaveValue
                            End If
                        Catch err As Exception
                        End Try
                    ElseIf InStr(dataSetReady.Tables(intColumn).TableName, "COMBOBOX" & DatePickerInit(resourceKey, True).Text) > 0 Then
                        Try
                            ' The combo box's typed text is stored as is, not a selected item's
                            ' value.
                            Dim controlToEdit As Object = e.Item.Cells(intColumn).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(intRowNumber).Item(dataSetReady.Tables(intColumn).Rows(0).Item("DataField")) = controlToEdit.txtBox.Text
                            End If
                        Catch err As Exception
                        End Try
                    End If
                Next intColumn
                ' AcceptChanges marks the edited row Unchanged, so a later DataAdapter.Update
                ' would not treat these edits as pending. It runs even when some cells failed.
                SourceTable.AcceptChanges()
            End If
        Catch err As Exception
        End Try
    End Sub

End Class
