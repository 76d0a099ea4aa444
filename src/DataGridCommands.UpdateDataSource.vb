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
        ' Any exception not caught inside a cell handler ends the update at that point. Rows
        ' already written keep their new values, but AcceptChanges is not reached.
        Try
            Dim ds As DataSet
            Dim r As Integer
            Dim column As Integer
            Dim txt As Object
            ' The data source holds one table per grid column, in cell order. Each table's name
            ' carries the control type plus the identifier, and its first row's DataField names
            ' the target column in SourceTable.
            ds = XMLDS()
            ' Grid item r is written to SourceTable row r by position, so the grid must show the
            ' table's rows in the same order and count.
            For r = 0 To grid.Items.Count - 1
                Dim maximo As New MyFunctions_Int(CInt(seedValue))
                maximo.Text = CType(grid.Items(r), TableRow).Cells.Count

                For column = 0 To maximo.Text - 1
                    ' InStr matches the type name anywhere in the table name. Whichever branch
                    ' matches first wins, so the order of these tests matters.
                    If InStr(ds.Tables(column).TableName, "TEXTBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            ' Each cell has its own Try. A cell that fails to read or convert
                            ' leaves that field unchanged, and the loop moves on to the next cell.
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            ' An empty cell is stored as DBNull rather than an empty string.
                            If txt.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = txt.Text
                            End If
                        Catch ex As Exception

                        End Try
                    ElseIf InStr(ds.Tables(column).TableName, "NUMERIC" & DatePickerInit(nValue, True).Text) > 0 Or _
                     InStr(ds.Tables(column).TableName, "TEXTFRACTIONS" & DatePickerInit(nValue, True).Text) > 0 Or _
                     InStr(ds.Tables(column).TableName, "TEXTEDIT" & DatePickerInit(nValue, True).Text) > 0 Then

                        Try
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            ' These controls keep their text in an inner txtBox, not in their own
                            ' Text.
                            If txt.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = txt.txtBox.Text
                            End If
                        Catch ex As Exception

                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "DROPDOWN" & DatePickerInit(nValue, True).Text) > 0 Or _
                           InStr(ds.Tables(column).TableName, "UPDOWN" & DatePickerInit(nValue, True).Text) > 0 Then

                        Try
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            ' The empty test uses the item's Text, but the Value is what gets
                            ' stored.
                            If txt.SelectedItem.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = txt.SelectedItem.Value
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf InStr(ds.Tables(column).TableName, "DATEPICKER" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            Dim date1 As Date
                            Dim fecha As Date
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            If txt.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                Try
                                    ' The time of day is kept from the value already in the row.
                                    ' It falls back to the current time when that value is null or
                                    ' can't be converted.
                                    fecha = Convert.ToDateTime(CType(SourceTable.Rows(r), DataRow).Item(ds.Tables(column).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    fecha = Now()
                                End Try
                                Dim s As String
                                Try

                                    ' The tag's first two characters are a year offset, and the
                                    ' rest names the format. For example, "10MMDDYY" gives offset
                                    ' 10 and format MMDDYY.
                                    s = txt.Attributes("tag").ToString.Substring(2)

                                    If s = "MMDDYYYY" Then 'MMDDYYYY
                                        ' The fixed positions are month at 0, day at 3, and the
                                        ' year from 6 to the end. Any single character may sit in
                                        ' the separator places.
                                        date1 = New Date(CType(txt.txtBox.Text.Substring(6), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha.Hour, fecha.Minute, fecha.Second)
                                    ElseIf s = "MMDDYY" Then 'MMDDYY
                                        ' A two-digit year above (current year mod 100) plus the
                                        ' offset goes into the 1900s, otherwise the 2000s. In a
                                        ' year ending 24 with offset 10, "35" gives 1935 and "34"
                                        ' gives 2034.
                                        date1 = New Date(CInt(CType(txt.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(txt.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(txt.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha.Hour, fecha.Minute, fecha.Second)
                                    ElseIf s = "DDMMYYYY" Then  'DDMMYYYY
                                        date1 = New Date(CType(txt.txtBox.Text.Substring(6), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), fecha.Hour, fecha.Minute, fecha.Second)
                                    ElseIf s = "DDMMYY" Then  'DDMMYY
                                        date1 = New Date(CInt(CType(txt.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(txt.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(txt.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), fecha.Hour, fecha.Minute, fecha.Second)
                                    ElseIf s = "YYYYMMDD" Then 'YYYYMMDD
                                        ' The year is at 0, the month at 5 and the day at 8, as in
                                        ' "2024-03-15".
                                        date1 = New Date(CType(txt.txtBox.Text.Substring(0, 4), Integer), CType(txt.txtBox.Text.Substring(5, 2), Integer), CType(txt.txtBox.Text.Substring(8, 2), Integer), fecha.Hour, fecha.Minute, fecha.Second)
                                    End If

                                Catch ex As Exception
                                    ' Text that can't be parsed, or a missing tag, keeps the
                                    ' stored value, or the current time when there was none.
                                    date1 = fecha
                                End Try
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = date1
                            End If
                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "DATETIME" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            Dim fecha As Date
                            Dim fecha1 As Date
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            If txt.txtBox.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                Try
                                    fecha1 = Convert.ToDateTime(CType(SourceTable.Rows(r), DataRow).Item(ds.Tables(column).Rows(0).Item("DataField")))
                                Catch ex As Exception
                                    fecha1 = Now()
                                End Try
                                Dim s As String
                                Try
                                    s = txt.Attributes("tag").ToString.Substring(2)

                                    If s = "MMDDYYYY" Then 'MMDDYYYY
                                        fecha = New Date(CType(txt.txtBox.Text.Substring(6), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha1.Hour, fecha1.Minute, fecha1.Second)
                                    ElseIf s = "MMDDYY" Then 'MMDDYY
                                        fecha = New Date(CInt(CType(txt.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(txt.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(txt.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha1.Hour, fecha1.Minute, fecha1.Second)
                                    ElseIf s = "DDMMYYYY" Then  'DDMMYYYY
                                        fecha = New Date(CType(txt.txtBox.Text.Substring(6), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), fecha1.Hour, fecha1.Minute, fecha1.Second)
                                    ElseIf s = "DDMMYY" Then  'DDMMYY
                                        fecha = New Date(CInt(CType(txt.txtBox.Text.Substring(6, 2), Integer) + IIf(CType(txt.txtBox.Text.Substring(6, 2), Integer) > (Now.Year Mod 100) + CType(txt.Attributes("tag").ToString.Substring(0, 2), Integer), 1900, 2000)), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(0, 2), Integer), fecha1.Hour, fecha1.Minute, fecha1.Second)
                                    ElseIf s = "YYYYMMDD" Then 'YYYYMMDD
                                        fecha = New Date(CType(txt.txtBox.Text.Substring(0, 4), Integer), CType(txt.txtBox.Text.Substring(5, 2), Integer), CType(txt.txtBox.Text.Substring(8, 2), Integer), fecha1.Hour, fecha1.Minute, fecha1.Second)
                                    ElseIf s = "HHMM12" Then
                                        Dim cbo As Object = CType(grid.Items(r), TableRow).Cells(column).Controls(1)
                                        ' The second control in the cell picks AM or PM. Index 1
                                        ' adds 12 hours, so "03:15" becomes 15:15, and "12" counts
                                        ' as 0. The date and seconds come from the stored value.
                                        fecha = New Date(fecha1.Year, fecha1.Month, fecha1.Day, CInt(CType(txt.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(cbo.SelectedIndex = 1, 12, 0)), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha1.Second)
                                    ElseIf s = "HHMM24" Then
                                        fecha = New Date(fecha1.Year, fecha1.Month, fecha1.Day, CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), fecha1.Second)
                                    ElseIf s = "HHMMSS12" Then
                                        Dim cbo As Object = CType(grid.Items(r), TableRow).Cells(column).Controls(1)
                                        ' Seconds are read from position 6 to the end, as in
                                        ' "03:15:42".
                                        fecha = New Date(fecha1.Year, fecha1.Month, fecha1.Day, CInt(CType(txt.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(cbo.SelectedIndex = 1, 12, 0)), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(6), Integer))
                                    ElseIf s = "HHMMSS24" Then
                                        fecha = New Date(fecha1.Year, fecha1.Month, fecha1.Day, CType(txt.txtBox.Text.Substring(0, 2), Integer), CType(txt.txtBox.Text.Substring(3, 2), Integer), CType(txt.txtBox.Text.Substring(6), Integer))
                                    End If

                                Catch ex As Exception
                                    fecha = fecha1
                                End Try
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = fecha
                            End If
                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "COMBOBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            ' The text is read from the cell's second control, Controls(1), not
                            ' the first.
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(1)
                            If txt.Text = String.Empty Then
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = txt.Text
                            End If

                        Catch ex As Exception
                        End Try

                    ElseIf InStr(ds.Tables(column).TableName, "CHECKBOX" & DatePickerInit(nValue, True).Text) > 0 Then
                        Try
                            txt = CType(grid.Items(r), TableRow).Cells(column).Controls(0)
                            ' A check cell is never stored as null; it always writes True or
                            ' False.
                            SourceTable.Rows(r).Item(ds.Tables(column).Rows(0).Item("DataField")) = txt.Checked

                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
            ' This marks every row Unchanged. A data adapter update run afterwards will therefore
            ' find no modified rows to send.
            SourceTable.AcceptChanges()
        Catch ex As Exception
        End Try

    End Sub
#End Region

End Class
