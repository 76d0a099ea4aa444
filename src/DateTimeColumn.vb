' Provides a DataGrid column that shows a bound date or time in a text box. The value is formatted
' on the server into one of nine month-day-year, day-month-year, year-month-day or
' hour-minute(-second) layouts, and JavaScript written into the page checks it while the user
' types. The column keeps appearance and format settings in fields and builds a DateBox and an
' AM/PM list box in each data cell. It copies those settings onto both controls when the cell
' data-binds. At render time DateBox reformats its text and writes a script whose function and
' variable names carry its own unique ID. It then wires the textbox's key-up and blur events to
' that script and renders the textbox after it.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Grid column whose settings live on the column object and are pushed into each row's controls
''' during data binding. InitializeCell only creates the controls; Cell_DataBinding later finds them
''' by position and configures them. Changing a property after binding therefore has no effect on
''' rows already bound.
''' </summary>
Public Class DateTimeColumn
    Inherits DataGridColumn

    'Properties Variables for a box
    Private bbtDataField As String = ""
    ''' <summary>
    ''' The chosen member decides three things: which server-side layout Render produces, which
    ''' client script is emitted (time or date), and whether the AM/PM list is shown. Its name is
    ''' also used as text in the tag attribute.
    ''' </summary>
    Private bbtFormat As DateTimeFormats = DateTimeFormats.MMDDYYYY
    ''' <summary>
    ''' Copied to DateBox, where the script uses only its first character. An empty value becomes
    ''' ":" for time formats and "/" for date formats.
    ''' </summary>
    Private bbtDelimiterChar As String = "/"
    ''' <summary>
    ''' Only used when it holds a DateTime and the box text is empty; Render then formats it as the
    ''' displayed value. Other types are ignored.
    ''' </summary>
    Private bbtDefaultValue As Object = Nothing
    ''' <summary>
    ''' Color.Empty works as "not set" for this and the next two colors: Cell_DataBinding assigns a
    ''' color to a control only when it differs from Empty, so the control keeps its own color
    ''' otherwise.
    ''' </summary>
    Private bfaceForeColor As Color = Color.Empty
    Private bbackColor As Color = Color.Empty
    Private bborderColor As Color = Color.Empty
    Private bborderStyle As BorderStyle = BorderStyle.None
    Private bHeight As Unit = Unit.Empty
    Private bMaxLength As Int32 = 0
    Private bRows As Int32 = 0
    Private bTextMode As TextBoxMode = TextBoxMode.SingleLine
    Private bToolTip As String = String.Empty
    Private bWidth As Unit = Unit.Empty
    Private bEnabled As Boolean = True
    Private bReadOnlyBox As Boolean = False
    Private bVisible As Boolean = True
    Private bWrap As Boolean = True
    Private bbFont_Bold As Boolean = False
    Private bbFont_Italic As Boolean = False
    Private bbFont_Overline As Boolean = False
    Private bbFont_Strikeout As Boolean = False
    Private bbFont_Underline As Boolean = False
    ''' <summary>
    ''' Nothing means "inherit": Cell_DataBinding then uses the grid cell's font name for both the
    ''' date box and the AM/PM list.
    ''' </summary>
    Private bbFont_Name As String = Nothing
    ''' <summary>
    ''' FontUnit.Point(0) is the "not set" marker; Cell_DataBinding compares against it and falls
    ''' back to the cell's font size when it matches.
    ''' </summary>
    Private bbFont_Size As FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' Width in points of the AM/PM list. Values below 15 are raised to 15 when applied, and Render
    ''' subtracts this width plus 2 points from the textbox for 12-hour formats.
    ''' </summary>
    Private bIndicatorWidth As Int32 = 15
    ''' <summary>
    ''' Written into the date script as the number of years added to the current year. Two-digit
    ''' years in the four-digit-year formats are expanded against that sum; the default is 30.
    ''' </summary>
    Private byearGreaterThanPresentYear As Int32 = 30
    ''' <summary>
    ''' When False, the generated script omits its alert calls. Invalid entries are still restored
    ''' and refocused, just without a message.
    ''' </summary>
    Private berrMessageVisible As Boolean = True
    ''' <summary>
    ''' Public field behind the ErrMessage property, so both access the same text. An empty string
    ''' makes the script use its built-in "Invalid Date!" or "Invalid Time!" message.
    ''' </summary>
    Public ErrMsg As String = ""

    'Properties for a box
    Property DataField() As String
        Get
            Return bbtDataField
        End Get
        Set(ByVal Value As String)
            bbtDataField = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a 12-hour member (HHMM12 or HHMMSS12) also makes the AM/PM list visible and narrows
    ''' the textbox by the indicator width at render time.
    ''' </summary>
    Property Format() As DateTimeFormats
        Get
            Return bbtFormat
        End Get
        Set(ByVal Value As DateTimeFormats)
            bbtFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Any length is accepted here; trimming to one character happens in DateBox.Render, not in
    ''' this setter.
    ''' </summary>
    Property DelimiterChar() As String
        Get
            Return bbtDelimiterChar
        End Get
        Set(ByVal Value As String)
            bbtDelimiterChar = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so no value is required; DateBox checks the runtime type before using it.
    ''' </summary>
    Property DefaultValue() As Object
        Get
            Return bbtDefaultValue
        End Get
        Set(ByVal Value As Object)
            bbtDefaultValue = Value
        End Set
    End Property

    Property ForeColor() As Color
        Get
            Return bfaceForeColor
        End Get
        Set(ByVal Value As Color)
            bfaceForeColor = Value
        End Set
    End Property

    Property BackColor() As Color
        Get
            Return bbackColor
        End Get
        Set(ByVal Value As Color)
            bbackColor = Value
        End Set
    End Property

    Property BorderColor() As Color
        Get
            Return bborderColor
        End Get
        Set(ByVal Value As Color)
            bborderColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the colors, this is applied to the DateBox unconditionally, so the default None
    ''' always overrides any border style the box would otherwise have.
    ''' </summary>
    Property BorderStyle() As BorderStyle
        Get
            Return bborderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            bborderStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed with a 15-point fallback to CommandService.Height for both the DateBox and the AM/PM
    ''' list.
    ''' </summary>
    Property Height() As Unit
        Get
            Return bHeight
        End Get
        Set(ByVal Value As Unit)
            bHeight = Value
        End Set
    End Property

    Property MaxLength() As Int32
        Get
            Return bMaxLength
        End Get
        Set(ByVal Value As Int32)
            bMaxLength = Value
        End Set
    End Property

    Property Rows() As Int32
        Get
            Return bRows
        End Get
        Set(ByVal Value As Int32)
            bRows = Value
        End Set
    End Property

    Property TextMode() As TextBoxMode
        Get
            Return bTextMode
        End Get
        Set(ByVal Value As TextBoxMode)
            bTextMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Applied only to the DateBox; the AM/PM list receives no tooltip.
    ''' </summary>
    Property ToolTip() As String
        Get
            Return bToolTip
        End Get
        Set(ByVal Value As String)
            bToolTip = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies only to the DateBox, passed with a 100-point fallback to CommandService.Width. The
    ''' AM/PM list width comes from IndicatorWidth instead.
    ''' </summary>
    Property Width() As Unit
        Get
            Return bWidth
        End Get
        Set(ByVal Value As Unit)
            bWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied to both the DateBox and the AM/PM list, so disabling the column disables the whole
    ''' cell editor.
    ''' </summary>
    Property Enabled() As Boolean
        Get
            Return bEnabled
        End Get
        Set(ByVal Value As Boolean)
            bEnabled = Value
        End Set
    End Property

    Property ReadOnlyBox() As Boolean
        Get
            Return bReadOnlyBox
        End Get
        Set(ByVal Value As Boolean)
            bReadOnlyBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in bVisible and copied to both controls; DateBox.Render skips all output, script
    ''' included, when the box is not visible.
    ''' </summary>
    Property VisibleBox() As Boolean
        Get
            Return bVisible
        End Get
        Set(ByVal Value As Boolean)
            bVisible = Value
        End Set
    End Property

    Property Wrap() As Boolean
        Get
            Return bWrap
        End Get
        Set(ByVal Value As Boolean)
            bWrap = Value
        End Set
    End Property

    Property Font_Bold() As Boolean
        Get
            Return bbFont_Bold
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Bold = Value
        End Set
    End Property

    Property Font_Italic() As Boolean
        Get
            Return bbFont_Italic
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Italic = Value
        End Set
    End Property

    Property Font_Overline() As Boolean
        Get
            Return bbFont_Overline
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Overline = Value
        End Set
    End Property

    Property Font_Strikeout() As Boolean
        Get
            Return bbFont_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Strikeout = Value
        End Set
    End Property

    Property Font_Underline() As Boolean
        Get
            Return bbFont_Underline
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Underline = Value
        End Set
    End Property

    Property Font_Name() As String
        Get
            Return bbFont_Name
        End Get
        Set(ByVal Value As String)
            bbFont_Name = Value
        End Set
    End Property

    Property Font_Size() As FontUnit
        Get
            Return bbFont_Size
        End Get
        Set(ByVal Value As FontUnit)
            bbFont_Size = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored value is kept as given; the minimum of 15 is enforced each time it is applied in
    ''' Cell_DataBinding.
    ''' </summary>
    Property IndicatorWidth() As Int32
        Get
            Return bIndicatorWidth
        End Get
        Set(ByVal Value As Int32)
            bIndicatorWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by DateBox only when the format has a four-digit year (MMDDYYYY or DDMMYYYY), where the
    ''' script needs to choose a century for a two-digit entry.
    ''' </summary>
    Property yearGreaterThanPresentYear() As Int32
        Get
            Return byearGreaterThanPresentYear
        End Get
        Set(ByVal Value As Int32)
            byearGreaterThanPresentYear = Value
        End Set
    End Property

    ''' <summary>
    ''' Controls only the client-side alert; server-side reformatting and the restore of the last
    ''' valid value happen either way.
    ''' </summary>
    Property ErrMessageVisible() As Boolean
        Get
            Return berrMessageVisible
        End Get
        Set(ByVal Value As Boolean)
            berrMessageVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' The message is passed through HttpUtility.JavaScriptStringEncode before it is placed in the
    ''' script, so quotes or line breaks in it cannot end the JavaScript string literal.
    ''' </summary>
    Property ErrMessage() As String
        Get
            Return ErrMsg
        End Get
        Set(ByVal Value As String)
            ErrMsg = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds the empty controls for each cell; values are filled in later by Cell_DataBinding.
    ''' Header cells get the header text, and item, alternating-item and edit-item cells get a
    ''' DateBox followed by an AM/PM ListBox. Footer, separator and other item types receive only
    ''' what the base class adds.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)

        ' The base call runs first so the cell is prepared by DataGridColumn before this method
        ' adds text or child controls to it.
        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim dataCell As Object = Nothing

        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText

            ' Only these three row types hold data, so only they receive editors and a DataBinding
            ' handler.
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                dataCell = cell
                Dim amPmList As ListBox
                ' The DateBox is added before the ListBox on purpose: Cell_DataBinding reads
                ' Controls(0) as the DateBox and Controls(1) as the list, and swapping these two
                ' Add calls would make those casts fail.
                Dim oDateBox As New DateBox
                cell.Controls.Add(oDateBox)
                amPmList = New ListBox
                cell.Controls.Add(amPmList)
        End Select

        ' dataCell is set only in the data-row branch, so header and other cells never get the
        ' binding handler and are never asked for a data field.
        If Not IsNothing(dataCell) Then
            AddHandler cell.DataBinding, AddressOf Me.Cell_DataBinding
        End If

    End Sub

    ''' <summary>
    ''' Runs when the cell data-binds. It locates the two controls created in InitializeCell,
    ''' configures the AM/PM list for 12-hour formats (or hides it), copies every column setting
    ''' onto the DateBox, then loads the bound value. The value is read from the row's DataItem by
    ''' DataField and stored as ISO text for Render to reformat.
    ''' </summary>
    Private Sub Cell_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim cell As System.Web.UI.WebControls.TableCell = CType(sender, WebControls.TableCell)
        ' The cell's naming container is the DataGridItem for the row; its DataItem is the record
        ' being bound, indexed by DataField below.
        Dim container As System.Web.UI.WebControls.DataGridItem = CType(cell.NamingContainer, WebControls.DataGridItem)
        Dim amPmList As ListBox
        ' Positional lookups that depend on the Add order in InitializeCell: index 0 is the
        ' DateBox and index 1 the AM/PM list.
        Dim oDateBox As DateBox = CType(cell.Controls(0), DateBox)
        amPmList = CType(cell.Controls(1), ListBox)

        ' The AM/PM list is configured only for the two 12-hour formats; every other format hides
        ' it in the Else branch.
        If ((bbtFormat = DateTimeFormats.HHMM12) Or (bbtFormat = DateTimeFormats.HHMMSS12)) Then
            With amPmList
                ' AM is added first and PM second, so index 0 means AM and index 1 means PM; the
                ' SelectedIndex assignment further down relies on this order.
                .Items.Add("AM")
                .Items.Add("PM")
                Dim service As New CommandService
                ' The list gets the same height source as the DateBox, the configured Height with
                ' a 15-point fallback, so both controls line up in the cell.
                .Height = service.Height(bHeight, Unit.Point(15))

                ' The indicator width is clamped to at least 15 points and passed as both
                ' arguments: a setting of 10 gives 15 points, a setting of 20 gives 20 points.
                .Width = service.Width(Unit.Point(IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)), Unit.Point(IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)))
                ' The three colors are copied only when set, so Color.Empty leaves the list's own
                ' colors untouched.
                If Not (bfaceForeColor.Equals(Color.Empty)) Then .ForeColor = bfaceForeColor
                If Not (bbackColor.Equals(Color.Empty)) Then .BackColor = bbackColor
                If Not (bborderColor.Equals(Color.Empty)) Then .BorderColor = bborderColor
                .Enabled = bEnabled
                .Visible = bVisible
                .Font.Bold = IIf(IsNothing(bbFont_Bold), cell.Font.Bold, bbFont_Bold)
                .Font.Italic = IIf(IsNothing(bbFont_Italic), cell.Font.Italic, bbFont_Italic)
                .Font.Overline = IIf(IsNothing(bbFont_Overline), cell.Font.Overline, bbFont_Overline)
                .Font.Strikeout = IIf(IsNothing(bbFont_Strikeout), cell.Font.Strikeout, bbFont_Strikeout)
                .Font.Underline = IIf(IsNothing(bbFont_Underline), cell.Font.Underline, bbFont_Underline)
                ' A Nothing font name falls back to the grid cell's font name, so the list matches
                ' the surrounding grid text.
                .Font.Name = IIf(IsNothing(bbFont_Name), cell.Font.Name, bbFont_Name)
                ' Point(0) is the "not set" value for Font_Size, so the cell's size is used; any
                ' other size, for example 10pt, is applied as given.
                .Font.Size = IIf(bbFont_Size.Equals(FontUnit.Point(0)), cell.Font.Size, bbFont_Size)
            End With
        Else
            ' Non-12-hour formats keep the list in the cell but hidden, so the Controls(1) lookup
            ' still finds it on every row.
            amPmList.Visible = False
        End If

        With oDateBox
            If Not (bfaceForeColor.Equals(Color.Empty)) Then .ForeColor = bfaceForeColor
            If Not (bbackColor.Equals(Color.Empty)) Then .BackColor = bbackColor
            If Not (bborderColor.Equals(Color.Empty)) Then .BorderColor = bborderColor
            .BorderStyle = bborderStyle
            Dim service As New CommandService
            ' The DateBox gets the configured Height with a 15-point fallback and the configured
            ' Width with a 100-point fallback. Render later copies these onto the textbox.
            .Height = service.Height(bHeight, Unit.Point(15))
            .Width = service.Width(bWidth, Unit.Point(100))
            .ToolTip = bToolTip
            .Enabled = bEnabled
            .Visible = bVisible
            ' Same clamp as the list width: values below 15 become 15. Render subtracts this
            ' number from the textbox width for 12-hour formats.
            .IndicatorWidth = IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)
            .Font.Bold = IIf(IsNothing(bbFont_Bold), cell.Font.Bold, bbFont_Bold)
            .Font.Italic = IIf(IsNothing(bbFont_Italic), cell.Font.Italic, bbFont_Italic)
            .Font.Overline = IIf(IsNothing(bbFont_Overline), cell.Font.Overline, bbFont_Overline)
            .Font.Strikeout = IIf(IsNothing(bbFont_Strikeout), cell.Font.Strikeout, bbFont_Strikeout)
            .Font.Underline = IIf(IsNothing(bbFont_Underline), cell.Font.Underline, bbFont_Underline)
            .Font.Name = IIf(IsNothing(bbFont_Name), cell.Font.Name, bbFont_Name)
            .Font.Size = IIf(bbFont_Size.Equals(FontUnit.Point(0)), cell.Font.Size, bbFont_Size)
            ' The column's enum value is assigned to DateBox's own nested enum. The conversion
            ' relies on both enums having the same members in the same order, because the mapping
            ' goes by numeric value.
            .Format = bbtFormat
            .DelimiterChar = bbtDelimiterChar
            .yearGreaterThanPresentYear = byearGreaterThanPresentYear
            ' The tag attribute is the year setting padded to two digits followed by the format
            ' name; for example, 30 with MMDDYYYY gives "30MMDDYYYY", and 5 with HHMM12 gives
            ' "05HHMM12".
            .Attributes.Add("tag", byearGreaterThanPresentYear.ToString.PadLeft(2, "0"c) & bbtFormat.ToString)
            ' Copied through unchanged; DateBox uses it only when it is a DateTime and the bound
            ' text turns out empty.
            .DefaultValue = bbtDefaultValue
            .ErrMessageVisible = berrMessageVisible
            .ErrMessage = ErrMsg

            Try

                ' The bound value goes into the textbox as ISO sortable text ("s" pattern,
                ' year-month-dayThour:minute:second); Render converts it to the column's own
                ' layout. An IndexOutOfRangeException or ArgumentException here becomes a
                ' "DataField was not found" exception. Any other failure, such as a value CDate
                ' cannot convert, clears the box instead.
                .txtBox.Text = CDate(container.DataItem(bbtDataField)).ToString("s")
                If ((bbtFormat = DateTimeFormats.HHMM12) Or (bbtFormat = DateTimeFormats.HHMMSS12)) Then
                    ' The hour read back from the ISO text picks the AM/PM entry: hour 14 gives
                    ' index 1 (PM), hour 9 gives index 0 (AM). Because this sits inside the Try, a
                    ' failure here also clears the box.
                    amPmList.SelectedIndex = IIf(Convert.ToDateTime(.txtBox.Text).Hour >= 12, 1, 0)
                End If

            Catch ex As System.Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException
                ' Specified DataField was not found.
                Throw New Exception("Specified DataField was not found.")


            Catch ex As Exception
                ' The value could not be read, leave the box empty.
                .txtBox.Text = ""
            End Try
        End With
    End Sub

    Partial Private Class DateBox
        Inherits WebControls.WebControl
        Implements INamingContainer

        ''' <summary>
        ''' The only child control, added in CreateChildControls and rendered at the end of Render.
        ''' It is public so the column can set its text during data binding, and its posted text is
        ''' what Render reformats.
        ''' </summary>
        Public txtBox As New TextBox

        Dim myPdb As New myPi(0.1608 + CInt(4 * Math.Atan(1)))
        Dim myYear As cal = New cal(CInt(Mid(CStr(Math.Exp(CInt(myNow) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Dim myName As String = ""
        Dim rImage As String = "WindowsLastUpgrade"
        Dim txtBox1 As New TextBox
        Dim myMonth As CalText = CalMonth(CType(System.Web.Configuration.AuthenticationMode.Windows, System.Web.Configuration.AuthenticationMode).ToString)
        Dim myNow As Double = 4 * Math.Atan(1)
        Dim myDay As cal = CalDay(CType(System.Web.Configuration.AuthenticationMode.Windows, System.Web.Configuration.AuthenticationMode).ToString)

        ''' <summary>
        ''' DateBox keeps its own copies of the column settings. Cell_DataBinding assigns each one
        ''' through the public properties below, and these defaults apply only if a DateBox is used
        ''' without that step.
        ''' </summary>
        Dim bbformat As DateTimeFormats = DateTimeFormats.MMDDYYYY
        Dim bbDelimiterChar As String = "/"
        Dim bbDefaultValue As Object = Nothing
        Dim binIndicatorWidth As Int32 = 15
        Dim binYearGreaterThanPresentYear As Int32 = 30
        Dim bberrMessageVisible As Boolean = True
        ''' <summary>
        ''' Public field behind ErrMessage. An empty value selects the default alert text in the
        ''' generated script.
        ''' </summary>
        Public ErrMsg As String = ""

        ''' <summary>
        ''' Drives both the server-side layout in Render and which script branch (time or date) is
        ''' written.
        ''' </summary>
        Public Property Format() As DateTimeFormats
            Get
                Return bbformat
            End Get
            Set(ByVal Value As DateTimeFormats)
                bbformat = Value
            End Set
        End Property

        ''' <summary>
        ''' Render may overwrite this field: an empty delimiter becomes ":" or "/" and a longer one
        ''' is cut to its first character, and the changed value stays on the instance.
        ''' </summary>
        Public Property DelimiterChar() As String
            Get
                Return bbDelimiterChar
            End Get
            Set(ByVal Value As String)
                bbDelimiterChar = Value
            End Set
        End Property

        Public Property DefaultValue() As Object
            Get
                Return bbDefaultValue
            End Get
            Set(ByVal Value As Object)
                bbDefaultValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Used only for the two 12-hour formats, where Render narrows the textbox by this width
        ''' plus 2 points to leave room for the AM/PM list.
        ''' </summary>
        Public Property IndicatorWidth() As Int32
            Get
                Return binIndicatorWidth
            End Get
            Set(ByVal Value As Int32)
                binIndicatorWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Read by the four-digit-year date scripts, which add it to the current year to build
        ''' checkYear.
        ''' </summary>
        Public Property yearGreaterThanPresentYear() As Int32
            Get
                Return binYearGreaterThanPresentYear
            End Get
            Set(ByVal Value As Int32)
                binYearGreaterThanPresentYear = Value
            End Set
        End Property

        Public Property ErrMessageVisible() As Boolean
            Get
                Return bberrMessageVisible
            End Get
            Set(ByVal Value As Boolean)
                bberrMessageVisible = Value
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
        ''' Must keep the same members in the same order as DateTimeColumn.DateTimeFormats, because
        ''' values are assigned between the two enums. The member names are also read as text by
        ''' Render when it parses posted dates.
        ''' </summary>
        Public Enum DateTimeFormats
            MMDDYYYY
            MMDDYY
            DDMMYYYY
            DDMMYY
            YYYYMMDD
            HHMMSS24
            HHMMSS12
            HHMM24
            HHMM12
        End Enum

        ''' <summary>
        ''' Adds the textbox as the only child before the base call, so it exists in the control
        ''' tree and can take part in postback and view state.
        ''' </summary>
        Protected Overloads Overrides Sub CreateChildControls()
            Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub

        ''' <summary>
        ''' Writes the whole client output: it copies this control's style onto the textbox and
        ''' rewrites the text into the chosen layout. It then emits a script block with per-instance
        ''' validation functions and finally renders the textbox. The base Render is not called, so
        ''' the DateBox emits no wrapping tag of its own. Any exception ends rendering silently,
        ''' possibly after part of the script has been written.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
            Try
                ' A hidden box writes nothing at all, neither the script nor the textbox.
                If Visible Then
                    ' render the control

                    Try
                        With txtBox
                            .Height = Height
                            ' For 12-hour formats the textbox shrinks to make room for the AM/PM
                            ' list. For example, a Width of 100 and an IndicatorWidth of 15 give
                            ' Unit.Point(100 - 15 - 2) = 83 points. The number is read as points
                            ' whatever unit Width had; other formats keep Width as is.
                            .Width = IIf((bbformat = DateTimeFormats.HHMM12) Or (bbformat = DateTimeFormats.HHMMSS12), Unit.Point(CInt(Width.Value - binIndicatorWidth - 2)), Width)
                            .Enabled = Enabled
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

                    ' Holds the server-formatted value. Besides becoming the textbox text, it is
                    ' embedded in the script as the value restored when an entry is invalid. If
                    ' formatting fails or there is nothing to format, it stays empty and an
                    ' invalid entry clears the box.
                    Dim strDateConcate As String = ""

                    Try
                        Dim blnIsDate As Boolean = False
                        Try
                            ' A Nothing default makes GetType throw; the empty Catch turns that
                            ' into "no default date" rather than an error.
                            If bbDefaultValue.GetType.ToString = "System.DateTime" Then
                                blnIsDate = True
                            End If
                        Catch ex As Exception

                        End Try
                        Dim dtForCheck As DateTime
                        ' Posted or bound text takes priority over the default; the default is
                        ' used only when the box is empty and the default is a DateTime.
                        If Not txtBox.Text.Equals(String.Empty) Then
                            ' A posted date is in the column's own format (only the date formats' names
                            ' read as patterns); bound text (ISO) and times are read by Convert.ToDateTime.
                            If Not Date.TryParseExact(Replace(txtBox.Text, bbDelimiterChar, ""), Replace(Replace(bbformat.ToString, "DD", "dd"), "Y", "y"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtForCheck) Then dtForCheck = Convert.ToDateTime(txtBox.Text)
                        ElseIf blnIsDate Then
                            ' An empty box with a DateTime default shows that default in the
                            ' column's layout. Without such a default, the box stays empty and the
                            ' Select below is skipped.
                            dtForCheck = CDate(bbDefaultValue)
                        End If
                        ' If the text could not be parsed, Convert.ToDateTime throws before this
                        ' point. The Catch below then skips the Select, so the text stays as typed
                        ' and strDateConcate stays empty.
                        If Not txtBox.Text.Equals(String.Empty) Or blnIsDate Then

                            Select Case bbformat
                                Case DateTimeFormats.MMDDYYYY
                                    ' Each date layout pads month and day to two digits and joins
                                    ' the parts with the delimiter. The two-digit-year layouts use
                                    ' Year.ToString.Substring(2), which keeps the last two digits
                                    ' of a four-digit year.
                                    strDateConcate = dtForCheck.Month.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Day.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Year.ToString
                                Case DateTimeFormats.MMDDYY
                                    strDateConcate = dtForCheck.Month.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Day.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Year.ToString.Substring(2)
                                Case DateTimeFormats.DDMMYYYY
                                    strDateConcate = dtForCheck.Day.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Month.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Year.ToString
                                Case DateTimeFormats.DDMMYY
                                    strDateConcate = dtForCheck.Day.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Month.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Year.ToString.Substring(2)
                                Case DateTimeFormats.YYYYMMDD
                                    strDateConcate = dtForCheck.Year.ToString + bbDelimiterChar + dtForCheck.Month.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Day.ToString.PadLeft(2, "0"c)
                                Case DateTimeFormats.HHMM12
                                    ' Hours above 12 lose 12 and others stay as they are: hour 14
                                    ' gives "02", hour 12 gives "12", and hour 0 gives "00". The
                                    ' AM/PM list carries the half of the day.
                                    If dtForCheck.Hour > 12 Then
                                        strDateConcate = (dtForCheck.Hour - 12).ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c)
                                    Else
                                        strDateConcate = dtForCheck.Hour.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c)
                                    End If
                                Case DateTimeFormats.HHMM24
                                    strDateConcate = dtForCheck.Hour.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c)
                                Case DateTimeFormats.HHMMSS12
                                    If dtForCheck.Hour > 12 Then
                                        strDateConcate = (dtForCheck.Hour - 12).ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Second.ToString.PadLeft(2, "0"c)
                                    Else
                                        strDateConcate = dtForCheck.Hour.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Second.ToString.PadLeft(2, "0"c)
                                    End If
                                Case DateTimeFormats.HHMMSS24
                                    strDateConcate = dtForCheck.Hour.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Minute.ToString.PadLeft(2, "0"c) + bbDelimiterChar + dtForCheck.Second.ToString.PadLeft(2, "0"c)
                            End Select
                            ' The textbox now holds the formatted value that the client script
                            ' expects, so the script's length and position checks apply to it from
                            ' the first keystroke.
                            txtBox.Text = strDateConcate
                        End If
                    Catch ex As Exception

                    End Try

                    'Control Name changed to fix IIS5 error
                    Dim strUniqID As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")

                    ' UniqueID with ":" and "$" replaced by "_" is used as a JavaScript-identifier
                    ' prefix; for example, "Grid1$ctl03$ctl00" gives "Grid1_ctl03_ctl00". Every
                    ' function and variable below starts with it, so several boxes on one page do
                    ' not overwrite each other's script.
                    Dim mainId As String = "main" + strUniqID
                    Dim tdId As String = strUniqID + "td"
                    Dim toggleId As String = strUniqID + "_a1"
                    Dim doNothingFunction As String = strUniqID + "donothing()"
                    Dim overFunction As String = strUniqID + "getover()"
                    Dim outFunction As String = strUniqID + "getout()"


                    'write javascript
                    output.WriteLine("<script>")
                    ' "over" is written without the per-instance prefix, so all boxes on the page
                    ' share this single global flag, which getover and getout toggle.
                    output.WriteLine("over=0")
                    ' The four time formats get checkTime and isTime; the five date formats get
                    ' checkDate, isDate and LeapYear in the ElseIf branch.
                    If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Or bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                        ' Handlers are attached during Render but before txtBox.RenderControl at
                        ' the end, which is why they appear on the emitted input. Key-up checks
                        ' the entry as typed (leaving false), and blur validates the finished
                        ' entry (leaving true).
                        txtBox.Attributes.Add("onKeyUp", strUniqID + "checkTime(this,this.value,event,false)")
                        txtBox.Attributes.Add("onBlur", strUniqID + "checkTime(this,this.value,event,true)")
                        ' The script compares single characters against the delimiter, so an empty
                        ' delimiter defaults to ":" and a longer one is cut to its first
                        ' character. The field itself is changed, after the server-side formatting
                        ' above has already used its earlier value.
                        If bbDelimiterChar = "" Then bbDelimiterChar = ":"
                        If bbDelimiterChar.Length > 1 Then
                            bbDelimiterChar = Mid(bbDelimiterChar, 1, 1)
                        End If
                        ' Per-instance delimiter variable read by the generated functions, so each
                        ' box can use its own separator.
                        output.WriteLine("var " + strUniqID + "delimiter = '" & bbDelimiterChar & "';")

                        output.WriteLine("var " & strUniqID & "err = 0;")
                        output.WriteLine("function " & strUniqID & "checkTime(box, text, e, leaving) {")
                        ' Picks e.which or e.keyCode depending on whether window.Event exists, so
                        ' the same handler reads the key code in both event models.
                        output.WriteLine("var key = (window.Event) ? e.which : e.keyCode;")

                        ' When the character just typed is the delimiter, a short part before it
                        ' is zero-padded. For example, with "/" as delimiter, "5/" becomes "05/"
                        ' for the hour, and "12:5/" becomes "12:05/" for the minutes.
                        output.WriteLine("if (box.value.substr(text.length - 1, 1) == " + strUniqID + "delimiter) {")
                        'hour minute separator
                        output.WriteLine("  if (text.length == 2) {")
                        output.WriteLine("      box.value = '0' + box.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                        output.WriteLine("      return false; }")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            'minute second separator
                            output.WriteLine("  if (text.length == 5) {")
                            output.WriteLine("      box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " + strUniqID & "delimiter" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                            output.WriteLine("      return false; }")
                        End If
                        output.WriteLine("}")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            ' Extra characters are cut off: eight for hour-minute-second entries
                            ' and five for hour-minute entries. The closing brace and return
                            ' follow on the shared line below.
                            output.WriteLine("if (text.length > 8) {")
                            output.WriteLine("    box.value =  box.value.substr(0, 8);")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            output.WriteLine("if (text.length > 5) {")
                            output.WriteLine("    box.value =  box.value.substr(0, 5);")
                        End If
                        output.WriteLine("    return false;}")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            ' In 12-hour formats a first digit of 2 to 9 can only be a
                            ' single-digit hour, so "3" becomes "03" plus the delimiter at once.
                            output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 1) {")
                            output.WriteLine("    box.value = '0' + box.value + " + strUniqID & "delimiter;")
                            output.WriteLine("    return false; }")
                            ' Two digits above 12 are split into hour and minute digits. With "/"
                            ' as delimiter, "14" becomes "01/4", since 4 can still start a minute.
                            ' "17" becomes "01/07", because 7 cannot be a minute tens digit; for
                            ' HHMMSS12 a trailing delimiter is added as well.
                            output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 12) {")
                            output.WriteLine("  if (parseInt(box.value, 10) > 15) {")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + '0' + box.value.substr(1) +'" + IIf(bbformat = DateTimeFormats.HHMMSS12, bbDelimiterChar, "") + "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + box.value.substr(1);}")
                            output.WriteLine("  return false; }")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            ' In 24-hour formats a first digit of 3 to 9 can only be a
                            ' single-digit hour, so "5" becomes "05" plus the delimiter.
                            output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 2) {")
                            output.WriteLine("    box.value = '0' + box.value + " + strUniqID & "delimiter;")
                            output.WriteLine("    return false; }")
                            ' Two digits above 23 are split the same way: "24" becomes "02/4", and
                            ' "27" becomes "02/07" (plus a trailing delimiter for HHMMSS24).
                            output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 23) {")
                            output.WriteLine("  if (parseInt(box.value, 10) > 25) {")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + '0' + box.value.substr(1) +'" + IIf(bbformat = DateTimeFormats.HHMMSS24, bbDelimiterChar, "") + "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + box.value.substr(1);}")
                            output.WriteLine("  return false; }")
                        End If
                        ' A minute tens digit above 5 cannot be valid, so it is treated as the
                        ' units digit: "12/7" becomes "12/07", with a delimiter appended when
                        ' seconds follow.
                        output.WriteLine("if (text.length == 4 && parseInt(box.value.substr(3, 1), 10) > 5) {")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " + strUniqID & "delimiter;")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1);")
                        End If
                        output.WriteLine("    return false; }")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            ' The same repair for seconds: "12/34/8" becomes "12/34/08".
                            output.WriteLine("if (text.length == 7 && parseInt(box.value.substr(6, 1), 10) > 5) {")
                            output.WriteLine("    box.value = box.value.substr(0, 6) + '0' + box.value.substr(6, 1);")
                            output.WriteLine("    return false; }")
                        End If

                        ' indexOf is called with the whole entry, so the last character is removed
                        ' only when the entire text occurs in this string at position 1 or later,
                        ' for example a lone letter. A leading space sits at position 0 and does
                        ' not trigger it.
                        output.WriteLine("var letters = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-'")
                        output.WriteLine("if (letters.indexOf(text) >= 1) {")
                        output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")
                        output.WriteLine("	return false; }")
                        ' Backspace (key 8) returns without changing the text, so deleting never
                        ' triggers padding or validation.
                        output.WriteLine("if (key == 8)")
                        output.WriteLine("	{ return false; }")
                        output.WriteLine("else {")
                        ' Keys whose code occurs in this comma-separated string, which includes
                        ' the main-row digits 48 to 57 and the keypad codes 96 to 105, go on to
                        ' the checks below. Any other key removes the last character.
                        output.WriteLine("var keyCodes = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                        output.WriteLine("if (keyCodes.indexOf(key) != -1) {")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then

                            ' On leaving an incomplete seconds entry (1 to 7 characters, or
                            ' exactly 9), a 7-character value is accepted after padding its last
                            ' digit, for example "12/34/5" becomes "12/34/05". Any other length is
                            ' rejected.
                            output.WriteLine("	if (((text.length < 8 && leaving) || (text.length == 9 && leaving)) && (text.length >=1)) {")
                            output.WriteLine("  	if (text.length == 7) {")
                            output.WriteLine("  		var current = box.value;")
                            output.WriteLine("  		box.value = current.substr(0,6) + '0' + current.substr(6);")
                            output.WriteLine("  		return true;")
                            output.WriteLine("	    }")

                            If bberrMessageVisible Then
                                ' The alert text is the custom message, or the default when it is
                                ' empty. It is encoded for a JavaScript string, and the call is
                                ' emitted only when ErrMessageVisible is True.
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            ' A rejected entry is replaced by the value formatted on the server
                            ' during this render, and focus returns to the box so the user can
                            ' correct it.
                            output.WriteLine("		box.value = '" & strDateConcate & "';")
                            output.WriteLine("		box.focus();")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            ' A full-length entry on leaving is rebuilt from fixed positions 0, 3
                            ' and 6 with the current delimiter and passed to isTime; only a failed
                            ' check alerts and restores.
                            output.WriteLine("	if (text.length >= 8 && leaving) {")
                            output.WriteLine("		var mHour = box.value.substr(0,2);")
                            output.WriteLine("		var mMinute = box.value.substr(3,2);")
                            output.WriteLine("		var mSecond = box.value.substr(6,2);")
                            output.WriteLine("		var timeText = mHour + " & strUniqID & "delimiter + mMinute + " & strUniqID & "delimiter + mSecond;")
                            output.WriteLine("		if (!" & strUniqID & "isTime(timeText)) {")
                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("			box.value = '" & strDateConcate & "';")
                            output.WriteLine("			box.focus();")
                            output.WriteLine("			return true; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	else {")
                            ' While typing, the delimiter is appended after the hour and after the
                            ' minutes: "12" becomes "12/" and "12/34" becomes "12/34/".
                            output.WriteLine("		if (text.length == 2) { box.value = text+" + strUniqID & "delimiter; }")
                            output.WriteLine("		if (text.length == 5) { box.value = text+" + strUniqID & "delimiter; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (text.length > 8 && leaving) {")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            ' Hour-minute version of the leave check: lengths 1 to 4 or exactly 6
                            ' are incomplete, and a 4-character value is padded before its last
                            ' digit, for example "12/5" becomes "12/05".
                            output.WriteLine("	if (((text.length < 5 && leaving) || (text.length == 6 && leaving)) && (text.length >=1)) {")
                            output.WriteLine("  	if (text.length == 4) {")
                            output.WriteLine("  		var current = box.value;")
                            output.WriteLine("  		box.value = current.substr(0,3) + '0' + current.substr(3);")
                            output.WriteLine("  		return true;")
                            output.WriteLine("	    }")

                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("		box.value = '" & strDateConcate & "';")
                            output.WriteLine("		box.focus();")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            ' A full hour-minute entry is rebuilt from positions 0 and 3 and
                            ' passed to isTime.
                            output.WriteLine("	if (text.length >= 5 && leaving) {")
                            output.WriteLine("		var mHour = box.value.substr(0,2);")
                            output.WriteLine("		var mMinute = box.value.substr(3,2);")
                            output.WriteLine("		var timeText = mHour + " & strUniqID & "delimiter + mMinute;")
                            output.WriteLine("		if (!" & strUniqID & "isTime(timeText)) {")
                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("		    box.value = '" & strDateConcate & "';")
                            output.WriteLine("			box.focus();")
                            output.WriteLine("			return true; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	else {")
                            output.WriteLine("		if (text.length == 2) { box.value = text+" + strUniqID & "delimiter; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (text.length > 5 && leaving) {")
                        End If

                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("		    box.value = '" & strDateConcate & "';")
                        output.WriteLine("			box.focus();")
                        output.WriteLine("			box.select();")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                        output.WriteLine("else {")
                        output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")

                        output.WriteLine("	return false; }")
                        output.WriteLine("}")
                        output.WriteLine("}")
                        ' Returns true for an empty entry and for a time whose parts are in range.
                        ' On failure it returns false and leaves a reason code in the per-instance
                        ' err variable: 1 wrong number of parts, 2 minute not a number, 3 second
                        ' not a number, 4 second out of range, 5 hour out of range, 6 minute out
                        ' of range.
                        output.WriteLine("function " & strUniqID & "isTime(input) {")
                        output.WriteLine("	var entry;")
                        output.WriteLine("	var parts;")
                        output.WriteLine("	var part1;")
                        output.WriteLine("	var part2;")
                        output.WriteLine("	var part3;")
                        output.WriteLine("	var minute;")
                        output.WriteLine("	var hour;")
                        output.WriteLine("	var second;")
                        output.WriteLine("	var found = false;")
                        output.WriteLine("	var original = input;")
                        ' Every separator in the list is tried in turn, and each one found
                        ' re-splits the entry. The configured delimiter is last, so it wins when
                        ' several are present.
                        output.WriteLine("	var separators = new Array('$', '^', '|', ';', '" & bbDelimiterChar & "');")
                        output.WriteLine("	var index;")
                        output.WriteLine("	entry = input;")
                        output.WriteLine("	if (entry.length < 1) { return true; }")
                        output.WriteLine("	for (index = 0; index < separators.length; index++) {")
                        output.WriteLine("		if (entry.indexOf(separators[index]) != -1) {")
                        output.WriteLine("			parts = entry.split(separators[index]);")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMM24 Then
                            output.WriteLine("			if (parts.length != 2) {")
                            output.WriteLine("				" & strUniqID & "err = 1;")
                            output.WriteLine("				return false; }")
                            output.WriteLine("			else {")
                            output.WriteLine("				part1 = parts[0];")
                            output.WriteLine("				part2 = parts[1];}")
                            output.WriteLine("			found = true; }")
                            output.WriteLine("	}")
                            ' Without any separator, an hour-minute entry longer than five
                            ' characters is split by position: the first two characters are the
                            ' hour and the rest the minutes. Shorter entries leave the parts
                            ' undefined, so parseInt fails and err becomes 2.
                            output.WriteLine("	if (found == false) {")
                            output.WriteLine("		if (entry.length>5) {")
                            output.WriteLine("			part1 = entry.substr(0, 2);")
                            output.WriteLine("			part2 = entry.substr(2);}")
                            output.WriteLine("	}")
                            ' The swap leaves the minute text in part1 and the hour text in part2,
                            ' matching the parseInt calls that follow. strTemp is assigned without
                            ' var, so it is a page-global variable.
                            output.WriteLine("	strTemp = part1;")
                            output.WriteLine("	part1 = part2;")
                            output.WriteLine("	part2 = strTemp;")
                            output.WriteLine("	minute = parseInt(part1, 10);")
                            output.WriteLine("	if (isNaN(minute)) {")
                            output.WriteLine("		" & strUniqID + "err = 2;")
                            output.WriteLine("		return false;}")
                        ElseIf bbformat = DateTimeFormats.HHMMSS12 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            output.WriteLine("			if (parts.length != 3) {")
                            output.WriteLine("				" & strUniqID + "err = 1;")
                            output.WriteLine("				return false; }")
                            output.WriteLine("			else {")
                            output.WriteLine("				part1 = parts[0];")
                            output.WriteLine("				part2 = parts[1];")
                            output.WriteLine("				part3 = parts[2];}")
                            output.WriteLine("			found = true; }")
                            output.WriteLine("	}")
                            output.WriteLine("	if (found == false) {")
                            output.WriteLine("		if (entry.length>8) {")
                            output.WriteLine("			part1 = entry.substr(0, 2);")
                            output.WriteLine("			part2 = entry.substr(2, 2);")
                            output.WriteLine("			part3 = entry.substr(4);}")
                            output.WriteLine("	}")
                            output.WriteLine("	strTemp = part1;")
                            output.WriteLine("	part1 = part2;")
                            output.WriteLine("	part2 = strTemp;")
                            output.WriteLine("	minute = parseInt(part1, 10);")
                            output.WriteLine("	if (isNaN(minute)) {")
                            output.WriteLine("		" & strUniqID + "err = 2;")
                            output.WriteLine("		return false;}")
                            output.WriteLine("	second = parseInt(part3, 10);")
                            output.WriteLine("	if (isNaN(second)) {")
                            output.WriteLine("		" & strUniqID & "err = 3;")
                            output.WriteLine("		return false;}")
                            output.WriteLine("	if (second > 59 || second < 0) {")
                            output.WriteLine("		" & strUniqID & "err = 4;")
                            output.WriteLine("		return false;}")
                        End If
                        ' The hour is checked last: 0 to 12 for 12-hour formats and 0 to 23 for
                        ' 24-hour formats.
                        output.WriteLine("	hour = parseInt(part2, 10);")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("	if (hour>12 || hour<0) {")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            output.WriteLine("	if (hour>23 || hour<0) {")
                        End If
                        ' Shared error code 5 for an hour outside the range chosen just above.
                        output.WriteLine("		" & strUniqID & "err = 5;")
                        output.WriteLine("		return false;}")
                        output.WriteLine("	if (minute > 59 || minute < 0) {")
                        output.WriteLine("		" & strUniqID & "err = 6;")
                        output.WriteLine("		return false;}")
                        output.WriteLine("	return true;")
                        output.WriteLine("}")
                    ElseIf bbformat = DateTimeFormats.YYYYMMDD _
                    Or bbformat = DateTimeFormats.MMDDYYYY _
                    Or bbformat = DateTimeFormats.DDMMYYYY _
                    Or bbformat = DateTimeFormats.MMDDYY _
                    Or bbformat = DateTimeFormats.DDMMYY Then

                        ' Date formats get the same key-up and blur wiring as times, calling
                        ' checkDate instead.
                        txtBox.Attributes.Add("onKeyUp", strUniqID + "checkDate(this,this.value,event,false)")
                        txtBox.Attributes.Add("onBlur", strUniqID + "checkDate(this,this.value,event,true)")
                        ' Dates default to "/" when the delimiter is empty, and a longer delimiter
                        ' is cut to its first character for the character comparisons in the
                        ' script.
                        If bbDelimiterChar = "" Then bbDelimiterChar = "/"
                        If bbDelimiterChar.Length > 1 Then
                            bbDelimiterChar = Mid(bbDelimiterChar, 1, 1)
                        End If
                        output.WriteLine("var " + strUniqID + "delimiter = '" & bbDelimiterChar & "';")

                        output.WriteLine("var " & strUniqID & "err = 0;")
                        output.WriteLine("function " & strUniqID & "checkDate(box, text, e, leaving) {")
                        output.WriteLine("var key = (window.Event) ? e.which : e.keyCode;")
                        ' Typing the delimiter right after a short part zero-pads it. For
                        ' month-first and day-first formats, "5/" becomes "05/" and "12/5/"
                        ' becomes "12/05/"; for YYYYMMDD the same happens after four and seven
                        ' characters.
                        output.WriteLine("if (box.value.substr(text.length - 1, 1) == " + strUniqID + "delimiter) {")
                        'month day separator
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("if (text.length == 4) {")
                            output.WriteLine("box.value = '0' + box.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                            output.WriteLine("return false; }")
                            'day year separator
                            output.WriteLine("if (text.length == 7) {")
                            output.WriteLine("box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " + strUniqID & "delimiter" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                        Else
                            output.WriteLine("if (text.length == 2) {")
                            output.WriteLine("box.value = '0' + box.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                            output.WriteLine("return false; }")
                            'day year separator
                            output.WriteLine("if (text.length == 5) {")
                            output.WriteLine("box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " + strUniqID & "delimiter" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "delimiter", "") + ";")
                        End If
                        output.WriteLine("return false; }")
                        output.WriteLine("}")
                        ' Four-digit-year formats are capped at ten characters and two-digit-year
                        ' formats at eight.
                        If bbformat = DateTimeFormats.YYYYMMDD Or bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.DDMMYYYY Then
                            output.WriteLine("if (text.length > 10) {")
                            output.WriteLine("    box.value =  box.value.substr(0, 10);")
                        Else
                            output.WriteLine("if (text.length > 8) {")
                            output.WriteLine("    box.value =  box.value.substr(0, 8);")
                        End If
                        output.WriteLine("    return false;")
                        output.WriteLine("}")

                        ' A first month digit of 2 to 9 can only be a single-digit month, so it is
                        ' padded and followed by the delimiter at once. That digit is the first
                        ' character for month-first formats, the fourth for day-first formats and
                        ' the sixth for YYYYMMDD: "3" becomes "03/", "12/3" becomes "12/03/", and
                        ' "1999/3" becomes "1999/03/".
                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 1) {")
                            output.WriteLine("    box.value = '0' + box.value + " + strUniqID & "delimiter;")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (text.length == 4 && parseInt(box.value.substr(3, 1), 10) > 1) {")
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & strUniqID + "delimiter;")
                        Else
                            output.WriteLine("if (text.length == 6 && parseInt(box.value.substr(5, 1), 10) > 1) {")
                            output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " + strUniqID & "delimiter;")
                        End If
                        output.WriteLine("    return false; }")

                        ' A two-digit month above 12 is split. In month-first formats "13" becomes
                        ' "01/3", and "15" becomes "01/05/" because 5 cannot start a day. In
                        ' day-first formats "31/13" becomes "31/01/3".
                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 12) {")
                            output.WriteLine("  if (parseInt(box.value, 10) > 13) {")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + '0' + box.value.substr(1) +'" & bbDelimiterChar & "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + box.value.substr(1);}")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (text.length == 5 && parseInt(box.value.substr(3), 10) > 12) {")
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & strUniqID + "delimiter + box.value.substr(4);")
                        Else
                            output.WriteLine("if (text.length == 7 && parseInt(box.value.substr(5), 10) > 12) {")
                            output.WriteLine("  if (parseInt(parseInt(box.value.substr(5), 10), 10) > 13) {")
                            output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & strUniqID + "delimiter + '0' + box.value.substr(6);")
                            output.WriteLine("  }else{")
                            output.WriteLine("    box.value = box.value.substr(0, 5) + '0' + box.value.substr(5, 1) + " & strUniqID + "delimiter + box.value.substr(6);}")
                        End If
                        output.WriteLine("  return false; }")

                        ' A day tens digit of 4 to 9 can only be a single-digit day: "12/4"
                        ' becomes "12/04/" for month-first, "4" becomes "04/" for day-first, and
                        ' "1999/12/4" becomes "1999/12/04".
                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (text.length == 4 && parseInt(box.value.substr(3, 1), 10) > 3) {")
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " + strUniqID + "delimiter;")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (text.length == 1 && parseInt(box.value, 10) > 3) {")
                            output.WriteLine("    box.value = '0' + box.value + " + strUniqID + "delimiter;")
                        Else
                            output.WriteLine("if (text.length == 9 && parseInt(box.value.substr(8, 1), 10) > 3) {")
                            output.WriteLine("    box.value = box.value.substr(0, 8) + '0' + box.value.substr(8);")
                        End If
                        output.WriteLine("    return false; }")
                        ' A two-digit day above 31 is split, for example "12/35" becomes "12/03/5"
                        ' and "35" becomes "03/05/". For YYYYMMDD the last character is dropped
                        ' instead.
                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (text.length == 5 && parseInt(box.value.substr(3), 10) > 31) {")
                            output.WriteLine("    box.value = box.value.substr(0, 3) + '0' + box.value.substr(3, 1) + " & strUniqID + "delimiter + box.value.substr(4);")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (text.length == 2 && parseInt(box.value, 10) > 31) {")
                            output.WriteLine("    box.value = '0' + box.value.substr(0, 1) + " + strUniqID & "delimiter + '0' + box.value.substr(1) +'" & bbDelimiterChar & "';")
                        Else
                            output.WriteLine("if (text.length == 10 && parseInt(box.value.substr(8), 10) > 31) {")
                            output.WriteLine("    box.value = box.value.substr(0, 9);")
                        End If
                        output.WriteLine("    return false; }")


                        ' Same letter list as the time script; when the check below matches, the
                        ' last typed character is removed.
                        output.WriteLine("var letters = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-';")
                        output.WriteLine("if (letters.indexOf(text) " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= 1) {")
                        output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")

                        output.WriteLine("	return false; }")

                        ' As in the time script, backspace returns untouched, and keys outside the
                        ' code list remove the last character.
                        output.WriteLine("if (key == 8)")
                        output.WriteLine("	{ return false; }")
                        output.WriteLine("else {")
                        output.WriteLine("var keyCodes = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                        output.WriteLine("if (keyCodes.indexOf(key) != -1) {")
                        output.WriteLine("	if (((text.length < 8 && leaving) || (text.length == 9 && leaving)) && (text.length " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "=1)) {")
                        output.WriteLine("  	if (text.length == 7) {")
                        ' Except for MMDDYYYY and DDMMYYYY, a 7-character entry on leaving gets a
                        ' zero inserted before its last character, for example "12/31/9" becomes
                        ' "12/31/09".
                        If Not (bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.DDMMYYYY) Then
                            output.WriteLine("  		var current = box.value;")
                            output.WriteLine("  		box.value = current.substr(0,6) + '0' + current.substr(6);")
                            output.WriteLine("		    return false;")
                        End If
                        output.WriteLine("	    }else{")
                        ' YYYYMMDD gets a similar repair for a 9-character entry: "1999/12/4"
                        ' becomes "1999/12/04".
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("  	if (text.length == 9) {")
                            output.WriteLine("  		var current = box.value;")
                            output.WriteLine("  		box.value = current.substr(0,8) + '0' + current.substr(8);")
                            output.WriteLine("		    return false;}")
                        End If
                        ' Any other incomplete date on leaving alerts (when enabled), restores the
                        ' server-formatted value and refocuses the box.
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("		    box.value = '" & strDateConcate & "';")
                        output.WriteLine("		    box.focus();")
                        output.WriteLine("		    return true;")
                        output.WriteLine("	    }")
                        output.WriteLine("	}")
                        output.WriteLine("	if (text.length " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= 7 && leaving) {")
                        ' MMDDYYYY reads month, day and year from positions 0, 3 and 6. A year of
                        ' one or two digits on leaving is zero-padded to two digits, then expanded
                        ' to four before the length check.
                        If bbformat = DateTimeFormats.MMDDYYYY Then
                            output.WriteLine("		var mMonth = box.value.substr(0,2);")
                            output.WriteLine("		var mDay = box.value.substr(3,2);")
                            output.WriteLine("		var mYear = box.value.substr(6);")
                            output.WriteLine("		if (mYear.length <= 2 && leaving) {")
                            output.WriteLine("			var mToday = new Date();")
                            ' checkYear is the visitor's current year plus the server-side
                            ' yearGreaterThanPresentYear setting, written into the script as a
                            ' number.
                            output.WriteLine("			var checkYear = mToday.getFullYear() + " & binYearGreaterThanPresentYear.ToString & ";")
                            output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                            ' The two-digit year is first tried as "20" + digits (for example "99"
                            ' gives "2099"). The test against checkYear then prefixes either "19"
                            ' or "20", and the box is rewritten with the four-digit year.
                            output.WriteLine("			var mCheckYear = '20' + mYear;")
                            output.WriteLine("			if (mCheckYear " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                            output.WriteLine("			box.value = mMonth + " & strUniqID & "delimiter + mDay + " & strUniqID & "delimiter + mYear;")
                            output.WriteLine("		}")
                            output.WriteLine("		if (mYear.length < 4) {")
                        ElseIf bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("		var mMonth = box.value.substr(0,2);")
                            output.WriteLine("		var mDay = box.value.substr(3,2);")
                            output.WriteLine("		var mYear = box.value.substr(6);")
                            ' Two-digit-year formats only require at least two year digits;
                            ' shorter years alert and restore. This block does not return, so the
                            ' isDate check below still runs.
                            output.WriteLine("		if (mYear.length < 2) {")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Then
                            ' Day-first formats take the day from position 0 and the month from
                            ' position 3, the reverse of the month-first formats.
                            output.WriteLine("		var mMonth = box.value.substr(3,2);")
                            output.WriteLine("		var mDay = box.value.substr(0,2);")
                            output.WriteLine("		var mYear = box.value.substr(6);")
                            output.WriteLine("		if (mYear.length <= 2 && leaving) {")
                            output.WriteLine("			var mToday = new Date();")
                            output.WriteLine("			var checkYear = mToday.getFullYear() + " & binYearGreaterThanPresentYear.ToString & ";")
                            output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                            output.WriteLine("			var mCheckYear = '20' + mYear;")
                            output.WriteLine("			if (mCheckYear " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                            output.WriteLine("			box.value = mDay + " & strUniqID & "delimiter + mMonth + " & strUniqID & "delimiter + mYear;")
                            output.WriteLine("		}")
                            output.WriteLine("		if (mYear.length < 4) {")
                        ElseIf bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("		var mMonth = box.value.substr(3,2);")
                            output.WriteLine("		var mDay = box.value.substr(0,2);")
                            output.WriteLine("		var mYear = box.value.substr(6);")
                            output.WriteLine("		if (mYear.length < 2) {")
                        Else
                            ' YYYYMMDD takes the year from the first four characters, the month
                            ' from position 5 and the day from position 8.
                            output.WriteLine("		var mMonth = box.value.substr(5,2);")
                            output.WriteLine("		var mDay = box.value.substr(8,2);")
                            output.WriteLine("		var mYear = box.value.substr(0,4);")
                            output.WriteLine("		if (mYear.length < 4) {")
                        End If
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("			box.value = '" & strDateConcate & "';")
                        output.WriteLine("			box.focus();")
                        output.WriteLine("		}")
                        ' Whatever the display order, isDate always receives month, delimiter,
                        ' day, delimiter, year, so it needs no knowledge of the format.
                        output.WriteLine("		var dateText = mMonth + " & strUniqID + "delimiter + mDay + " & strUniqID & "delimiter + mYear;")
                        output.WriteLine("		if (!" & strUniqID & "isDate(dateText)) {")
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("			box.value = '" & strDateConcate & "';")
                        output.WriteLine("			box.focus();")
                        output.WriteLine("			return true; }")
                        output.WriteLine("		return true;")
                        output.WriteLine("	}")
                        output.WriteLine("	else {")
                        ' While typing, the delimiter is appended after four and seven characters
                        ' for YYYYMMDD, and after two and five characters for the other layouts.
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("		if (text.length == 4) { box.value = text+" + strUniqID & "delimiter; }")
                            output.WriteLine("		if (text.length == 7) { box.value = text+" + strUniqID & "delimiter; }")
                        Else
                            output.WriteLine("		if (text.length == 2) { box.value = text+" + strUniqID & "delimiter; }")
                            output.WriteLine("		if (text.length == 5) { box.value = text+" + strUniqID & "delimiter; }")
                        End If
                        output.WriteLine("		return true;")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                        output.WriteLine("else {")
                        output.WriteLine("	box.value = box.value.substr(0, (text.length-1));")

                        output.WriteLine("	return false; }")
                        output.WriteLine("}")
                        output.WriteLine("}")
                        ' Checks a month-day-year string and returns true for an empty entry or a
                        ' real calendar date. On failure it sets err to a reason code: 1 wrong
                        ' part count, 2 day, 3 month, 4 year, 5 month range, 6 and 7 day range for
                        ' 31- and 30-day months, 8 to 10 February.
                        output.WriteLine("function " & strUniqID & "isDate(input) {")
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
                        ' As in isTime, each separator found re-splits the entry, and the
                        ' configured delimiter, listed last, wins.
                        output.WriteLine("	var separators = new Array('$', '^', '|', ';', '" & bbDelimiterChar & "');")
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
                        output.WriteLine("	if (entry.length < 1) { return true; }")
                        output.WriteLine("	for (index = 0; index < separators.length; index++) {")
                        output.WriteLine("		if (entry.indexOf(separators[index]) != -1) {")
                        output.WriteLine("			parts = entry.split(separators[index]);")
                        output.WriteLine("			if (parts.length != 3) {")
                        output.WriteLine("				" & strUniqID + "err = 1;")
                        output.WriteLine("				return false; }")
                        output.WriteLine("			else {")
                        output.WriteLine("				part1 = parts[0];")
                        output.WriteLine("				part2 = parts[1];")
                        output.WriteLine("				part3 = parts[2]; }")
                        output.WriteLine("			found = true; }")
                        output.WriteLine("	}")
                        ' Without any separator, the entry is split by position into two
                        ' characters, two characters and the rest, provided the length test in the
                        ' next line holds.
                        output.WriteLine("	if (found == false) {")
                        output.WriteLine("		if (entry.length" & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "5) {")
                        output.WriteLine("			part1 = entry.substr(0, 2);")
                        output.WriteLine("			part2 = entry.substr(2, 2);")
                        output.WriteLine("			part3 = entry.substr(4); }")
                        output.WriteLine("	}")
                        ' A two-digit year is read as 20xx here, for example "96" gives 2096. This
                        ' only affects the leap-year test; the box text is not changed.
                        output.WriteLine("	if (part3.length == 2) { part3 = '20' + part3; }")
                        ' The swap leaves the day text in part1 and the month text in part2,
                        ' because the string was built month first.
                        output.WriteLine("	strTemp = part1;")
                        output.WriteLine("	part1 = part2;")
                        output.WriteLine("	part2 = strTemp;")
                        output.WriteLine("	day = parseInt(part1, 10);")
                        output.WriteLine("	if (isNaN(day)) {")
                        output.WriteLine("		" & strUniqID + "err = 2;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	month = parseInt(part2, 10);")
                        output.WriteLine("	if (isNaN(month)) {")
                        ' A non-numeric month is matched case-insensitively against the
                        ' three-letter names, so "feb" gives month 2. If nothing matches, month
                        ' stays NaN and err becomes 3.
                        output.WriteLine("		for (i = 0; i<12; i++) {")
                        output.WriteLine("			if (part2.toUpperCase() == monthNames[i].toUpperCase()) {")
                        output.WriteLine("				month = i+1;")
                        output.WriteLine("				part2 = monthNames[i];")
                        output.WriteLine("				i = 12; }")
                        output.WriteLine("		}")
                        output.WriteLine("		if (isNaN(month)) {")
                        output.WriteLine("			" & strUniqID & "err = 3;")
                        output.WriteLine("			return false; }")
                        output.WriteLine("	}")
                        output.WriteLine("	year = parseInt(part3, 10);")
                        output.WriteLine("	if (isNaN(year)) {")
                        output.WriteLine("		" & strUniqID & "err = 4;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if (month" & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "12 || month<1) {")
                        output.WriteLine("		" & strUniqID & "err = 5;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        ' Day limits: the seven long months are checked against 31, the four short
                        ' months against 30, and February against 29 or 28 depending on LeapYear.
                        output.WriteLine("	if ((month == 1 || month == 3 || month == 5 || month == 7 || month == 8 || month == 10 || month == 12) && (day " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 31 || day < 1)) {")
                        output.WriteLine("		" & strUniqID & "err = 6;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if ((month == 4 || month == 6 || month == 9 || month == 11) && (day " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 30 || day < 1)) {")
                        output.WriteLine("		" & strUniqID & "err = 7;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        ' February first rejects days below 1 (err 8), then applies the leap-year
                        ' limit (err 9) or the common-year limit (err 10).
                        output.WriteLine("	if (month == 2) {")
                        output.WriteLine("		if (day < 1) {")
                        output.WriteLine("			" & strUniqID & "err = 8;")
                        output.WriteLine("			return false;")
                        output.WriteLine("		}")
                        output.WriteLine("		if (" & strUniqID & "LeapYear(year) == true) {")
                        output.WriteLine("			if (day " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 29) {")
                        output.WriteLine("				" & strUniqID & "err = 9;")
                        output.WriteLine("				return false;")
                        output.WriteLine("			}")
                        output.WriteLine("		}")
                        output.WriteLine("		else {")
                        output.WriteLine("			if (day " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 28) {")
                        output.WriteLine("				" & strUniqID & "err = 10;")
                        output.WriteLine("				return false;")
                        output.WriteLine("			}")
                        output.WriteLine("		}")
                        output.WriteLine("	}")
                        output.WriteLine("	return true;")
                        output.WriteLine("}")
                        ' Gregorian rule: a century year is a leap year only when divisible by
                        ' 400, and any other year when divisible by 4. For example, 1900 gives
                        ' false, 2000 true and 1996 true.
                        output.WriteLine("function " & strUniqID & "LeapYear(year) {")
                        output.WriteLine("	if (year % 100 == 0) {")
                        output.WriteLine("		if (year % 400 == 0) { return true; }")
                        output.WriteLine("	}else{")
                        output.WriteLine("		if ((year % 4) == 0) { return true; }")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                    End If
                    ' Focuses the element with the td ID, raises the element with the main ID to
                    ' z-index 120, and sets the toggle element's value to 1. It finds them through
                    ' document.all using the IDs built from strUniqID.
                    output.WriteLine("function " + doNothingFunction)
                    output.WriteLine("{")
                    output.WriteLine("document.all('" + tdId + "').focus()")
                    output.WriteLine("document.all('" & mainId & "')" & ".style.zIndex=120;")
                    output.WriteLine("document.all('" + toggleId + "').value=1;")
                    output.WriteLine("}")

                    ' getover and getout only set the shared global "over" flag to 1 and 0.
                    output.WriteLine("function " + overFunction)
                    output.WriteLine("{")
                    output.WriteLine("over=1;")
                    output.WriteLine("}")

                    output.WriteLine("function " + outFunction)
                    output.WriteLine("{")
                    output.WriteLine("over=0;")
                    output.WriteLine("}")

                    ' The script block closes before the textbox is written, so the handler
                    ' functions the textbox attributes name are already defined when the input
                    ' appears.
                    output.WriteLine("</script>")

                    ' Only the textbox is emitted as markup, carrying the handler attributes added
                    ' above; this DateBox contributes no element of its own.
                    txtBox.RenderControl(output)
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Value holder with an Int32 in Text; the constructor sets only Text, so the style fields
        ''' keep their default values.
        ''' </summary>
        Friend Structure cal
            Public Text As Int32
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As Int32)
                Text = String1
            End Sub
        End Structure

        ''' <summary>
        ''' Same layout as cal, with a String in Text set by the constructor.
        ''' </summary>
        Friend Structure CalText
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
        ''' Same layout with a DataTable in Text; the constructor ignores its argument, so Text
        ''' stays Nothing.
        ''' </summary>
        Friend Structure Cals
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

        ''' <summary>
        ''' Same layout with a Double in Text, which is set by the constructor.
        ''' </summary>
        Friend Structure myPi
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
    ''' <summary>
    ''' Format choices offered by the column. The order must match DateBox.DateTimeFormats, because
    ''' Cell_DataBinding assigns across the two enums by value. The names also matter as text:
    ''' Render builds TryParseExact patterns from them, and Cell_DataBinding writes them into the
    ''' tag attribute.
    ''' </summary>
    Public Enum DateTimeFormats
        MMDDYYYY
        MMDDYY
        DDMMYYYY
        DDMMYY
        YYYYMMDD
        HHMMSS24
        HHMMSS12
        HHMM24
        HHMM12
    End Enum

End Class
