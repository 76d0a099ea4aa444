' Copies the values users typed into a DataGrid's editing controls back into a DataTable, then
' commits them. For each grid row and cell, the method reads the table at the same index in the
' DataSet returned by XMLDS. The control keyword in that table's name decides how the cell is
' read, and the DataField item of the table's first row names the SourceTable column to write.
' Empty input becomes DBNull, and date and time text is parsed by a format taken from the
' control's tag attribute. AcceptChanges runs once, after every row is written.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DataGridCommands
    Inherits Control
#Region "UPDATE DATAGRID"
    ''' <summary>
    ''' This procedure updates the DataTable with DataGrid values. 
    ''' <example> 
    '''The code below updates the table tblProducts with DataGrid values.
    '''<code >
    ''' Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
    ''' dr.UpdateDataSource(dsData.Tables("tblProducts"), dgProducts)
    ''' end sub
    ''' </code>
    ''' </example>
    ''' </summary>
    Public Sub UpdateDataSource(ByVal SourceTable As DataTable, ByVal grid As DataGrid)
        ' An exception that escapes the per-cell handlers ends the method quietly, and
        ' AcceptChanges does not run for that call. Examples are a failure in XMLDS, or a cell
        ' index with no matching table in the DataSet.
        Try
            Dim ds As DataSet
            Dim r As Integer
            Dim column As Integer
            ' This is declared as Object, so every control member used below (Text, txtBox,
            ' SelectedItem, Attributes, Checked) is bound at run time. A control lacking the
            ' member throws, and that cell's catch leaves its field as it was.
            Dim controlToEdit As Object
            ' The loop indexes this DataSet's tables by cell position. The table lookup sits in
            ' the branch tests, outside the per-cell tries, so the DataSet needs at least as many
            ' tables as each grid row has cells.
            ds = XMLDS()
            ' Grid item r is written to SourceTable row r, so the table rows must match the grid
            ' items in order and number.
            For r = 0 To grid.Items.Count - 1
                ' cellCount carries only the row's cell count, in its Text property, which then
                ' bounds the inner loop once converted to a number.
                Dim cellCount As New MyFunctions_Int(CInt(seedValue))
                cellCount.Text = grid.Items(r).Cells.Count

                For column = 0 To cellCount.Text - 1
                    ' Each branch looks for a control keyword joined to DatePickerInit(nValue,
                    ' True).Text anywhere in the column table's name. The order of these tests
                    ' decides which branch wins when a name holds more than one keyword, and a
                    ' column matching none is skipped.
                    If InStr(ds.Tables(column).TableName, "TEXTBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            If controlToEdit.Text = String.Empty Then
                                ' The target column name comes from the DataField item of the
                                ' column table's first row. Empty text is stored as DBNull rather
                                ' than as an empty string.
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = controlToEdit.Text
                            End If
                        Catch ex As Exception

                        End Try
                    ElseIf InStr(ds.Tables(column).TableName, "NUMERIC" & DatePickerInit(nValue, True).Text) > 0 Or _
                     InStr(ds.Tables(column).TableName, "TEXTFRACTIONS" & DatePickerInit(nValue, True).Text) > 0 Or _
                     InStr(ds.Tables(column).TableName, "TEXTEDIT" & DatePickerInit(nValue, True).Text) > 0 Then

                        Try
                            ' These controls expose their text box through txtBox, and the same
                            ' rule applies: empty text becomes DBNull.
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = controlToEdit.txtBox.Text
                            End If
                        Catch ex As Exception

                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "DROPDOWN" & DatePickerInit(nValue, True).Text) > 0 Or _
                           InStr(ds.Tables(column).TableName, "UPDOWN" & DatePickerInit(nValue, True).Text) > 0 Then

                        Try
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            ' Emptiness is judged on the selected item's display text, but a
                            ' non-empty choice stores its Value. An item shown as "Red" with value
                            ' "3" stores "3".
                            If controlToEdit.SelectedItem.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = controlToEdit.SelectedItem.Value
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf InStr(ds.Tables(column).TableName, "DATEPICKER" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            ' Only the date comes from the text. Hour, minute and second are
                            ' carried over from the value already in SourceTable, so editing the
                            ' date keeps the stored time of day.
                            Dim dateSaveValue As Date
                            Dim dateCurrentValue As Date
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                Try
                                    ' A DBNull or non-date field makes Convert.ToDateTime throw,
                                    ' so the current time becomes the base value instead.
                                    dateCurrentValue = Convert.ToDateTime(SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    dateCurrentValue = Now()
                                End Try
                                Dim strFormat As String
                                Try

                                    ' The tag holds two leading digits followed by the format
                                    ' name, and Substring(2) keeps the name. The two digits serve
                                    ' as the pivot offset in the two-digit year formats. A missing
                                    ' or too-short tag throws, and the catch falls back to the
                                    ' base value.
                                    strFormat = controlToEdit.Attributes("tag").ToString.Substring(2)

                                    If strFormat = "MMDDYYYY" Then 'MMDDYYYY
                                        ' Fixed positions are assumed: month at 0-1, day at 3-4,
                                        ' and the year from position 6 to the end. Any
                                        ' one-character separators are allowed.
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(6), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "MMDDYY" Then 'MMDDYY
                                        ' For a two-digit year, 1900 is added if the digits exceed
                                        ' the current year modulo 100 plus the tag's leading
                                        ' number; otherwise 2000 is added. With that sum at 35,
                                        ' "40" gives 1940 and "30" gives 2030.
                                        dateSaveValue = New Date(CInt(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(controlToEdit.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYYYY" Then  'DDMMYYYY
                                        ' This uses the same layout with day and month swapped:
                                        ' day at 0-1, month at 3-4.
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(6), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYY" Then  'DDMMYY
                                        dateSaveValue = New Date(CInt(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(controlToEdit.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "YYYYMMDD" Then 'YYYYMMDD
                                        ' The year is at 0-3, month at 5-6 and day at 8-9, so one
                                        ' separator character is expected after the year and after
                                        ' the month.
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(0, 4), Integer), CType(controlToEdit.txtBox.Text.Substring(5, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(8, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    End If

                                Catch ex As Exception
                                    ' Any parse or range error keeps the base value, meaning the
                                    ' stored date or else the current time. Such errors include
                                    ' text that is too short, non-digits, or a month of 13.
                                    dateSaveValue = dateCurrentValue
                                End Try
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = dateSaveValue
                            End If
                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "DATETIME" & DatePickerInit(nValue, True).Text) > 0 Then
                        ' This branch repeats the date picker handling, and adds time formats that
                        ' keep the stored date and replace only the time parts.
                        Try
                            Dim dateSaveValue As Date
                            Dim dateCurrentValue As Date
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            If controlToEdit.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                Try
                                    dateCurrentValue = Convert.ToDateTime(SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    dateCurrentValue = Now()
                                End Try
                                Dim strFormat As String
                                Try
                                    strFormat = controlToEdit.Attributes("tag").ToString.Substring(2)

                                    If strFormat = "MMDDYYYY" Then 'MMDDYYYY
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(6), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "MMDDYY" Then 'MMDDYY
                                        dateSaveValue = New Date(CInt(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(controlToEdit.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYYYY" Then  'DDMMYYYY
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(6), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "DDMMYY" Then  'DDMMYY
                                        dateSaveValue = New Date(CInt(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(controlToEdit.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(controlToEdit.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "YYYYMMDD" Then 'YYYYMMDD
                                        dateSaveValue = New Date(CType(controlToEdit.txtBox.Text.Substring(0, 4), Integer), CType(controlToEdit.txtBox.Text.Substring(5, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(8, 2), Integer), dateCurrentValue.Hour, dateCurrentValue.Minute, dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMM12" Then
                                        Dim AmPm As Object = grid.Items(r).Cells(column).Controls(1)
                                        ' The second control in the cell picks AM or PM. Index 1
                                        ' adds 12 hours, so "03:15" becomes 15:15, and "12" counts
                                        ' as 0. The date and seconds come from the stored value.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CInt(CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(AmPm.SelectedIndex = 1, 12, 0)), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMM24" Then
                                        ' 24-hour text is used as is: hours at 0-1 and minutes at
                                        ' 3-4, while seconds are kept from the stored value.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), dateCurrentValue.Second)
                                    ElseIf strFormat = "HHMMSS12" Then
                                        ' The AM/PM rule of HHMM12 applies here too, but seconds
                                        ' are also read, from position 6 to the end of the text.
                                        Dim AmPm As Object = grid.Items(r).Cells(column).Controls(1)
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CInt(CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(AmPm.SelectedIndex = 1, 12, 0)), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(6), Integer))
                                    ElseIf strFormat = "HHMMSS24" Then
                                        ' Hours, minutes and seconds all come from the text, so
                                        ' "23:05:09" gives 23, 5 and 9 on the stored date.
                                        dateSaveValue = New Date(dateCurrentValue.Year, dateCurrentValue.Month, dateCurrentValue.Day, CType(controlToEdit.txtBox.Text.Substring(0, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(3, 2), Integer), CType(controlToEdit.txtBox.Text.Substring(6), Integer))
                                    End If

                                Catch ex As Exception
                                    ' As in the date picker branch, any failure leaves the base
                                    ' value in place.
                                    dateSaveValue = dateCurrentValue
                                End Try
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = dateSaveValue
                            End If
                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "COMBOBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            ' The combo box's text is read from the second control in the cell,
                            ' not the first.
                            controlToEdit = grid.Items(r).Cells(column).Controls(1)
                            If controlToEdit.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = controlToEdit.Text
                            End If

                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "CHECKBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            controlToEdit = grid.Items(r).Cells(column).Controls(0)
                            ' Checked is written as it is, with no DBNull case, so an unchecked
                            ' box stores False.
                            SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = controlToEdit.Checked

                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
            ' This commits all writes as the rows' original values and sets each row state to
            ' Unchanged. A data adapter run afterward finds no pending changes in these rows.
            SourceTable.AcceptChanges()
        Catch ex As Exception
        End Try

    End Sub
#End Region

End Class
