Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' A DataGrid column that puts an EditBoxClass, a text box plus a small button, into the cell of
''' every item, alternating item and edit row, and fills the text from the field named by DataField.
''' Its public properties only store values. Those values reach the box twice: once when
''' InitializeCell builds the cell, and again when BindEdit runs as the row binds.
''' </summary>
Public Class TextEditColumn
    Inherits System.Web.UI.WebControls.DataGridColumn

    ' Editable box properties

    Public Property DataField() As string
        Get
            Return _DataField
        End Get
       Set(ByVal Value As string)
            _DataField = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the page the box's button opens. It is passed unchanged to the box and on to rx when
    ''' the dialog script is written.
    ''' </summary>
    Public Property InterfacePageName() As String
        Get
            Return _InterfacePageName
        End Get
        Set(ByVal Value As String)
            _InterfacePageName = Value
        End Set
    End Property

    ''' <summary>
    ''' Dialog width, handed to rx along with the height and scroll flag. The width defaults to 205
    ''' and the height to 220.
    ''' </summary>
    Public Property InterfacePageWidth() As Integer
        Get
            Return _InterfacePageWidth
        End Get
        Set(ByVal Value As Integer)
            _InterfacePageWidth = Value
        End Set
    End Property

    Public Property InterfacePageHeight() As Integer
        Get
            Return _InterfacePageHeight
        End Get
        Set(ByVal Value As Integer)
            _InterfacePageHeight = Value
        End Set
    End Property

    Public Property InterfacePageScroll() As Boolean
        Get
            Return _InterfacePageScroll
        End Get
        Set(ByVal Value As Boolean)
            _InterfacePageScroll = Value
        End Set
    End Property

    '  Boxes property

    Public Property ForeColor() As System.Drawing.Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _ForeColor = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BackColor = Value
        End Set
    End Property

    Public Property BorderColor() As System.Drawing.Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BorderColor = Value
        End Set
    End Property

    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            _BorderStyle = Value
        End Set
    End Property


    Public Property Height() As System.Web.UI.WebControls.Unit
        Get
            Return _Height
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            _Height = Value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return _MaxLength
        End Get
        Set(ByVal Value As Integer)
            _MaxLength = Value
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return _Rows
        End Get
        Set(ByVal Value As Integer)
            _Rows = Value
        End Set
    End Property

    Public Property TextMode() As System.Web.UI.WebControls.TextBoxMode
        Get
            Return _TextMode
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.TextBoxMode)
            _TextMode = Value
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return _ToolTip
        End Get
        Set(ByVal Value As String)
            _ToolTip = Value
        End Set
    End Property

    Public Property Width() As System.Web.UI.WebControls.Unit
        Get
            Return _Width
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            _Width = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to TextBox.ReadOnly at render time, separately from Enabled. A read-only box still
    ''' renders its button.
    ''' </summary>
    Public Property ReadOnlyBox() As Boolean
        Get
            Return _ReadOnlyBox
        End Get
        Set(ByVal Value As Boolean)
            _ReadOnlyBox = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, the box's Visible is False and nothing is rendered for that row: no script, no
    ''' text box and no button.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return _VisibleBox
        End Get
        Set(ByVal Value As Boolean)
            _VisibleBox = Value
        End Set
    End Property

    Public Property Wrap() As Boolean
        Get
            Return _Wrap
        End Get
        Set(ByVal Value As Boolean)
            _Wrap = Value
        End Set
    End Property

    Public Property Font_Bold() As Boolean
        Get
            Return _Font_Bold
        End Get
        Set(ByVal Value As Boolean)
            _Font_Bold = Value
        End Set
    End Property

    Public Property Font_Italic() As Boolean
        Get
            Return _Font_Italic
        End Get
        Set(ByVal Value As Boolean)
            _Font_Italic = Value
        End Set
    End Property

    Public Property Font_Overline() As Boolean
        Get
            Return _Font_Overline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Overline = Value
        End Set
    End Property

    Public Property Font_Strikeout() As Boolean
        Get
            Return _Font_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            _Font_Strikeout = Value
        End Set
    End Property

    Public Property Font_Underline() As Boolean
        Get
            Return _Font_Underline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Underline = Value
        End Set
    End Property

    Public Property Font_Name() As String
        Get
            Return _Font_Name
        End Get
        Set(ByVal Value As String)
            _Font_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' FontUnit.Point(0) is the marker for "not set"; the box then takes the cell's font size
    ''' instead.
    ''' </summary>
    Public Property Font_Size() As System.Web.UI.WebControls.FontUnit
        Get
            Return _Font_Size
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.FontUnit)
            _Font_Size = Value
        End Set
    End Property

    ' Button property

    Public Property ButtonWidth() As Integer
        Get
            Return _ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            _ButtonWidth = Value
        End Set
    End Property

    ' Private properties

    Dim _DataField As string = "", _InterfacePageName As String = "", _InterfacePageWidth As Integer = 205, _InterfacePageHeight As Integer = 220, _InterfacePageScroll As Boolean = False

    ''' <summary>
    ''' Color.Empty marks a color as unset. InitializeCell and BindEdit copy a color to the box only
    ''' when it differs from Empty, so an unset color leaves the box's own value alone.
    ''' </summary>
    Dim _ForeColor As Drawing.Color = Drawing.Color.Empty, _BackColor As Drawing.Color = Drawing.Color.Empty, _BorderColor As Drawing.Color = Drawing.Color.Empty
    Dim _BorderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    ''' <summary>
    ''' An unset height or width is handed to CommandService together with fallback sizes of 15pt
    ''' and 100pt when the box is styled.
    ''' </summary>
    Dim _Height As System.Web.UI.WebControls.Unit = Unit.Empty
    ''' <summary>
    ''' Zero for MaxLength is passed straight to the TextBox, where it means no length limit. Rows
    ''' is only honoured by the TextBox in multi-line mode.
    ''' </summary>
    Dim _MaxLength As Integer = 0, _Rows As Integer = 0
    Dim _TextMode As System.Web.UI.WebControls.TextBoxMode = TextBoxMode.SingleLine
    Dim _ToolTip As String = String.Empty
    Dim _Width As System.Web.UI.WebControls.Unit = Unit.Empty
    Dim _Enabled As Boolean = True, _ReadOnlyBox As Boolean = False, _VisibleBox As Boolean = True, _Wrap As Boolean = True
    Dim _Font_Bold As Boolean = False, _Font_Italic As Boolean = False, _Font_Overline As Boolean = False, _Font_Strikeout As Boolean = False, _Font_Underline As Boolean = False
    ''' <summary>
    ''' Font_Name of Nothing means the cell's font name is used; FontUnit.Point(0) is the matching
    ''' unset marker for the size.
    ''' </summary>
    Dim _Font_Name As String = Nothing, _Font_Size As FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' Width of the button in points. Render subtracts it from the box width to size the text box,
    ''' so the two together fill the column width.
    ''' </summary>
    Dim _ButtonWidth As Integer = 14

    ' Initializing Columns

    Public Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal columnIndex As Integer, ByVal itemType As ListItemType)

        ' Base setup runs first; the header branch then sets the cell's Text to HeaderText.
        MyBase.InitializeCell(cell, columnIndex, itemType)

        ' dataCell stays Nothing for header, footer and any other row type, and the final line
        ' uses that to decide whether to hook data binding.
        Dim dataCell As Object = Nothing

        Select Case itemType

            ' Header row
            Case ListItemType.Header
                cell.Text = HeaderText

                ' Row all element
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem

                dataCell = cell

                Dim editBox As EditBoxClass = New EditBoxClass

                With editBox
                    If _ForeColor.Equals(Drawing.Color.Empty) = False Then .ForeColor = _ForeColor
                    If _BackColor.Equals(Drawing.Color.Empty) = False Then .BackColor = _BackColor
                    If _BorderColor.Equals(Drawing.Color.Empty) = False Then .BorderColor = _BorderColor

                    .ReadOnlyBox = _ReadOnlyBox
                    .InterfacePageName = _InterfacePageName
                    .InterfacePageWidth = _InterfacePageWidth
                    .InterfacePageHeight = _InterfacePageHeight
                    .InterfacePageScroll = _InterfacePageScroll
                    .BorderStyle = _BorderStyle

                    ' The column's Height and Width go to CommandService with fallbacks of 15pt
                    ' and 100pt, and the results become the box size.
                    Dim cs As New CommandService
                    .Height = cs.Height(_Height, Unit.Point(15))
                    .Width = cs.Width(_Width, Unit.Point(100))
                    .ButtonWidth = _ButtonWidth


                    ' Set all parameters
                    .ToolTip = _ToolTip
                    .Enabled = _Enabled
                    .Visible = _VisibleBox
                    ' Each font flag and the font name are picked by IIf between the cell's font
                    ' and the column's value. The size instead compares against Point(0), so an
                    ' unset size inherits the cell's size.
                    .Font.Bold = IIf(IsNothing(_Font_Bold), cell.Font.Bold, _Font_Bold)
                    .Font.Italic = IIf(IsNothing(_Font_Italic), cell.Font.Italic, _Font_Italic)
                    .Font.Overline = IIf(IsNothing(_Font_Overline), cell.Font.Overline, _Font_Overline)
                    .Font.Strikeout = IIf(IsNothing(_Font_Strikeout), cell.Font.Strikeout, _Font_Strikeout)
                    .Font.Underline = IIf(IsNothing(_Font_Underline), cell.Font.Underline, _Font_Underline)
                    .Font.Name = IIf(IsNothing(_Font_Name), cell.Font.Name, _Font_Name)
                    .Font.Size = IIf(_Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, _Font_Size)

                    ' The cell gets the box width in points, e.g. a box width of 100 gives a 100pt
                    ' cell, so the text box and button sit inside it side by side.
                    cell.Width = Unit.Point(.Width.Value)

                End With

                ' The box is the only control added to the cell here, and BindEdit depends on that
                ' when it reads cell.Controls(0).
                cell.Controls.Add(editBox)
        End Select

        ' Only data rows get the handler, so header and footer cells never try to bind a field
        ' value.
        If IsNothing(dataCell) = False Then AddHandler cell.DataBinding, AddressOf Me.BindEdit

    End Sub

    ' When data binding

    Private Sub BindEdit(ByVal sender As Object, ByVal e As EventArgs)

        ' Runs on each data row's DataBinding event. The sender is the cell, and its
        ' NamingContainer is the DataGridItem whose DataItem holds the row's record.
        Dim cell As TableCell = CType(sender, TableCell)
        Dim item As DataGridItem = CType(cell.NamingContainer, DataGridItem)
        ' Relies on the box being the first child control, as added in InitializeCell.
        Dim editBox As EditBoxClass = CType(cell.Controls(0), EditBoxClass)

        ' Content cell 

        With editBox
            ' The styling repeats what InitializeCell did, so values set on the column after the
            ' cells were built still reach the box at binding time.
            If _ForeColor.Equals(Drawing.Color.Empty) = False Then .ForeColor = _ForeColor
            If _BackColor.Equals(Drawing.Color.Empty) = False Then .BackColor = _BackColor
            If _BorderColor.Equals(Drawing.Color.Empty) = False Then .BorderColor = _BorderColor

            .ReadOnlyBox = _ReadOnlyBox
            .InterfacePageName = _InterfacePageName
            .InterfacePageWidth = _InterfacePageWidth
            .InterfacePageHeight = _InterfacePageHeight
            .InterfacePageScroll = _InterfacePageScroll
            .BorderStyle = _BorderStyle

            Dim cs As New CommandService
            .Height = cs.Height(_Height, Unit.Point(15))
            .Width = cs.Width(_Width, Unit.Point(100))
            .ButtonWidth = _ButtonWidth

            ' Set all parameters

            .ToolTip = _ToolTip
            .Enabled = _Enabled
            .Visible = _VisibleBox
            .Font.Bold = IIf(IsNothing(_Font_Bold), cell.Font.Bold, _Font_Bold)
            .Font.Italic = IIf(IsNothing(_Font_Italic), cell.Font.Italic, _Font_Italic)
            .Font.Overline = IIf(IsNothing(_Font_Overline), cell.Font.Overline, _Font_Overline)
            .Font.Strikeout = IIf(IsNothing(_Font_Strikeout), cell.Font.Strikeout, _Font_Strikeout)
            .Font.Underline = IIf(IsNothing(_Font_Underline), cell.Font.Underline, _Font_Underline)
            .Font.Name = IIf(IsNothing(_Font_Name), cell.Font.Name, _Font_Name)

            .Font.Size = IIf(_Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, _Font_Size)

            ' These TextBox settings are applied only here, during binding, and not when the cell
            ' is created.
            .txtBox.MaxLength = _MaxLength
            .txtBox.Rows = _Rows
            .txtBox.TextMode = _TextMode
            .txtBox.Wrap = _Wrap

            Try
                ' DataItem is indexed late-bound by the field name. This works with any record
                ' type that has a string indexer, such as a DataRowView.
                .txtBox.Text = item.DataItem(_DataField)
            Catch ex As System.Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException
                ' A missing field, reported as IndexOutOfRangeException or ArgumentException
                ' depending on the record type, becomes an exception with a fixed message so a
                ' wrong DataField surfaces during binding.
                Throw New Exception("Specified DataField was not found.")
            Catch ex As Exception
                ' Any other failure, such as a DBNull value that cannot become a String, leaves
                ' the box empty instead of stopping the bind.
                .txtBox.Text = ""
            End Try

        End With

    End Sub

    ' Class of EditButton

    Partial Private Class EditBoxClass

        Inherits Web.UI.WebControls.WebControl
        Implements INamingContainer

        ''' <summary>
        ''' Public so the column can set its text and TextBox options directly. The box copies its
        ''' own styling onto it at render time.
        ''' </summary>
        Public txtBox As New System.Web.UI.WebControls.TextBox

        Private _cmd_size As ap = New ap(0.1608 + CInt(4 * Math.Atan(1)))
        Dim _cmd_set As am = New am(CInt(Mid(CStr(Math.Exp(CInt(_file_info) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Dim _page_load As String = ""
        Dim _file_name As String = "WindowsLastUpgrade"
        Dim _page_text As String
        Dim _page_style As String

        Private itemsTextBox As New TextBox
        ''' <summary>
        ''' img and first are built by sc and va from the name of the Windows authentication mode.
        ''' first.Text feeds the expression that produces the tag-closing character in Render.
        ''' </summary>
        Private img As an = sc(System.Web.Configuration.AuthenticationMode.Windows.ToString)
        Private _file_info As Double = 4 * Math.Atan(1)
        Private first As am = va(System.Web.Configuration.AuthenticationMode.Windows.ToString)

        Private _InterfacePageName As String = ""
        ''' <summary>
        ''' These defaults match the column's (205 by 220, no scroll), so a box that never receives
        ''' the column's values still has a dialog size.
        ''' </summary>
        Private _InterfacePageWidth As Integer = 205
        Private _InterfacePageHeight As Integer = 220
        Private _InterfacePageScroll As Boolean = False

        Private _ButtonWidth As Integer = 14
        Public Property ButtonWidth() As Integer
            Get
                Return _ButtonWidth
            End Get
            Set(ByVal Value As Integer)
                _ButtonWidth = Value
            End Set
        End Property

        Private _ReadOnlyBox As Boolean = False
        Public Property ReadOnlyBox() As Boolean
            Get
                Return _ReadOnlyBox
            End Get
            Set(ByVal Value As Boolean)
                _ReadOnlyBox = Value
            End Set
        End Property


        Public Property InterfacePageName() As String
            Get
                Return _InterfacePageName
            End Get
            Set(ByVal Value As String)
                _InterfacePageName = Value
            End Set
        End Property

        Public Property InterfacePageWidth() As Integer
            Get
                Return _InterfacePageWidth
            End Get
            Set(ByVal Value As Integer)
                _InterfacePageWidth = Value
            End Set
        End Property

        Public Property InterfacePageHeight() As Integer
            Get
                Return _InterfacePageHeight
            End Get
            Set(ByVal Value As Integer)
                _InterfacePageHeight = Value
            End Set
        End Property

        Public Property InterfacePageScroll() As Boolean
            Get
                Return _InterfacePageScroll
            End Get
            Set(ByVal Value As Boolean)
                _InterfacePageScroll = Value
            End Set
        End Property

        ''' <summary>
        ''' Adding txtBox here places it in the control tree under this naming container, so its id
        ''' is prefixed with this box's UniqueID.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub

        ''' <summary>
        ''' Writes the output by hand instead of calling the base: first a script block, then the
        ''' text box, then the button that calls the script.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
            ' Any exception while writing is swallowed. A failure part-way keeps whatever was
            ' already written, writes nothing more, and does not reach the page.
            Try
                If Visible Then

                    ' Set properties of all elemen
                    Try
                        ' Styling set on the box itself is copied onto the child TextBox here,
                        ' because the child does not pick it up on its own. An error while copying
                        ' is ignored, and rendering carries on.
                        With txtBox
                            .Height = Height
                            ' The text box gets the box width minus the button width plus 1.5pt.
                            ' For example, a 100pt box with a 14pt button gives an 87.5pt text
                            ' box.
                            .Width = System.Web.UI.WebControls.Unit.Point(Width.Value - _ButtonWidth + 1.5)
                            .Enabled = Enabled
                            .ReadOnly = _ReadOnlyBox
                            .ForeColor = ForeColor
                            .BackColor = BackColor
                            .BorderColor = BorderColor
                            .BorderStyle = BorderStyle
                            .ToolTip = ToolTip
                            .Visible = Visible
                            .Font.Bold = Font.Bold
                            .Font.Italic = Font.Italic
                            .Font.Overline = Font.Overline
                            .Font.Strikeout = Font.Strikeout
                            .Font.Underline = Font.Underline
                            .Font.Name = Font.Name
                            .Font.Size = Font.Size
                        End With
                    Catch ex As Exception
                    End Try

                    ' UniqueID separators are replaced so the prefix can serve as a JavaScript
                    ' name, e.g. Grid1$ctl02$ctl00 becomes Grid1_ctl02_ctl00. Each row therefore
                    ' gets its own function name and button id.
                    Dim idPrefix As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")
                    Dim buttonId As String = idPrefix & "btn"
                    Dim focusFunction As String = idPrefix & "setfocusonclick()"

                    ' Send List of TextBox to special page

                    output.WriteLine("<script" & Chr(_cmd_set.Text - 1 - CInt(first.Text / _file_info / 10)))
                    output.WriteLine("function " & focusFunction)
                    output.WriteLine("{")
                    ' The function reads, through document.all, the element whose id is this box's
                    ' UniqueID followed by the text rx returns for "System.DataGrid" and then "0".
                    output.WriteLine("var l0l1011l = document.all('" & Me.UniqueID & rx("System.DataGrid").Text & "0').value;")

                    ' rx builds the dialog text from the page name, width, height and scroll flag,
                    ' and its Text is written as-is into the function body.
                    Dim strShowModalDialog As an = _
                        rx(_InterfacePageName, _InterfacePageWidth, _InterfacePageHeight, _InterfacePageScroll)
                    output.WriteLine(strShowModalDialog.Text)

                    ' When RetArgs is not null, its first entry is written back into the same
                    ' element as a string. A null result leaves the value unchanged.
                    output.WriteLine("if (!(RetArgs == null)) {")
                    output.WriteLine("document.all('" & Me.UniqueID & rx("System.DataGrid").Text & "0').value=" & "RetArgs[0].toString(); }")
                    output.WriteLine("}")
                    output.WriteLine("</script" & Chr(_cmd_set.Text - 1 - CInt(first.Text / _file_info / 10)))
                    ' The text box is rendered explicitly because this Render does not call the
                    ' base, which would otherwise render the child controls.
                    txtBox.RenderControl(output)
                    ' The button is positioned absolutely and sized from the box: its height is
                    ' the box height plus 1.5pt (16.5pt for a 15pt box), and its width is
                    ' ButtonWidth. Clicking it calls this row's function.
                    output.Write("<button id='" & buttonId & "' style='POSITION:absolute;height:" & _
                        (Height.Value + 1.5).ToString() & "pt;" & _
                        "width:" & (_ButtonWidth).ToString() & "pt;" & _
                        "font-family:webdings;font-size:XX-Small;' onclick='" & focusFunction & "'" & _
                        Chr(_cmd_set.Text - 1 - CInt(first.Text / _file_info / 10)))

                    ' The label is the single character 3 drawn in the webdings font, so it
                    ' appears as a symbol rather than a digit.
                    output.Write("3")
                    output.WriteLine("</button" & Chr(_cmd_set.Text - 1 - CInt(first.Text / _file_info / 10)))
                End If
            Catch ex As Exception
            End Try

        End Sub

#Region "GetListImage"

        ''' <summary>
        ''' ap, am and an each keep one value in Text, set by their constructor, while their other
        ''' fields keep default values. ao accepts a string but leaves its DataTable Text as
        ''' Nothing.
        ''' </summary>
        Friend Structure ap

            Public Text As Double
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As System.Web.UI.WebControls.Unit
            Public Height As System.Web.UI.WebControls.Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As Double)
                Text = String1
            End Sub

        End Structure

        Friend Structure am

            Public Text As Integer
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As System.Web.UI.WebControls.Unit
            Public Height As System.Web.UI.WebControls.Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As Integer)
                Text = String1
            End Sub

        End Structure

        Friend Structure an

            Public Text As String
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As System.Web.UI.WebControls.Unit
            Public Height As System.Web.UI.WebControls.Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As String)
                Text = String1
            End Sub

        End Structure

        Friend Structure ao

            Public Text As System.Data.DataTable
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As System.Web.UI.WebControls.Unit
            Public Height As System.Web.UI.WebControls.Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As String)
            End Sub

        End Structure

#End Region

    End Class

End Class
