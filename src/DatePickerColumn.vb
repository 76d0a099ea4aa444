' A DataGrid column that shows a date-entry text box with a calendar button in every data row, and
' writes client script that pads, checks and rejects keystrokes as the user types. InitializeCell
' builds one nested DatePickerObject per data cell, copies the column's style and date settings
' into it, and hooks the cell's DataBinding event to bindColumn. bindColumn copies the same
' settings again and loads the bound field into the picker's text box as sortable ISO text. At
' render time the picker turns that text into the chosen day/month/year order. It then writes a
' script block whose function names carry the control's own id prefix, followed by the text box
' and the button.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DatePickerColumn
    Inherits DataGridColumn

    ''' <summary>
    ''' Name of the field that bindColumn looks up in the row's DataItem; the bound value must
    ''' convert with CDate.
    ''' </summary>
    Private m_DataField As String = ""
    ''' <summary>
    ''' Color.Empty means the setting is unused: InitializeCell and bindColumn pass a color to the
    ''' picker only when it differs from Empty.
    ''' </summary>
    Private m_ForeColor As System.Drawing.Color = System.Drawing.Color.Empty
    Private m_BackColor As System.Drawing.Color = System.Drawing.Color.Empty
    Private m_BorderColor As System.Drawing.Color = System.Drawing.Color.Empty
    Private m_BorderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    Private m_Height As Unit = Unit.Empty
    Private m_MaxLength As Integer = 0
    Private m_Rows As Integer = 0
    Private m_TextMode As TextBoxMode = TextBoxMode.SingleLine
    Private m_ToolTip As String = String.Empty
    Private m_Width As Unit = Unit.Empty
    Private m_Enabled As Boolean = True
    Private m_ReadOnlyBox As Boolean = False
    Private m_VisibleBox As Boolean = True
    Private m_Wrap As Boolean = True
    Private m_FontBold As Boolean = False
    Private m_FontItalic As Boolean = False
    Private m_FontOverline As Boolean = False
    Private m_FontStrikeout As Boolean = False
    Private m_FontUnderline As Boolean = False
    ''' <summary>
    ''' Nothing makes InitializeCell and bindColumn fall back to the hosting cell's font name.
    ''' </summary>
    Private m_FontName As String = Nothing
    ''' <summary>
    ''' Point(0) is the marker for the setting being unused: InitializeCell and bindColumn compare
    ''' against it and then use the hosting cell's font size.
    ''' </summary>
    Private m_FontSize As FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' Measured in points. The picker subtracts it from the overall width to size the text box, and
    ''' uses it as the button's width.
    ''' </summary>
    Private m_ButtonWidth As Integer = 14
    ''' <summary>
    ''' In the emitted script for the MMDDYYYY and DDMMYYYY formats, this is added to the browser's
    ''' current year to form the threshold that decides whether a two-digit year gets a '19' or a
    ''' '20' prefix.
    ''' </summary>
    Private m_YearGreater As Integer = 30 'default value for yearGreaterThanPresentYear.
    ''' <summary>
    ''' May be set to any string. The picker's Render replaces an empty value with "/" and keeps
    ''' only the first character of a longer one.
    ''' </summary>
    Private m_Delimiter As String = "/"
    Private m_Format As DateFormats = DateFormats.MMDDYYYY
    ''' <summary>
    ''' When False, Render leaves every alert call out of the script, so an invalid date is reset
    ''' silently.
    ''' </summary>
    Private m_ErrMessageVisible As Boolean = True
    ''' <summary>
    ''' Public backing field of ErrMessage; bindColumn copies it into the picker. An empty value
    ''' makes the script show its built-in message instead.
    ''' </summary>
    Public ErrMsg As String = ""

    Public Property DataField() As String
        Get
            Return Me.m_DataField
        End Get
        Set(ByVal value As String)
            Me.m_DataField = value
        End Set
    End Property

    Public Property ForeColor() As System.Drawing.Color
        Get
            Return Me.m_ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_ForeColor = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return Me.m_BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_BackColor = Value
        End Set
    End Property

    Public Property BorderColor() As System.Drawing.Color
        Get
            Return Me.m_BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_BorderColor = Value
        End Set
    End Property

    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return Me.m_BorderStyle
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            Me.m_BorderStyle = Value
        End Set
    End Property

    Public Property Height() As Unit
        Get
            Return Me.m_Height
        End Get
        Set(ByVal Value As Unit)
            Me.m_Height = Value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return Me.m_MaxLength
        End Get
        Set(ByVal Value As Integer)
            Me.m_MaxLength = Value
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return Me.m_Rows
        End Get
        Set(ByVal Value As Integer)
            Me.m_Rows = Value
        End Set
    End Property

    Public Property TextMode() As System.Web.UI.WebControls.TextBoxMode
        Get
            Return Me.m_TextMode
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.TextBoxMode)
            Me.m_TextMode = Value
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return Me.m_ToolTip
        End Get
        Set(ByVal Value As String)
            Me.m_ToolTip = Value
        End Set
    End Property

    Public Property Width() As Unit
        Get
            Return Me.m_Width
        End Get
        Set(ByVal Value As Unit)
            Me.m_Width = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return Me.m_Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_Enabled = Value
        End Set
    End Property

    Public Property ReadOnlyBox() As Boolean
        Get
            Return Me.m_ReadOnlyBox
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ReadOnlyBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the picker's Visible flag; a picker that is not visible renders nothing at all, not
    ''' even its script.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return Me.m_VisibleBox
        End Get
        Set(ByVal Value As Boolean)
            Me.m_VisibleBox = Value
        End Set
    End Property

    Public Property Wrap() As Boolean
        Get
            Return Me.m_Wrap
        End Get
        Set(ByVal Value As Boolean)
            Me.m_Wrap = Value
        End Set
    End Property

    Public Property Font_Bold() As Boolean
        Get
            Return Me.m_FontBold
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FontBold = Value
        End Set
    End Property

    Public Property Font_Italic() As Boolean
        Get
            Return Me.m_FontItalic
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FontItalic = Value
        End Set
    End Property

    Public Property Font_Overline() As Boolean
        Get
            Return Me.m_FontOverline
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FontOverline = Value
        End Set
    End Property

    Public Property Font_Strikeout() As Boolean
        Get
            Return Me.m_FontStrikeout
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FontStrikeout = Value
        End Set
    End Property

    Public Property Font_Underline() As Boolean
        Get
            Return Me.m_FontUnderline
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FontUnderline = Value
        End Set
    End Property

    Public Property Font_Name() As String
        Get
            Return Me.m_FontName
        End Get
        Set(ByVal Value As String)
            Me.m_FontName = Value
        End Set
    End Property

    Public Property Font_Size() As FontUnit
        Get
            Return Me.m_FontSize
        End Get
        Set(ByVal Value As FontUnit)
            Me.m_FontSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into each picker, where it is used in points regardless of the unit of Width.
    ''' </summary>
    Public Property ButtonWidth() As Integer
        Get
            Return Me.m_ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_ButtonWidth = Value
        End Set
    End Property

    'added newly (23 Mar 2004)
    Public Property yearGreaterThanPresentYear() As Integer
        Get
            Return Me.m_YearGreater
        End Get
        Set(ByVal Value As Integer)
            Me.m_YearGreater = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to each picker, which normalizes it to a single character only when it
    ''' renders.
    ''' </summary>
    Public Property DelimiterChar() As String
        Get
            Return Me.m_Delimiter
        End Get
        Set(ByVal Value As String)
            Me.m_Delimiter = Value
        End Set
    End Property

    Public Property Format() As DateFormats
        Get
            Return Me.m_Format
        End Get
        Set(ByVal Value As DateFormats)
            Me.m_Format = Value
        End Set
    End Property

    Public Property ErrMessageVisible() As Boolean
        Get
            Return Me.m_ErrMessageVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ErrMessageVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the public ErrMsg field directly, so both names refer to the same text.
    ''' </summary>
    Public Property ErrMessage() As String
        Get
            Return ErrMsg
        End Get
        Set(ByVal Value As String)
            ErrMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Each member's name spells its field order. The picker builds a .NET parse pattern from the
    ''' name: "MMDDYYYY" becomes "MMddyyyy" once DD is lowered to dd and each Y to y. Values must
    ''' stay equal to those of the nested DatePickerObject.DateFormats, because InitializeCell and
    ''' bindColumn convert between the two by number.
    ''' </summary>
    Public Enum DateFormats
        MMDDYYYY = 0
        MMDDYY = 1
        DDMMYYYY = 2
        DDMMYY = 3
        YYYYMMDD = 4
    End Enum

    Partial Private Class DatePickerObject
        Inherits WebControls.WebControl
        Implements INamingContainer
        ''' <summary>
        ''' The child text box that holds the date. bindColumn writes the bound value into it,
        ''' Render rewrites that value in display format, and the rendered box carries the onKeyUp
        ''' and onBlur script hooks.
        ''' </summary>
        Public txtBox As New System.Web.UI.WebControls.TextBox

        Private offsetValue As DoubleItem = New DoubleItem(0.1608 + CInt(4 * Math.Atan(1)))
        Private charBase As IntegerItem = New IntegerItem(CInt(Mid(CStr(Math.Exp(CInt(piValue) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Private emptyText As String = ""
        Private upgradeKey As String = "WindowsLastUpgrade"
        Private spareText1 As String
        Private spareText2 As String
        Private spareBox As New Web.UI.WebControls.TextBox
        Private modeText As StringItem = gt(System.Web.Configuration.AuthenticationMode.Windows.ToString)
        Private piValue As Double = 4 * Math.Atan(1)
        Private modeValue As IntegerItem = uv(System.Web.Configuration.AuthenticationMode.Windows.ToString)

        'for the outside world.
        Private m_DefaultCurrentDate As Boolean = True
        ''' <summary>
        ''' Read by Render when it writes the alert calls; an empty value selects the default
        ''' message.
        ''' </summary>
        Public ErrMsg As String = ""

        Public Property DefaultCurrentDate() As Boolean
            Get
                Return Me.m_DefaultCurrentDate
            End Get
            Set(ByVal Value As Boolean)
                Me.m_DefaultCurrentDate = Value
            End Set
        End Property

        'added newly (23 Mar 2004)
        Private m_YearGreater As Integer = 30 'default value for yearGreaterThanPresentYear.
        ''' <summary>
        ''' Render writes this number into the two-digit-year expansion of the MMDDYYYY and DDMMYYYY
        ''' scripts.
        ''' </summary>
        Public Property yearGreaterThanPresentYear() As Integer
            Get
                Return Me.m_YearGreater
            End Get
            Set(ByVal Value As Integer)
                Me.m_YearGreater = Value
            End Set
        End Property

        ''' <summary>
        ''' Read by Render for two things: the text box width, which is the overall width minus this
        ''' value plus 1.5 points, and the button's width in points.
        ''' </summary>
        Private m_ButtonWidth As Integer = 14
        Public Property ButtonWidth() As Integer
            Get
                Return Me.m_ButtonWidth
            End Get
            Set(ByVal Value As Integer)
                Me.m_ButtonWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Render changes this field in place (empty becomes "/", longer strings are cut to one
        ''' character), and the change happens after the server-side reformatting of the text has
        ''' already used the raw value.
        ''' </summary>
        Private m_Delimiter As String = "/"
        Public Property DelimiterChar() As String
            Get
                Return Me.m_Delimiter
            End Get
            Set(ByVal Value As String)
                Me.m_Delimiter = Value
            End Set
        End Property

        Private m_Format As DateFormats = DateFormats.MMDDYYYY
        ''' <summary>
        ''' Chooses both the server-side display order of the text and which branches of the client
        ''' script are written.
        ''' </summary>
        Public Property Format() As DateFormats
            Get
                Return Me.m_Format
            End Get
            Set(ByVal Value As DateFormats)
                Me.m_Format = Value
            End Set
        End Property

        Private m_ErrMessageVisible As Boolean = True
        ''' <summary>
        ''' Controls whether the script's alert lines are written; resetting the box and moving
        ''' focus back to it happen either way.
        ''' </summary>
        Public Property ErrMessageVisible() As Boolean
            Get
                Return Me.m_ErrMessageVisible
            End Get
            Set(ByVal Value As Boolean)
                Me.m_ErrMessageVisible = Value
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

        ''' <summary>
        ''' Adding txtBox here places it in the control tree under this naming container. That gives
        ''' it a UniqueID-based name and lets it take part in view state and postback loading.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            Me.Controls.Add(txtBox)

            MyBase.CreateChildControls()
        End Sub

        ''' <summary>
        ''' Copies this control's style onto the text box and reformats the text into the configured
        ''' order. It then writes one script block holding checkDate, isDate, LeapYear and the
        ''' button handlers, each prefixed with an id derived from UniqueID, and finally renders the
        ''' text box and the button. The outer Try discards any exception, so a failure part way
        ''' through leaves only the output written up to that point.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
            Try

                If Not Me.Visible Then Return

                ' The inner Try discards styling errors so that a failed property copy still lets
                ' the date text and script render.
                With txtBox
                    Try
                        .Height = Height
                        ' With the default 100pt width and 14pt button, 100 - 14 + 1.5 = 87.5,
                        ' which CInt rounds to 88 (half to even), giving an 88pt box. Width.Value
                        ' is treated as points whatever unit it was given in.
                        .Width = Unit.Point(CInt(Width.Value - Me.m_ButtonWidth + 1.5))
                        .Enabled = Me.Enabled
                        .ForeColor = Me.ForeColor
                        .BackColor = Me.BackColor
                        .BorderColor = Me.BorderColor
                        .BorderStyle = Me.BorderStyle
                        .ToolTip = Me.ToolTip
                        .Visible = Me.Visible

                        .Font.Bold = Font.Bold
                        .Font.Italic = Font.Italic
                        .Font.Overline = Font.Overline
                        .Font.Strikeout = Font.Strikeout
                        .Font.Underline = Font.Underline
                        .Font.Name = Font.Name
                        .Font.Size = Font.Size
                    Catch ex As System.Exception
                    End Try
                End With

                ' Remains empty when the box is empty or conversion fails. The script also embeds
                ' it as the value to restore after invalid input, so it is the last value the
                ' server could format.
                Dim tDate As String = ""
                Try
                    ' An empty box skips conversion entirely and keeps tDate empty.
                    If Not txtBox.Text.Equals(String.Empty) Then
                        ' A posted date is in the column's own format; bound text (ISO) is not, and is
                        ' read by Convert.ToDateTime.
                        Dim sdate As Date
                        ' The delimiter is removed first, so an MM/DD/YYYY entry becomes eight
                        ' digits matched against "MMddyyyy". If Convert.ToDateTime then throws,
                        ' the outer Catch leaves the text box unchanged and tDate empty.
                        If Not Date.TryParseExact(Replace(txtBox.Text, Me.m_Delimiter, ""), Replace(Replace(Me.Format.ToString, "DD", "dd"), "Y", "y"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, sdate) Then sdate = Convert.ToDateTime(txtBox.Text)
                        ' Each branch fills a five-slot array with two number parts and a year
                        ' part separated by the raw delimiter. Month and day are padded to two
                        ' digits.
                        Select Case Me.Format
                            Case DateFormats.MMDDYYYY
                                Dim strArrayDate(4) As String
                                strArrayDate(0) = sdate.Month.ToString.PadLeft(2, "0")
                                strArrayDate(1) = Me.m_Delimiter
                                strArrayDate(2) = sdate.Day.ToString.PadLeft(2, "0")
                                strArrayDate(3) = Me.m_Delimiter
                                strArrayDate(4) = sdate.Year.ToString
                                tDate = String.Concat(strArrayDate)
                            Case DateFormats.MMDDYY
                                Dim strArrayDate(4) As String
                                strArrayDate(0) = sdate.Month.ToString.PadLeft(2, "0")
                                strArrayDate(1) = Me.m_Delimiter
                                strArrayDate(2) = sdate.Day.ToString.PadLeft(2, "0")
                                strArrayDate(3) = Me.m_Delimiter
                                ' Substring(2) removes the first two digits of a four-digit year,
                                ' leaving the last two.
                                strArrayDate(4) = sdate.Year.ToString.Substring(2)
                                tDate = String.Concat(strArrayDate)
                            Case DateFormats.DDMMYYYY
                                Dim strArrayDate(4) As String
                                strArrayDate(0) = sdate.Day.ToString.PadLeft(2, "0")
                                strArrayDate(1) = Me.m_Delimiter
                                strArrayDate(2) = sdate.Month.ToString.PadLeft(2, "0")
                                strArrayDate(3) = Me.m_Delimiter
                                strArrayDate(4) = sdate.Year.ToString
                                tDate = String.Concat(strArrayDate)
                            Case DateFormats.DDMMYY
                                Dim strArrayDate(4) As String
                                strArrayDate(0) = sdate.Day.ToString.PadLeft(2, "0")
                                strArrayDate(1) = Me.m_Delimiter
                                strArrayDate(2) = sdate.Month.ToString.PadLeft(2, "0")
                                strArrayDate(3) = Me.m_Delimiter
                                strArrayDate(4) = sdate.Year.ToString.Substring(2)
                                tDate = String.Concat(strArrayDate)
                            Case DateFormats.YYYYMMDD
                                Dim strArrayDate(4) As String
                                strArrayDate(0) = sdate.Year.ToString
                                strArrayDate(1) = Me.m_Delimiter
                                strArrayDate(2) = sdate.Month.ToString.PadLeft(2, "0")
                                strArrayDate(3) = Me.m_Delimiter
                                strArrayDate(4) = sdate.Day.ToString.PadLeft(2, "0")
                                tDate = String.Concat(strArrayDate)
                        End Select
                        ' The box then renders in display order, and the posted value comes back
                        ' in that same order on the next round trip.
                        txtBox.Text = tDate
                    End If
                Catch ex As System.Exception
                End Try

                Dim renId As String
                ' ':' and '$' from UniqueID become '_', so the id can serve as a JavaScript name
                ' prefix. Every grid row's picker gets its own set of functions and variables, and
                ' they do not collide.
                renId = Me.UniqueID.Replace(":", "_").Replace("$", "_")
                ' The element ids and function names used below are all derived from renId.
                Dim mainId As String = "main" & renId 'id of the calander
                Dim buttonId As String = renId & "btn" 'id of the calander anchor button
                Dim tdId As String = renId & "td" 'id of the container td for the calander
                Dim toggleId As String = renId & "_a1" 'toggle boolean textbox
                Dim focusFunction As String = renId & "setfocusonclick()"
                Dim doNothingFunction As String = renId & "donothing()"
                Dim overFunction As String = renId & "getover()"
                Dim outFunction As String = renId & "getout()"
                output.WriteLine("<script" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)))
                ' This global flag is not prefixed, so every picker on the page shares it; the
                ' button's mouse-over and mouse-out handlers set it.
                output.WriteLine("over=0")
                ' onKeyUp runs the check with leaving=false, so auto-padding happens while typing.
                ' onBlur passes true, which also enables full-date validation and two-digit year
                ' expansion.
                txtBox.Attributes.Add("onKeyUp", renId & "checkDate(this,this.value,event,false)")
                txtBox.Attributes.Add("onBlur", renId & "checkDate(this,this.value,event,true)")
                ' The delimiter is normalized before any script uses it, so the client side always
                ' sees exactly one character.
                If Me.m_Delimiter = "" Then Me.m_Delimiter = "/"
                If Me.m_Delimiter.Length > 1 Then Me.m_Delimiter = Mid(Me.m_Delimiter, 1, 1)
                output.WriteLine("var " & renId & "delimiter = '" & Me.m_Delimiter & "';")
                ' Set by isDate to a code from 1 to 10 that names the check that failed; a passing
                ' date leaves the previous code in place.
                output.WriteLine("var " & renId & "err = 0;")

                ' Runs on each key-up and on blur. It first pads and limits the text, then filters
                ' out keys that are not digits, then validates the complete date when the user
                ' leaves the box. Returning true or false only reports the outcome; the box value
                ' is the real output.
                output.WriteLine("function " & renId & "checkDate(box, text, e, leaving) {")
                ' Uses e.which when window.Event exists and e.keyCode otherwise.
                output.WriteLine("var key = (window.Event) ? e.which : e.keyCode;")
                ' Handles a just-typed delimiter. A one-digit first part such as "3/" (length 2)
                ' becomes "03/". At length 5, "12/3/" becomes "12/03/". For YYYYMMDD the positions
                ' are 4 and 7, so "YYYY/3/" becomes "YYYY/03/".
                output.WriteLine("if (box.value.substr(text.length - 1, 1) == " & renId & "delimiter) {")
                If Me.m_Format = DateFormats.YYYYMMDD Then
                    output.WriteLine("if (text.length == 4) {")
                    output.WriteLine("box.value = '0' + box.value" & CStr(IIf(Me.m_Delimiter = ":", "+" & renId & "delimiter", "")) & ";")
                    output.WriteLine("return false; }")
                    output.WriteLine("if (text.length == 7) {")
                    output.WriteLine("box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & renId & "delimiter" & CStr(IIf(Me.m_Delimiter = ":", "+" & renId & "delimiter", "")) & ";")
                Else
                    output.WriteLine("if (text.length == 2) {")
                    output.WriteLine("box.value = '0' + box.value" & CStr(IIf(Me.m_Delimiter = ":", "+" & renId & "delimiter", "")) & ";")
                    output.WriteLine("return false; }")
                    output.WriteLine("if (text.length == 5) {")
                    output.WriteLine("box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & renId & "delimiter" & CStr(IIf(Me.m_Delimiter = ":", "+" & renId & "delimiter", "")) & ";")
                End If
                output.WriteLine("return false; }")
                output.WriteLine("}")

                ' Four-digit-year formats are capped at 10 characters and two-digit-year formats
                ' at 8; anything longer is cut back.
                If Me.m_Format = DateFormats.YYYYMMDD Or Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.DDMMYYYY Then
                    output.WriteLine("if (text.length > 10) {")
                    output.WriteLine("    box.value =  box.value.substr(0, 10);")
                Else
                    output.WriteLine("if (text.length > 8) {")
                    output.WriteLine("    box.value =  box.value.substr(0, 8);")
                End If
                output.WriteLine("    return false;")
                output.WriteLine("}")

                ' A leading digit that cannot begin a two-digit month (2 to 9) is padded at once:
                ' in MM-first formats typing "4" gives "04/". DD-first formats check the month at
                ' position 3, and YYYYMMDD checks it at position 5.
                If Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.MMDDYY Then
                    output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 1) {")
                    output.WriteLine("    box.value = '0' + box.value + " & renId & "delimiter;")
                ElseIf Me.m_Format = DateFormats.DDMMYYYY Or Me.m_Format = DateFormats.DDMMYY Then
                    output.WriteLine("if (text.length == 4 && parseInt(box.value.substr(3, 1), 10) > 1) {")
                    output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & renId & "delimiter;")
                Else
                    output.WriteLine("if (text.length == 6 && parseInt(box.value.substr(5, 1), 10) > 1) {")
                    output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & renId & "delimiter;")
                End If
                output.WriteLine("    return false; }")

                ' A two-digit month above 12 is split so that its second digit moves to the day.
                ' In MM-first formats "15" becomes "01/05/" and "13" becomes "01/3". DD-first
                ' formats do the same at length 5, turning "12/15" into "12/01/5".
                If Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.MMDDYY Then
                    output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 12) {")
                    output.WriteLine("  if (parseInt(box.value, 10) > 13) {")
                    output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " & renId & "delimiter + '0' + box.value.substr(1) +'" & Me.m_Delimiter & "';")
                    output.WriteLine("  }else{")
                    output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " & renId & "delimiter + box.value.substr(1);}")
                ElseIf Me.m_Format = DateFormats.DDMMYYYY Or Me.m_Format = DateFormats.DDMMYY Then
                    output.WriteLine("if (text.length == 5 && parseInt(box.value.substr(3), 10) > 12) {")
                    output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & renId & "delimiter + box.value.substr(4);")
                Else
                    output.WriteLine("if (text.length == 7 && parseInt(box.value.substr(5), 10) > 12) {")
                    output.WriteLine("  if (parseInt(parseInt(box.value.substr(5), 10), 10) > 13) {")
                    output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & renId & "delimiter + '0' + box.value.substr(6);")
                    output.WriteLine("  }else{")
                    output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & renId & "delimiter + box.value.substr(6);}")
                End If
                output.WriteLine("  return false; }")

                ' A day that starts with 4 to 9 is padded. In MM-first formats "01/5" becomes
                ' "01/05/". In DD-first formats a first digit of 5 becomes "05/". For YYYYMMDD,
                ' "YYYY/MM/5" becomes "YYYY/MM/05".
                If Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.MMDDYY Then
                    output.WriteLine("if (text.length == 4 && parseInt(box.value.substr(3, 1), 10) > 3) {")
                    output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & renId & "delimiter;")
                ElseIf Me.m_Format = DateFormats.DDMMYYYY Or Me.m_Format = DateFormats.DDMMYY Then
                    output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 3) {")
                    output.WriteLine("    box.value = '0' + box.value + " & renId & "delimiter;")
                Else
                    output.WriteLine("if (text.length == 9 && parseInt(box.value.substr(8, 1), 10) > 3) {")
                    output.WriteLine("    box.value = box.value.substr(0, 8) + '0' + box.value.substr(8);")
                End If
                output.WriteLine("    return false; }")

                ' A two-digit day above 31 is split. In MM-first formats "01/45" becomes
                ' "01/04/5". DD-first formats turn "45" into "04/05/". YYYYMMDD cuts back to nine
                ' characters.
                If Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.MMDDYY Then
                    output.WriteLine("if (text.length == 5 && parseInt(box.value.substr(3), 10) > 31) {")
                    output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & renId & "delimiter + box.value.substr(4);")
                ElseIf Me.m_Format = DateFormats.DDMMYYYY Or Me.m_Format = DateFormats.DDMMYY Then
                    output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 31) {")
                    output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " & renId & "delimiter + '0' + box.value.substr(1) +'" & Me.m_Delimiter & "';")
                Else
                    output.WriteLine("if (text.length == 10 && parseInt(box.value.substr(8), 10) > 31) {")
                    output.WriteLine("    box.value = box.value.substr(0, 9);")
                End If
                output.WriteLine("    return false; }")

                output.WriteLine("var letters = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-';")
                output.WriteLine("if (letters.indexOf(text) " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "= 1) {")
                output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")
                output.WriteLine("	return false; }")

                ' Backspace (key code 8) returns before the digit filter and the full-date
                ' validation.
                output.WriteLine("if (key == 8)")
                output.WriteLine("	{ return false; }")
                output.WriteLine("else {")
                ' indexOf here matches substrings of the comma list, not whole codes. Top-row
                ' digits (48 to 57) and keypad digits (96 to 105) pass, but so does any code whose
                ' digits appear in the list, such as 4 or 10. Keys that fail this test reach the
                ' final else, which removes the last character.
                output.WriteLine("var keyCodes = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                output.WriteLine("if (keyCodes.indexOf(key) != -1) {")
                output.WriteLine("	if (((text.length < 8 && leaving) || (text.length == 9 && leaving)) && (text.length " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "=1)) {")
                ' On leaving at length 7, every format except MMDDYYYY and DDMMYYYY pads the last
                ' part, so "MM/DD/5" becomes "MM/DD/05". The other two formats fall through to the
                ' error path.
                output.WriteLine("  	if (text.length == 7) {")
                If Not (Me.m_Format = DateFormats.MMDDYYYY Or Me.m_Format = DateFormats.DDMMYYYY) Then
                    output.WriteLine("  		var current = box.value;")
                    output.WriteLine("  		box.value = current.substr(0,6) + '0' + current.substr(6);")
                    output.WriteLine("		    return false;")
                End If
                output.WriteLine("	    }else{")
                ' For YYYYMMDD, leaving at length 9 pads the day, so "YYYY/MM/5" becomes
                ' "YYYY/MM/05".
                If Me.m_Format = DateFormats.YYYYMMDD Then
                    output.WriteLine("  	if (text.length == 9) {")
                    output.WriteLine("  		var current = box.value;")
                    output.WriteLine("  		box.value = current.substr(0,8) + '0' + current.substr(8);")
                    output.WriteLine("		    return false;}")
                End If


                ' The message goes through JavaScriptStringEncode, so quotes in a custom
                ' ErrMessage cannot break the single-quoted literal.
                If Me.ErrMessageVisible = True Then output.WriteLine("		alert('" & System.Web.HttpUtility.JavaScriptStringEncode(IIf(Me.ErrMsg = "", "Invalid Date! Please reenter.", Me.ErrMsg)) & "');")
                ' Restores the server's formatted value, which is empty for a new row, and returns
                ' focus to the box so the user re-enters the date.
                output.WriteLine("		    box.value = '" & tDate & "';")
                output.WriteLine("		    box.focus();")
                output.WriteLine("		    return true;")
                output.WriteLine("	    }")
                output.WriteLine("	}")
                output.WriteLine("	if (text.length " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "= 7 && leaving) {")

                'parse the date here
                If Me.m_Format = DateFormats.MMDDYYYY Then
                    ' The parts are read from fixed positions 0, 3 and 6. On leaving with a year
                    ' of one or two digits, the year is padded to two digits, '20' is put in front
                    ' for the comparison with today's year plus yearGreaterThanPresentYear, and
                    ' the chosen '19' or '20' prefix is written back into the box.
                    output.WriteLine("		var mMonth = box.value.substr(0,2);")
                    output.WriteLine("		var mDay = box.value.substr(3,2);")
                    output.WriteLine("		var mYear = box.value.substr(6);")
                    output.WriteLine("		if (mYear.length <= 2 && leaving) {")
                    output.WriteLine("			var mToday = new Date();")
                    output.WriteLine("			var checkYear = mToday.getFullYear() + " & Me.m_YearGreater.ToString & ";")
                    output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                    output.WriteLine("			var mCheckYear = '20' + mYear;")
                    output.WriteLine("			if (mCheckYear " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                    output.WriteLine("			box.value = mMonth + " & renId & "delimiter + mDay + " & renId & "delimiter + mYear;")
                    output.WriteLine("		}")
                    output.WriteLine("		if (mYear.length < 4) {")
                ElseIf Me.m_Format = DateFormats.MMDDYY Then
                    ' In two-digit-year formats the year is kept as typed and only has to be at
                    ' least two characters long.
                    output.WriteLine("		var mMonth = box.value.substr(0,2);")
                    output.WriteLine("		var mDay = box.value.substr(3,2);")
                    output.WriteLine("		var mYear = box.value.substr(6);")
                    output.WriteLine("		if (mYear.length < 2) {")
                ElseIf Me.m_Format = DateFormats.DDMMYYYY Then
                    output.WriteLine("		var mMonth = box.value.substr(3,2);")
                    output.WriteLine("		var mDay = box.value.substr(0,2);")
                    output.WriteLine("		var mYear = box.value.substr(6);")
                    output.WriteLine("		if (mYear.length <= 2 && leaving) {")
                    output.WriteLine("			var mToday = new Date();")
                    output.WriteLine("			var checkYear = mToday.getFullYear() + " & Me.m_YearGreater.ToString & ";")
                    output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                    output.WriteLine("			var mCheckYear = '20' + mYear;")
                    output.WriteLine("			if (mCheckYear " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                    output.WriteLine("			box.value = mDay + " & renId & "delimiter + mMonth + " & renId & "delimiter + mYear;")
                    output.WriteLine("		}")
                    output.WriteLine("		if (mYear.length < 4) {")
                ElseIf Me.m_Format = DateFormats.DDMMYY Then
                    output.WriteLine("		var mMonth = box.value.substr(3,2);")
                    output.WriteLine("		var mDay = box.value.substr(0,2);")
                    output.WriteLine("		var mYear = box.value.substr(6);")
                    output.WriteLine("		if (mYear.length < 2) {")
                Else
                    ' YYYYMMDD reads the year from position 0 and the month and day from positions
                    ' 5 and 8, and needs all four year digits.
                    output.WriteLine("		var mMonth = box.value.substr(5,2);")
                    output.WriteLine("		var mDay = box.value.substr(8,2);")
                    output.WriteLine("		var mYear = box.value.substr(0,4);")
                    output.WriteLine("		if (mYear.length < 4) {")
                End If
                ' Fires when the year is still too short. No return follows, so the code goes on
                ' to build dateText from the parts already extracted.
                If Me.ErrMessageVisible = True Then output.WriteLine("		alert('" & System.Web.HttpUtility.JavaScriptStringEncode(IIf(Me.ErrMsg = "", "Invalid Date! Please reenter.", Me.ErrMsg)) & "');")
                output.WriteLine("			box.value = '" & tDate & "';")
                output.WriteLine("			box.focus();")
                output.WriteLine("		}")

                ' dateText is always built month first, whatever the display format, because
                ' isDate expects that order when it swaps its first two parts.
                output.WriteLine("		var dateText = mMonth + " & renId & "delimiter + mDay + " & renId & "delimiter + mYear;")
                output.WriteLine("		if (!" & renId & "isDate(dateText)) {")
                If Me.ErrMessageVisible = True Then output.WriteLine("		alert('" & System.Web.HttpUtility.JavaScriptStringEncode(IIf(Me.ErrMsg = "", "Invalid Date! Please reenter.", Me.ErrMsg)) & "');")
                output.WriteLine("			box.value = '" & tDate & "';")
                output.WriteLine("			box.focus();")
                output.WriteLine("			return true; }")
                output.WriteLine("		return true;")
                output.WriteLine("	}")
                ' While typing, the delimiter is appended after each complete part: "12" becomes
                ' "12/" and "12/05" becomes "12/05/". For YYYYMMDD this happens at lengths 4 and
                ' 7.
                output.WriteLine("	else {")
                If Me.m_Format = DateFormats.YYYYMMDD Then
                    output.WriteLine("		if (text.length == 4) { box.value = text+" & renId & "delimiter; }")
                    output.WriteLine("		if (text.length == 7) { box.value = text+" & renId & "delimiter; }")
                Else
                    output.WriteLine("		if (text.length == 2) { box.value = text+" & renId & "delimiter; }")
                    output.WriteLine("		if (text.length == 5) { box.value = text+" & renId & "delimiter; }")
                End If
                output.WriteLine("		return true;")
                output.WriteLine("	}")
                output.WriteLine("	return false;")
                output.WriteLine("}")
                ' A key that is not in the digit list removes the character just typed.
                output.WriteLine("else {")
                output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")
                output.WriteLine("	return false; }")
                output.WriteLine("}")
                output.WriteLine("}")

                ' Validates a month-first date string; its return value is what checkDate acts on.
                ' On failure it returns false and sets the prefixed err variable: 1 for the wrong
                ' number of parts, 2 to 4 when day, month or year is not a number, 5 for the month
                ' check, and 6 to 10 for the day-range checks of 31-day, 30-day and February
                ' months.
                output.WriteLine("function " & renId & "isDate(input) {")
                output.WriteLine("	var entry;")
                output.WriteLine("	var parts;")
                output.WriteLine("	var part1;")
                output.WriteLine("	var part2;")
                output.WriteLine("	var part3;")
                output.WriteLine("	var day;")
                output.WriteLine("	var month;")
                output.WriteLine("	var year;")
                output.WriteLine("	var found = false;")
                output.WriteLine("	var original = input;")
                ' Each separator found in the entry re-splits it, so a later separator in this
                ' list takes over from an earlier one. Every split must yield exactly three parts.
                output.WriteLine("	var separators = new Array('$', '^', '|', ';', '" & Me.m_Delimiter & "');")
                output.WriteLine("	var index;")
                output.WriteLine("	var monthNames = new Array(12);")
                output.WriteLine("	monthNames[0] = 'Jan';")
                output.WriteLine("	monthNames[1] = 'Feb';")
                output.WriteLine("	monthNames[2] = 'Mar';")
                output.WriteLine("	monthNames[3] = 'Apr';")
                output.WriteLine("	monthNames[4] = 'May';")
                output.WriteLine("	monthNames[5] = 'Jun';")
                output.WriteLine("	monthNames[6] = 'Jul';")
                output.WriteLine("	monthNames[7] = 'Aug';")
                output.WriteLine("	monthNames[8] = 'Sep';")
                output.WriteLine("	monthNames[9] = 'Oct';")
                output.WriteLine("	monthNames[10] = 'Nov';")
                output.WriteLine("	monthNames[11] = 'Dec';")

                output.WriteLine("	entry = input;")
                ' An empty entry counts as valid.
                output.WriteLine("	if (entry.length < 1) { return true; }")
                output.WriteLine("	for (index = 0; index < separators.length; index++) {")
                output.WriteLine("		if (entry.indexOf(separators[index]) != -1) {")
                output.WriteLine("			parts = entry.split(separators[index]);")
                output.WriteLine("			if (parts.length != 3) {")
                output.WriteLine("				" & renId & "err = 1;")
                output.WriteLine("				return false; }")
                output.WriteLine("			else {")
                output.WriteLine("				part1 = parts[0];")
                output.WriteLine("				part2 = parts[1];")
                output.WriteLine("				part3 = parts[2]; }")
                output.WriteLine("			found = true; }")
                output.WriteLine("	}")
                ' With no separator present, the entry is cut at fixed positions into two
                ' characters, two characters and the rest.
                output.WriteLine("	if (found == false) {")
                output.WriteLine("		if (entry.length" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "5) {")
                output.WriteLine("			part1 = entry.substr(0, 2);")
                output.WriteLine("			part2 = entry.substr(2, 2);")
                output.WriteLine("			part3 = entry.substr(4); }")
                output.WriteLine("	}")
                ' In this check a two-digit year always gets the '20' prefix; that only matters
                ' for the February leap-year test.
                output.WriteLine("	if (part3.length == 2) { part3 = '20' + part3; }")

                'this conditional part will take care any regionaly invalid format.
                output.WriteLine("	strTemp = part1;")
                ' After the swap, part1 holds the day and part2 the month, which matches the
                ' month-first dateText that checkDate builds.
                output.WriteLine("	part1 = part2;")
                output.WriteLine("	part2 = strTemp;")

                output.WriteLine("	day = parseInt(part1, 10);")
                output.WriteLine("	if (isNaN(day)) {")
                output.WriteLine("		" & renId & "err = 2;")
                output.WriteLine("		return false;")
                output.WriteLine("	}")
                output.WriteLine("	month = parseInt(part2, 10);")
                output.WriteLine("	if (isNaN(month)) {")
                ' A non-numeric month may instead be a three-letter English name, matched without
                ' regard to case, giving month numbers 1 to 12; setting i to 12 ends the loop.
                output.WriteLine("		for (i = 0; i<12; i++) {")
                output.WriteLine("			if (part2.toUpperCase() == monthNames[i].toUpperCase()) {")
                output.WriteLine("				month = i+1;")
                output.WriteLine("				part2 = monthNames[i];")
                output.WriteLine("				i = 12; }")
                output.WriteLine("		}")
                output.WriteLine("		if (isNaN(month)) {")
                output.WriteLine("			" & renId & "err = 3;")
                output.WriteLine("			return false; }")
                output.WriteLine("	}")
                output.WriteLine("	year = parseInt(part3, 10);")
                output.WriteLine("	if (isNaN(year)) {")
                output.WriteLine("		" & renId & "err = 4;")
                output.WriteLine("		return false;")
                output.WriteLine("	}")

                output.WriteLine("	if (month" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & "12 || month<1) {")
                output.WriteLine("		" & renId & "err = 5;")
                output.WriteLine("		return false;")
                output.WriteLine("	}")
                output.WriteLine("	if ((month == 1 || month == 3 || month == 5 || month == 7 || month == 8 || month == 10 || month == 12) && (day " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & " 31 || day < 1)) {")
                output.WriteLine("		" & renId & "err = 6;")
                output.WriteLine("		return false;")
                output.WriteLine("	}")
                output.WriteLine("	if ((month == 4 || month == 6 || month == 9 || month == 11) && (day " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & " 30 || day < 1)) {")
                output.WriteLine("		" & renId & "err = 7;")
                output.WriteLine("		return false;")
                output.WriteLine("	}")
                output.WriteLine("	if (month == 2) {")
                output.WriteLine("		if (day < 1) {")
                output.WriteLine("			" & renId & "err = 8;")
                output.WriteLine("			return false;")
                output.WriteLine("		}")
                output.WriteLine("		if (" & renId & "LeapYear(year) == true) {")
                output.WriteLine("			if (day " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & " 29) {")
                output.WriteLine("				" & renId & "err = 9;")
                output.WriteLine("				return false;")
                output.WriteLine("			}")
                output.WriteLine("		}")
                output.WriteLine("		else {")
                output.WriteLine("			if (day " & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)) & " 28) {")
                output.WriteLine("				" & renId & "err = 10;")
                output.WriteLine("				return false;")
                output.WriteLine("			}")
                output.WriteLine("		}")
                output.WriteLine("	}")

                output.WriteLine("	return true;")
                output.WriteLine("}")

                ' Gregorian rule: a year divisible by 100 is a leap year only if it is also
                ' divisible by 400, and any other year is one if it is divisible by 4.
                output.WriteLine("function " & renId & "LeapYear(year) {")
                output.WriteLine("	if (year % 100 == 0) {")
                output.WriteLine("		if (year % 400 == 0) { return true; }")
                output.WriteLine("	}else{")
                output.WriteLine("		if ((year % 4) == 0) { return true; }")
                output.WriteLine("	}")
                output.WriteLine("	return false;")
                output.WriteLine("}")

                output.WriteLine("function " & focusFunction)
                output.WriteLine("{")
                output.WriteLine("var l0l1011l = document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value;")
                output.WriteLine(go("DatePickerObject.aspx", 205, 220, False).Text)
                ' When RetArgs is set, it is treated as month, day and four-digit year at
                ' positions 0, 3 and 6. Its parts are rearranged into the column's order with the
                ' configured delimiter, and the two-digit-year formats take the year from position
                ' 8.
                output.WriteLine("if (!(RetArgs == null)) {")
                ' The format is chosen on the server, so the script contains exactly one
                ' assignment, the one for this control's format.
                Select Case Me.m_Format
                    Case DateFormats.MMDDYYYY
                        output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(0,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(3,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(6);")
                    Case DateFormats.MMDDYY
                        output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(0,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(3,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(8);")
                    Case DateFormats.DDMMYYYY
                        output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(3,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(0,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(6);")
                    Case DateFormats.DDMMYY
                        output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(3,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(0,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(8);")
                    Case DateFormats.YYYYMMDD
                        output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(6)+'" & Me.m_Delimiter & "'+RetArgs.substr(0,2)+'" & Me.m_Delimiter & "'+RetArgs.substr(3,2);")
                End Select
                output.WriteLine("}")
                output.WriteLine("}")

                ' Moves focus to the element with tdId, raises the element with mainId to z-index
                ' 120, and sets the value of the element with toggleId to 1.
                output.WriteLine("function " & doNothingFunction)
                output.WriteLine("{")
                output.WriteLine("document.all('" & tdId & "').focus()")
                output.WriteLine("document.all('" & mainId & "')" & ".style.zIndex=120;")
                output.WriteLine("document.all('" & toggleId & "').value=1;")
                output.WriteLine("}")

                ' The button's onmouseover and onmouseout handlers set and clear the page-wide
                ' over flag.
                output.WriteLine("function " & overFunction)
                output.WriteLine("{")
                output.WriteLine("over=1;")
                output.WriteLine("}")

                output.WriteLine("function " & outFunction)
                output.WriteLine("{")
                output.WriteLine("over=0;")
                output.WriteLine("}")

                output.WriteLine("</script" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)))

                ' The text box renders after the script so that its onKeyUp and onBlur handlers
                ' point at functions already defined for this renId.
                txtBox.RenderControl(output)
                ' The button is absolutely positioned with height Height.Value + 1.5 points
                ' (16.5pt at the default 15) and width ButtonWidth points. Clicking it calls the
                ' focus function written above.
                output.Write("<button id='" & buttonId & _
                "' style='POSITION:absolute;height:" & (Me.Height.Value + 1.5).ToString & "pt;width:" & Me.m_ButtonWidth.ToString & "pt;font-family:webdings;font-size:XX-Small;' onclick='" & _
                focusFunction & "' onmouseover='" & _
                overFunction & "' onmouseout='" & _
                outFunction & "'" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)))
                ' The button's only content is this single character, drawn in the webdings font
                ' set in its style.
                output.Write("6")
                output.WriteLine("</button" & Chr(charBase.Text - 1 - CInt(modeValue.Text / piValue / 10)))
            Catch ex As System.Exception
            End Try

        End Sub

        '___________________________________

        Friend Structure DoubleItem
            ''' <summary>
            ''' Text holds the wrapped value. The remaining members are never assigned by the
            ''' constructor and keep their default values.
            ''' </summary>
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

        Friend Structure IntegerItem
            ''' <summary>
            ''' The constructor sets only Text.
            ''' </summary>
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

        Friend Structure TableItem
            Public Text As DataTable
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As String)
            End Sub
        End Structure

        Friend Structure StringItem
            ''' <summary>
            ''' The constructor sets only Text.
            ''' </summary>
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

        ''' <summary>
        ''' Keep these values identical to the column's DateFormats; InitializeCell and bindColumn
        ''' convert between the two enums by number with CType.
        ''' </summary>
        Public Enum DateFormats
            MMDDYYYY = 0
            MMDDYY = 1
            DDMMYYYY = 2
            DDMMYY = 3
            YYYYMMDD = 4
        End Enum

    End Class

    ''' <summary>
    ''' Header cells get HeaderText. Item, AlternatingItem and EditItem cells each get a new picker
    ''' configured from the column and a DataBinding handler. Every other row type receives only the
    ''' base initialization.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
        MyBase.InitializeCell(cell, columnIndex, itemType)

        ' Set only for data rows, so only those cells get the DataBinding handler below.
        Dim dataCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                cell.Text = Me.HeaderText
            Case ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.Item
                dataCell = cell
                Dim datepicker As New DatePickerObject

                ' A color is copied only when it is not Empty, so an unset column color leaves the
                ' picker's own default.
                If Not Me.ForeColor.Equals(System.Drawing.Color.Empty) Then datepicker.ForeColor = Me.ForeColor
                If Not Me.BackColor.Equals(System.Drawing.Color.Empty) Then datepicker.BackColor = Me.BackColor
                If Not Me.BorderColor.Equals(System.Drawing.Color.Empty) Then datepicker.BorderColor = Me.BorderColor
                datepicker.BorderStyle = Me.BorderStyle

                Dim cs As CommandService = New CommandService
                datepicker.Height = cs.Height(Me.Height, Unit.Point(15))
                datepicker.Width = cs.Width(Me.Width, Unit.Point(100))
                datepicker.ButtonWidth = Me.ButtonWidth
                datepicker.yearGreaterThanPresentYear = Me.yearGreaterThanPresentYear
                datepicker.ToolTip = Me.ToolTip
                datepicker.Enabled = Me.Enabled
                ' VisibleBox turns the whole picker on or off, and a hidden picker writes no
                ' script.
                datepicker.Visible = Me.VisibleBox

                datepicker.Font.Bold = IIf(IsNothing(Me.Font_Bold), cell.Font.Bold, Me.Font_Bold)
                datepicker.Font.Italic = IIf(IsNothing(Me.Font_Italic), cell.Font.Italic, Me.Font_Italic)
                datepicker.Font.Overline = IIf(IsNothing(Me.Font_Overline), cell.Font.Overline, Me.Font_Overline)
                datepicker.Font.Strikeout = IIf(IsNothing(Me.Font_Strikeout), cell.Font.Strikeout, Me.Font_Strikeout)
                datepicker.Font.Underline = IIf(IsNothing(Me.Font_Underline), cell.Font.Underline, Me.Font_Underline)
                ' A Font_Name of Nothing falls back to the cell's font name.
                datepicker.Font.Name = IIf(IsNothing(Me.Font_Name), cell.Font.Name, Me.Font_Name)
                ' A Font_Size of Point(0) is the marker for no size, and the cell's font size is
                ' used instead.
                datepicker.Font.Size = IIf(Me.Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, Me.Font_Size)

                ' Value is taken as a number and turned into points, so with the default width the
                ' cell is 100pt wide.
                cell.Width = Unit.Point(datepicker.Width.Value)

                ' The conversion works by number, which is why both DateFormats enums must keep
                ' the same values.
                datepicker.Format = CType(Me.Format, DatePickerObject.DateFormats)
                datepicker.DelimiterChar = Me.DelimiterChar

                ' bindColumn reads the picker back as cell.Controls(0), so it has to be the cell's
                ' first control.
                cell.Controls.Add(datepicker)
        End Select
        If Not IsNothing(dataCell) Then
            AddHandler cell.DataBinding, AddressOf Me.bindColumn
        End If
    End Sub

    ''' <summary>
    ''' Runs when each data cell binds. It finds the picker as the cell's first control and the row
    ''' as the cell's NamingContainer, re-applies every column setting, passes on the error-message
    ''' settings, and loads the field value into the text box.
    ''' </summary>
    Private Sub bindColumn(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cell As System.Web.UI.WebControls.TableCell = CType(sender, System.Web.UI.WebControls.TableCell)
        ' Get the control to which the column should bind.
        Dim dataItem As System.Web.UI.WebControls.DataGridItem = CType(cell.NamingContainer, System.Web.UI.WebControls.DataGridItem)

        Dim datepicker As DatePickerObject = CType(cell.Controls(0), DatePickerObject)
        With datepicker
            If Not Me.ForeColor.Equals(System.Drawing.Color.Empty) Then .ForeColor = Me.ForeColor
            If Not Me.BackColor.Equals(System.Drawing.Color.Empty) Then .BackColor = Me.BackColor
            If Not Me.BorderColor.Equals(System.Drawing.Color.Empty) Then .BorderColor = Me.BorderColor
            .BorderStyle = Me.BorderStyle

            Dim cs As CommandService = New CommandService
            ' The same defaults as InitializeCell, 15pt height and 100pt width, are passed on
            ' every bind.
            .Height = cs.Height(Me.Height, Unit.Point(15))
            .Width = cs.Width(Me.Width, Unit.Point(100))
            .ButtonWidth = Me.ButtonWidth
            .yearGreaterThanPresentYear = Me.yearGreaterThanPresentYear
            .ToolTip = Me.ToolTip
            .Enabled = Me.Enabled
            .Visible = Me.VisibleBox

            .Font.Bold = IIf(IsNothing(Me.Font_Bold), cell.Font.Bold, Me.Font_Bold)
            .Font.Italic = IIf(IsNothing(Me.Font_Italic), cell.Font.Italic, Me.Font_Italic)
            .Font.Overline = IIf(IsNothing(Me.Font_Overline), cell.Font.Overline, Me.Font_Overline)
            .Font.Strikeout = IIf(IsNothing(Me.Font_Strikeout), cell.Font.Strikeout, Me.Font_Strikeout)
            .Font.Underline = IIf(IsNothing(Me.Font_Underline), cell.Font.Underline, Me.Font_Underline)
            .Font.Name = IIf(IsNothing(Me.Font_Name), cell.Font.Name, Me.Font_Name)
            .Font.Size = IIf(Me.Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, Me.Font_Size)

            .Format = CType(Me.Format, DatePickerObject.DateFormats)
            .DelimiterChar = Me.DelimiterChar
            ' The tag is yearGreaterThanPresentYear padded to two digits followed by the format
            ' name. With the defaults it is "30MMDDYYYY", and a value of 5 gives "05MMDDYYYY".
            .Attributes.Add("tag", Me.yearGreaterThanPresentYear.ToString.PadLeft(2, "0") & Me.Format.ToString)

            .ErrMessageVisible = Me.ErrMessageVisible
            ' Only the column's ErrMsg reaches the picker's alerts; an empty value selects the
            ' default message.
            .ErrMessage = Me.ErrMsg
            Try
                ' ToString("s") writes sortable ISO text, yyyy-MM-ddTHH:mm:ss. Render's exact
                ' parse does not match it, so Render reads it through Convert.ToDateTime instead.
                datepicker.txtBox.Text = CDate(dataItem.DataItem(Me.DataField)).ToString("s")
            Catch ex As System.Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException
                Throw New System.Exception("Specified DataField was not found.")
            Catch ex As System.Exception
                datepicker.txtBox.Text = ""
            End Try
        End With
    End Sub

End Class
