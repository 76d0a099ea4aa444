' Provides a DataGrid column whose data rows each hold a NumericBox, a web control that wraps a
' TextBox and writes client-side JavaScript to filter keystrokes and check the number when the box
' loses focus. The column keeps every setting in its own fields: appearance, delimiter, default
' value, error texts, and the integer, positive, range and decimal limits. During each cell's
' DataBinding event it copies these onto that row's box and loads the bound value from the row's
' DataItem. At render time the box copies its style onto the inner TextBox, writes a script block
' whose names come from its UniqueID, and then renders the TextBox. Column settings must be in
' place before the grid binds, because each box takes its copy only then.
Option Strict Off
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Public Class NumericColumn
    Inherits DataGridColumn

    ''' <summary>
    ''' Field name looked up in each row's DataItem during binding.
    ''' </summary>
    Dim _DataField As String = ""
    ''' <summary>
    ''' Only the first character is used at render time, and an empty value becomes ".".
    ''' </summary>
    Dim _DelimiterChar As String = "."
    ''' <summary>
    ''' Used as the box text when the bound text is empty, and becomes the value the script restores
    ''' after a failed check.
    ''' </summary>
    Dim _DefaultValue As Object = Nothing
    ''' <summary>
    ''' Color.Empty means "not set": binding copies a colour to the box only when it differs from
    ''' Empty.
    ''' </summary>
    Dim C_ForeColor As Color = Color.Empty
    Dim C_BackColor As Color = Color.Empty
    Dim C_BorderColor As Color = Color.Empty
    Dim C_BorderStyle As BorderStyle = BorderStyle.None
    Dim P_Height As Unit = Unit.Empty
    ''' <summary>
    ''' Zero or a negative value means no limit is pushed to the box, because binding copies only
    ''' positive values.
    ''' </summary>
    Dim _MaxLength As Integer = 0
    Dim _Rows As Integer = 0
    Dim P_TextMode As TextBoxMode = TextBoxMode.SingleLine
    Dim P_ToolTip As String = String.Empty
    Dim P_Width As Unit = Unit.Empty
    Dim P_Enabled As Boolean = True
    Dim P_ReadOnly As Boolean = False
    Dim P_Visible As Boolean = True
    Dim _Wrap As Boolean = True
    Dim F_Bold As Boolean = False
    Dim F_Italic As Boolean = False
    Dim F_Overline As Boolean = False
    Dim F_Strikeout As Boolean = False
    Dim F_Underline As Boolean = False
    ''' <summary>
    ''' Nothing means binding uses the hosting cell's font name instead.
    ''' </summary>
    Dim F_Name As String = Nothing
    ''' <summary>
    ''' FontUnit.Point(0) acts as "not set", so binding falls back to the cell's font size.
    ''' </summary>
    Dim F_Size As FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' When False, the generated script skips its alert calls but still resets the box on bad
    ''' input.
    ''' </summary>
    Dim _ErrMessageVisible As Boolean = True

    ''' <summary>
    ''' Empty means the built-in "Invalid Number! Please reenter." text is shown. It is used for
    ''' unparsable values, too many decimals, a leading minus in positive-only mode and a delimiter
    ''' in integer-only mode.
    ''' </summary>
    Public ErrMsg As String = ""
    ''' <summary>
    ''' Empty means a message is built from the bound; for example, MinValue 5 gives "Min value is
    ''' 5! Please reenter.".
    ''' </summary>
    Public ErrMsgMin As String = ""
    Public ErrMsgMax As String = ""

    ''' <summary>
    ''' When True, the script rejects any value containing the delimiter on blur and skips the early
    ''' exit for a trailing delimiter.
    ''' </summary>
    Dim _Integer As Boolean = False
    ''' <summary>
    ''' When True, "-" joins the rejected characters, key code 45 leaves the accepted list, and a
    ''' leading "-" is rejected on blur.
    ''' </summary>
    Dim _Positive As Boolean = False
    ''' <summary>
    ''' Double.NaN means no bound; only a non-NaN bound produces a comparison in the script.
    ''' </summary>
    Dim _MaxValue As Double = Double.NaN
    Dim _MinValue As Double = Double.NaN
    ''' <summary>
    ''' Zero or negative means no decimal limit; a positive value truncates extra decimals while
    ''' typing and rejects them on blur.
    ''' </summary>
    Dim _DecimalLength As Integer = 0

    Public Property DataField() As String
        Get
            Return _DataField
        End Get
        Set(ByVal Value As String)
            _DataField = Value
        End Set
    End Property
    Public Property DelimiterChar() As String
        Get
            Return _DelimiterChar
        End Get
        Set(ByVal Value As String)
            _DelimiterChar = Value
        End Set
    End Property
    Public Property DefaultValue() As Object
        Get
            Return _DefaultValue
        End Get
        Set(ByVal Value As Object)
            _DefaultValue = Value
        End Set
    End Property
    Public Property ForeColor() As Color
        Get
            Return C_ForeColor
        End Get
        Set(ByVal Value As Color)
            C_ForeColor = Value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return C_BackColor
        End Get
        Set(ByVal Value As Color)
            C_BackColor = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return C_BorderColor
        End Get
        Set(ByVal Value As Color)
            C_BorderColor = Value
        End Set
    End Property
    Public Property BorderStyle() As BorderStyle
        Get
            Return C_BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            C_BorderStyle = Value
        End Set
    End Property
    Public Property Height() As Unit
        Get
            Return P_Height
        End Get
        Set(ByVal Value As Unit)
            P_Height = Value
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
    Public Property TextMode() As TextBoxMode
        Get
            Return P_TextMode
        End Get
        Set(ByVal Value As TextBoxMode)
            P_TextMode = Value
        End Set
    End Property
    Public Property ToolTip() As String
        Get
            Return P_ToolTip
        End Get
        Set(ByVal Value As String)
            P_ToolTip = Value
        End Set
    End Property
    Public Property Width() As Unit
        Get
            Return P_Width
        End Get
        Set(ByVal Value As Unit)
            P_Width = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return P_Enabled
        End Get
        Set(ByVal Value As Boolean)
            P_Enabled = Value
        End Set
    End Property
    Public Property ReadOnlyBox() As Boolean
        Get
            Return P_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            P_ReadOnly = Value
        End Set
    End Property
    ''' <summary>
    ''' False is copied to each row's box, and Render then writes nothing for that box.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return P_Visible
        End Get
        Set(ByVal Value As Boolean)
            P_Visible = Value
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
            Return F_Bold
        End Get
        Set(ByVal Value As Boolean)
            F_Bold = Value
        End Set
    End Property
    Public Property Font_Italic() As Boolean
        Get
            Return F_Italic
        End Get
        Set(ByVal Value As Boolean)
            F_Italic = Value
        End Set
    End Property
    Public Property Font_Overline() As Boolean
        Get
            Return F_Overline
        End Get
        Set(ByVal Value As Boolean)
            F_Overline = Value
        End Set
    End Property
    Public Property Font_Strikeout() As Boolean
        Get
            Return F_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            F_Strikeout = Value
        End Set
    End Property
    Public Property Font_Underline() As Boolean
        Get
            Return F_Underline
        End Get
        Set(ByVal Value As Boolean)
            F_Underline = Value
        End Set
    End Property
    Public Property Font_Name() As String
        Get
            Return F_Name
        End Get
        Set(ByVal Value As String)
            F_Name = Value
        End Set
    End Property
    Public Property Font_Size() As FontUnit
        Get
            Return F_Size
        End Get
        Set(ByVal Value As FontUnit)
            F_Size = Value

        End Set
    End Property
    Public Property ErrMessageVisible() As Boolean
        Get
            Return _ErrMessageVisible
        End Get
        Set(ByVal Value As Boolean)
            _ErrMessageVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' Wraps the public field ErrMsg, so setting either one changes the same value.
    ''' </summary>
    Public Property ErrMessage() As String
        Get
            Return ErrMsg
        End Get
        Set(ByVal Value As String)
            ErrMsg = Value
        End Set
    End Property
    Public Property ErrMessageMinValue() As String
        Get
            Return ErrMsgMin
        End Get
        Set(ByVal Value As String)
            ErrMsgMin = Value
        End Set
    End Property
    Public Property ErrMessageMaxValue() As String
        Get
            Return ErrMsgMax
        End Get
        Set(ByVal Value As String)
            ErrMsgMax = Value
        End Set
    End Property

    Public Property IntegerOnly() As Boolean
        Get
            Return _Integer
        End Get
        Set(ByVal Value As Boolean)
            _Integer = Value
        End Set
    End Property
    Public Property PositiveOnly() As Boolean
        Get
            Return _Positive
        End Get
        Set(ByVal Value As Boolean)
            _Positive = Value
        End Set
    End Property
    Public Property MaxValue() As Double
        Get
            Return _MaxValue
        End Get
        Set(ByVal Value As Double)
            _MaxValue = Value
        End Set
    End Property
    Public Property MinValue() As Double
        Get
            Return _MinValue
        End Get
        Set(ByVal Value As Double)
            _MinValue = Value
        End Set
    End Property
    Public Property DecimalLength() As Integer
        Get
            Return _DecimalLength
        End Get
        Set(ByVal Value As Integer)
            _DecimalLength = Value
        End Set
    End Property

    ''' <summary>
    ''' The base initialisation runs first. Header cells then get HeaderText, and only Item,
    ''' AlternatingItem and EditItem cells get a new NumericBox plus a binding handler. Footer and
    ''' other row types get neither.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal columnIndex As Integer, ByVal itemType As ListItemType)
        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim dataCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText

            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                dataCell = cell
                ' OnCellDataBinding reads this box back as cell.Controls(0), so it must be the
                ' cell's first control.
                cell.Controls.Add(New NumericBox)
        End Select
        ' dataCell is set only in the data-row branch, so header cells never receive the handler.
        If Not IsNothing(dataCell) Then AddHandler cell.DataBinding, AddressOf OnCellDataBinding
    End Sub
    ''' <summary>
    ''' Runs once per data row while the grid binds. It copies every column setting onto the row's
    ''' box, then fills the inner TextBox from the row's data.
    ''' </summary>
    Private Sub OnCellDataBinding(ByVal sender As Object, ByVal e As EventArgs)
        Dim cell As TableCell = CType(sender, TableCell)
        ' The cell's naming container is the grid row, whose DataItem is the record bound to that
        ' row.
        Dim item As DataGridItem = CType(cell.NamingContainer, DataGridItem)
        Dim box As NumericBox = CType(cell.Controls(0), NumericBox)

        With box

            If Not C_ForeColor.Equals(Color.Empty) Then .ForeColor = C_ForeColor
            If Not C_BackColor.Equals(Color.Empty) Then .BackColor = C_BackColor
            If Not C_BorderColor.Equals(Color.Empty) Then .BorderColor = C_BorderColor
            ' BorderStyle is copied unconditionally, so the column default None replaces any style
            ' the box had.
            .BorderStyle = C_BorderStyle

            ' Height and Width come from CommandService, which receives the column value together
            ' with a fallback of 15pt or 100pt.
            Dim service As New CommandService
            .Height = service.Height(P_Height, Unit.Point(15))
            .Width = service.Width(P_Width, Unit.Point(100))
            .ToolTip = P_ToolTip
            .Enabled = P_Enabled
            .Visible = P_Visible

            .Font.Bold = IIf(IsNothing(F_Bold), cell.Font.Bold, F_Bold)
            .Font.Italic = IIf(IsNothing(F_Italic), cell.Font.Italic, F_Italic)
            .Font.Overline = IIf(IsNothing(F_Overline), cell.Font.Overline, F_Overline)
            .Font.Strikeout = IIf(IsNothing(F_Strikeout), cell.Font.Strikeout, F_Strikeout)
            .Font.Underline = IIf(IsNothing(F_Underline), cell.Font.Underline, F_Underline)
            ' A name that was never set leaves F_Name as Nothing, so the cell's font name is used.
            .Font.Name = IIf(IsNothing(F_Name), cell.Font.Name, F_Name)
            .Font.Size = IIf(F_Size.Equals(FontUnit.Point(0)), cell.Font.Size, F_Size)

            ' When MaxLength is not copied, the box keeps 0, which Render then passes to the
            ' TextBox.
            If _MaxLength > 0 Then .MaxLength = _MaxLength

            .DelimiterChar = _DelimiterChar
            .DefaultValue = _DefaultValue

            .ErrMessageVisible = _ErrMessageVisible
            .ErrMessage = ErrMsg
            .ErrMessageMinValue = ErrMsgMin
            .ErrMessageMaxValue = ErrMsgMax

            .IntegerOnly = _Integer
            .PositiveOnly = _Positive
            .MaxValue = _MaxValue
            .MinValue = _MinValue
            .DecimalLength = _DecimalLength

            ' DataItem(_DataField) is late-bound under Option Strict Off. A field that doesn't
            ' exist raises IndexOutOfRangeException or ArgumentException, which is rethrown with a
            ' readable message. Any other failure, such as a DBNull that can't become a String,
            ' leaves the box empty instead.
            Try
                .txtBox.Text = item.DataItem(_DataField)
            Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException
                Throw New Exception("Specified DataField was not found.")
            Catch ex As Exception
                .txtBox.Text = ""
            End Try

        End With

    End Sub
    Partial Private Class NumericBox
        Inherits WebControl
        Implements INamingContainer

        ''' <summary>
        ''' Holds the value that is displayed and posted. It is public so the column can set its
        ''' Text directly, it is added as a child in CreateChildControls, and it is rendered by hand
        ''' at the end of Render.
        ''' </summary>
        Public txtBox As New TextBox
        Private _seed As New DoubleItem(0.1608 + CInt(4 * Math.Atan(1)))
        Private _code As New IntegerItem(CInt(Mid(CStr(Math.Exp(CInt(_pi) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Private _tag As String = ""
        Private _key As String = "WindowsLastUpgrade"
        Private _spareBox As New TextBox
        Private _modeText As TextItem = oa(AuthenticationMode.Windows.ToString())
        Dim _pi As Double = 4 * Math.Atan(1)
        Private _modeCode As IntegerItem = uy(AuthenticationMode.Windows.ToString())
        ''' <summary>
        ''' The box's own copies of the column settings, assigned in OnCellDataBinding and read only
        ''' by Render.
        ''' </summary>
        Dim _MaxLength As Integer = 0
        Dim _DelimiterChar As String = "."
        Dim _DefaultValue As Object = Nothing
        Dim _ErrMessageVisible As Boolean = True

        Public ErrMsg As String = ""
        Public ErrMsgMin As String = ""
        Public ErrMsgMax As String = ""

        Dim _Integer As Boolean = False
        Dim _Positive As Boolean = False
        Dim _MaxValue As Double = Double.NaN
        Dim _MinValue As Double = Double.NaN
        Dim _DecimalLength As Integer = 0

        Public Property MaxLength() As Integer
            Get
                Return _MaxLength
            End Get
            Set(ByVal Value As Integer)
                _MaxLength = Value
            End Set
        End Property
        Public Property DelimiterChar() As String
            Get
                Return _DelimiterChar
            End Get
            Set(ByVal Value As String)
                _DelimiterChar = Value
            End Set
        End Property
        Public Property DefaultValue() As Object
            Get
                Return _DefaultValue
            End Get
            Set(ByVal Value As Object)
                _DefaultValue = Value
            End Set
        End Property
        Public Property ErrMessageVisible() As Boolean
            Get
                Return _ErrMessageVisible
            End Get
            Set(ByVal Value As Boolean)
                _ErrMessageVisible = Value
            End Set
        End Property
        Public Property ErrMessage() As String
            Get
                Return ErrMsg
            End Get
            Set(ByVal Value As String)
                ErrMsg = Value
            End Set
        End Property
        Public Property ErrMessageMinValue() As String
            Get
                Return ErrMsgMin
            End Get
            Set(ByVal Value As String)
                ErrMsgMin = Value
            End Set
        End Property
        Public Property ErrMessageMaxValue() As String
            Get
                Return ErrMsgMax
            End Get
            Set(ByVal Value As String)
                ErrMsgMax = Value
            End Set
        End Property

        Public Property IntegerOnly() As Boolean
            Get
                Return _Integer
            End Get
            Set(ByVal Value As Boolean)
                _Integer = Value
            End Set
        End Property
        Public Property PositiveOnly() As Boolean
            Get
                Return _Positive
            End Get
            Set(ByVal Value As Boolean)
                _Positive = Value
            End Set
        End Property
        Public Property MaxValue() As Double
            Get
                Return _MaxValue
            End Get
            Set(ByVal Value As Double)
                _MaxValue = Value
            End Set
        End Property
        Public Property MinValue() As Double
            Get
                Return _MinValue
            End Get
            Set(ByVal Value As Double)
                _MinValue = Value
            End Set
        End Property
        Public Property DecimalLength() As Integer
            Get
                Return _DecimalLength
            End Get
            Set(ByVal Value As Integer)
                _DecimalLength = Value
            End Set
        End Property

        ''' <summary>
        ''' Adding the TextBox as a child puts it in the control tree under this naming container,
        ''' so its ID and posted value are scoped to this row.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub
        ''' <summary>
        ''' Copies style onto the TextBox, picks the restore value, writes the script block and then
        ''' renders only the TextBox. The outer Try discards every exception, so a failure yields
        ''' partial or no output and no error.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
            Try
                If Me.Visible Then
                    With txtBox
                        ' Style copying has its own Try, so a failure here skips the remaining
                        ' style assignments but rendering still continues.
                        Try
                            .Height = Me.Height
                            .Width = Me.Width
                            .Enabled = Me.Enabled
                            .ForeColor = Me.ForeColor
                            .BackColor = Me.BackColor
                            .BorderColor = Me.BorderColor
                            .BorderStyle = Me.BorderStyle
                            .ToolTip = Me.ToolTip
                            .Visible = Me.Visible

                            .Font.Bold = Me.Font.Bold
                            .Font.Italic = Me.Font.Italic
                            .Font.Overline = Me.Font.Overline
                            .Font.Strikeout = Me.Font.Strikeout
                            .Font.Underline = Me.Font.Underline
                            .Font.Name = Me.Font.Name
                            .Font.Size = Me.Font.Size
                            .MaxLength = Me.MaxLength

                        Catch ex As Exception

                        End Try

                        ' The text the script writes back after a failed check. It is the box's
                        ' current text if there is any, otherwise DefaultValue.ToString, otherwise
                        ' "".
                        Dim Default_Value As String = ""
                        Try
                            Dim hasDefault As Boolean = False
                            Try
                                If Not IsNothing(_DefaultValue) Then hasDefault = True
                            Catch ex As Exception
                            End Try

                            Dim boxState As TextItem = oa(AuthenticationMode.Windows.ToString())
                            ' The bound text wins over the default. For example, an empty box with
                            ' DefaultValue 0 ends up showing "0", and "0" becomes the restore
                            ' value.
                            If Not txtBox.Text.Equals(String.Empty) Then
                                boxState.Text = txtBox.Text
                            Else
                                If hasDefault Then boxState.Text = _DefaultValue.ToString
                            End If
                            boxState.BackColor = Me.BackColor
                            boxState.ForeColor = Me.ForeColor
                            boxState.Enabled = True
                            boxState.Width = Me.Width
                            boxState.Height = Me.Width
                            boxState.Visible = True

                            ' Without text or a default, the box stays empty and Default_Value
                            ' stays "".
                            If Not txtBox.Text.Equals(String.Empty) Or hasDefault Then
                                Default_Value = boxState.Text
                                txtBox.Text = Default_Value
                            End If
                        Catch ex As Exception
                        End Try

                        ' Encoding keeps quotes and backslashes in the value from ending the
                        ' single-quoted JavaScript literals it is inserted into below.
                        Default_Value = HttpUtility.JavaScriptStringEncode(Default_Value)

                        ' Becomes the prefix of every script name, so each row's box gets its own
                        ' variables and functions. For example, "grid$ctl02$ctl00" becomes
                        ' "grid_ctl02_ctl00", and its checker becomes grid_ctl02_ctl00checkNumber.
                        Dim NewID As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")

                        ' These IDs are used only inside the generated donothing function, which
                        ' looks up the elements at runtime with document.all.
                        Dim mainId As String = "main" & NewID
                        Dim tdId As String = NewID & "td"
                        Dim toggleId As String = NewID & "_a1"
                        Dim doNothingFunction As String = NewID & "donothing()"
                        Dim overFunction As String = NewID & "getover()"
                        Dim outFunction As String = NewID & "getout()"

                        output.WriteLine("<script>")
                        ' over is a page-level script variable; each box's block resets it to 0,
                        ' and getover and getout set it.
                        output.WriteLine("over=0")

                        ' onKeyUp calls the checker with leaving=false to filter while typing, and
                        ' onBlur calls it with leaving=true to run full validation. Both are added
                        ' before the TextBox renders, so they appear on its input tag.
                        .Attributes.Add("onKeyUp", NewID & "checkNumber(this,this.value,event,false)")
                        .Attributes.Add("onBlur", NewID & "checkNumber(this,this.value,event,true)")

                        ' Normalises the delimiter and stores it back in the field; for example,
                        ' ",." becomes "," and "" becomes ".".
                        If _DelimiterChar = "" Then _DelimiterChar = "."
                        If _DelimiterChar.Length > 1 Then _DelimiterChar = Mid(_DelimiterChar, 1, 1)

                        output.WriteLine("var " & NewID & "delimiter = '" & _DelimiterChar & "';")
                        output.WriteLine("var " & NewID & "err = 0;")
                        output.WriteLine("function " & NewID & "checkNumber(box, text, e, leaving) {")
                        ' Uses e.which when window.Event exists, otherwise e.keyCode.
                        output.WriteLine("var key = (window.Event) ? e.which : e.keyCode;")

                        ' If the value's only delimiter is its last character, as in "12.", the
                        ' checker returns at once, so a decimal still being typed isn't truncated
                        ' or validated.
                        If Not _Integer Then
                            output.WriteLine("if (box.value.substr(text.length - 1, 1) == " & NewID & "delimiter) {")
                            output.WriteLine("  if (box.value.indexOf(" & NewID & "delimiter) == text.length - 1) {")
                            output.WriteLine("      return false; }")
                            output.WriteLine("}")
                        End If

                        ' When negatives are allowed, a lone "-" returns early so the user can go
                        ' on typing.
                        If Not _Positive Then
                            output.WriteLine("if ((text.length == 1) && box.value == '-') {")
                            output.WriteLine("    return false; }")
                        End If

                        ' Drops the last character once the value has more decimals than allowed.
                        ' For example, with DecimalLength 2 and "1.234", the delimiter sits at
                        ' index 1 and 5-1-1=3 is more than 2, so the value becomes "1.23".
                        If _DecimalLength <> 0 AndAlso _DecimalLength > 0 Then
                            output.WriteLine("if (box.value.indexOf(" & NewID & "delimiter) >= 0) {")
                            output.WriteLine("  if ((text.length - box.value.indexOf(" & NewID & "delimiter) - 1) > " & CStr(_DecimalLength) & ") {")
                            output.WriteLine(vbTab & "    box.value = box.value.substr(0, (text.length-1)); }")
                            output.WriteLine("}")
                        End If

                        ' indexOf(text) searches for the whole value inside this string, so it
                        ' catches values such as "a" or "xyz" and drops their last character. The
                        ' leading space sits at index 0, which the >= 1 test excludes. In
                        ' positive-only mode the appended "-" means a lone "-" is also stripped.
                        output.WriteLine("var letters = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/" & IIf(_Positive, "-", "") & "'")

                        output.WriteLine("if (letters.indexOf(text) >= 1) {")
                        output.WriteLine(vbTab & "box.value = box.value.substr(0, (text.length-1));")
                        output.WriteLine(vbTab & "return false; }")
                        ' Backspace (key 8) returns immediately, so deleting is never re-checked.
                        output.WriteLine("if (key == 8)")

                        output.WriteLine(vbTab & "{ return false; }")
                        output.WriteLine("else {")
                        ' The accepted codes form one comma-separated string searched with
                        ' indexOf. They include 48-57 for the digit keys and 96-105 for the keypad
                        ' digits, and 45 only when negatives are allowed.
                        output.WriteLine("var keyCodes = '" & IIf(_Positive, "", "45,") & "47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")

                        output.WriteLine("if (keyCodes.indexOf(key) != -1) {")

                        ' The blur-only check replaces the first delimiter with "." and parses the
                        ' result. An empty box skips this step. A value that doesn't parse alerts,
                        ' restores Default_Value and refocuses the box. Otherwise the parsed
                        ' number replaces the text, so with delimiter "," the text "3,5" becomes
                        ' 3.5 and "007" becomes 7.
                        output.WriteLine(" if (leaving) {")
                        output.WriteLine(vbTab & "var number = box.value.replace('" & _DelimiterChar & "','.');")
                        output.WriteLine(vbTab & "if (number.length > 0) {")
                        output.WriteLine(vbTab & "  number = parseFloat(number);")
                        output.WriteLine(vbTab & "  if (isNaN(number)) {")
                        If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Number! Please reenter.", ErrMsg)) & "');")
                        output.WriteLine(vbTab & vbTab & "box.value = '" & Default_Value & "';")
                        output.WriteLine(vbTab & vbTab & "box.focus();")
                        output.WriteLine(vbTab & vbTab & "return false;")
                        output.WriteLine("    }")
                        output.WriteLine(vbTab & "  box.value = number;")
                        output.WriteLine(vbTab & "}")

                        ' Comparisons are emitted only for the bounds that are set. Bounds are
                        ' written with InvariantCulture so the script always sees "." as the
                        ' decimal point (2.5 is never written as "2,5"). A failure restores
                        ' Default_Value and returns true, while the default alert text uses CStr
                        ' and so follows the server culture.
                        If Not Double.IsNaN(_MinValue) Or Not Double.IsNaN(_MaxValue) Then
                            If Not Double.IsNaN(_MinValue) Then
                                output.WriteLine(" if (number < " & _MinValue.ToString(Globalization.CultureInfo.InvariantCulture) & ") {")
                                If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsgMin = "", "Min value is " & CStr(_MinValue) & "! Please reenter.", ErrMsgMin)) & "');")
                                output.WriteLine(vbTab & vbTab & "box.value = '" & Default_Value & "';")
                                output.WriteLine(vbTab & vbTab & "return true;}")
                            End If

                            If Not Double.IsNaN(_MaxValue) Then
                                output.WriteLine(" if (number > " & _MaxValue.ToString(Globalization.CultureInfo.InvariantCulture) & ") {")
                                If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsgMax = "", "Max value is " & CStr(_MaxValue) & "! Please reenter.", ErrMsgMax)) & "');")
                                output.WriteLine(vbTab & vbTab & "box.value = '" & Default_Value & "';")
                                output.WriteLine(vbTab & vbTab & "return true;}")
                            End If
                        End If

                        ' Unlike the keystroke branch, which truncates, too many decimals on blur
                        ' alerts and restores Default_Value.
                        If _DecimalLength <> Nothing AndAlso _DecimalLength > 0 Then
                            output.WriteLine("  if (box.value.indexOf(" & NewID & "delimiter) >= 0) {")
                            output.WriteLine("  " & vbTab & "if ((text.length - box.value.indexOf(" & NewID & "delimiter) - 1) > " & CStr(_DecimalLength) & ") {")
                            If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Number! Please reenter.", ErrMsg)) & "');")
                            output.WriteLine(vbTab & vbTab & "  box.value = '" & Default_Value & "';")
                            output.WriteLine("        return false; }")
                            output.WriteLine("}")
                        End If

                        ' In positive-only mode, a value starting with "-" is rejected on blur.
                        If _Positive Then
                            output.WriteLine("if (box.value.substr(0, 1) == '-') {")
                            If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Number! Please reenter.", ErrMsg)) & "');")
                            output.WriteLine("    box.value = '" & Default_Value & "';")
                            output.WriteLine("    return false; }")
                        End If

                        ' In integer-only mode, any value still containing the delimiter is
                        ' rejected on blur.
                        If _Integer Then
                            output.WriteLine("  if (box.value.indexOf(" & NewID & "delimiter) >= 0) {")
                            If ErrMessageVisible Then output.WriteLine(vbTab & vbTab & "alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Number! Please reenter.", ErrMsg)) & "');")
                            output.WriteLine(vbTab & vbTab & "box.value = '" & Default_Value & "';")
                            output.WriteLine("      return false; }")
                        End If

                        ' Closes the accepted-key branch. In the else branch, a key whose code
                        ' isn't found in keyCodes has its last character removed.
                        output.WriteLine(" }")
                        output.WriteLine(vbTab & "return false;")
                        output.WriteLine("}")
                        output.WriteLine("else {")
                        output.WriteLine(vbTab & "box.value = box.value.substr(0, (text.length-1));")
                        output.WriteLine(vbTab & "return false; }")
                        output.WriteLine("}")
                        output.WriteLine("}")

                        ' donothing focuses the element named by tdId, raises mainId's zIndex to
                        ' 120 and sets the toggleId element's value to 1; getover and getout only
                        ' set over. All of them depend on elements with those IDs existing on the
                        ' page.
                        output.WriteLine("function " & doNothingFunction)
                        output.WriteLine("{")
                        output.WriteLine("document.all('" & tdId & "').focus()")
                        output.WriteLine("document.all('" & mainId & "')" & ".style.zIndex=" & CStr(120) & ";")
                        output.WriteLine("document.all('" & toggleId & "').value=1;")
                        output.WriteLine("}")

                        output.WriteLine("function " & overFunction)
                        output.WriteLine("{")
                        output.WriteLine("over=1;")
                        output.WriteLine("}")

                        output.WriteLine("function " & outFunction)
                        output.WriteLine("{")
                        output.WriteLine("over=0;")
                        output.WriteLine("}")

                        output.WriteLine("</script>")

                        ' Only the TextBox is rendered after the script. Render never calls the
                        ' base class, so the NumericBox's own tag is never written.
                        txtBox.RenderControl(output)
                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Each structure is a value holder with a Text field plus display fields. The constructors
        ''' of IntegerItem, TextItem and DoubleItem set only Text, so the other fields keep their
        ''' defaults.
        ''' </summary>
        Friend Structure IntegerItem
            Public Text As Integer
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As Integer)
                Me.Text = String1
            End Sub
        End Structure
        Friend Structure TextItem
            Public Text As String
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As String)
                Me.Text = String1
            End Sub
        End Structure
        Friend Structure TableItem
            Public Text As DataTable
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            ''' <summary>
            ''' This constructor ignores its argument, so Text stays Nothing.
            ''' </summary>
            Public Sub New(ByVal String1 As String)
            End Sub
        End Structure
        Friend Structure DoubleItem
            Public Text As Double
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As Double)
                Me.Text = String1
            End Sub
        End Structure
    End Class
End Class
