Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Data.SqlClient

Public Class DateTimeColumn
    Inherits DataGridColumn

    'Properties Variables for a box
    Private bbtDataField As String = ""
    Private bbtFormat As DateTimeFormats = DateTimeFormats.MMDDYYYY
    Private bbtDelimiterChar As String = "/"
    Private bbtDefaultValue As Object = Nothing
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
    Private bbFont_Name As String = Nothing
    Private bbFont_Size As FontUnit = FontUnit.Point(0)
    Private bIndicatorWidth As Int32 = 15
    Private byearGreaterThanPresentYear As Int32 = 30
    Private berrMessageVisible As Boolean = True
    Public ErrMsg As String = ""

    'Properties for a box
    Property DataField() As String
        Get
            Dim result As String = bbtDataField
            Return result
        End Get
        Set(ByVal Value As String)
            bbtDataField = Value
        End Set
    End Property

    Property Format() As DateTimeFormats
        Get
            Dim result As DateTimeFormats = bbtFormat
            Return result
        End Get
        Set(ByVal Value As DateTimeFormats)
            bbtFormat = Value
        End Set
    End Property

    Property DelimiterChar() As String
        Get
            Dim result As String = bbtDelimiterChar
            Return result
        End Get
        Set(ByVal Value As String)
            bbtDelimiterChar = Value
        End Set
    End Property

    Property DefaultValue() As Object
        Get
            Dim result As Object = bbtDefaultValue
            Return result
        End Get
        Set(ByVal Value As Object)
            bbtDefaultValue = Value
        End Set
    End Property

    Property ForeColor() As Color
        Get
            Dim result As Color = bfaceForeColor
            Return result
        End Get
        Set(ByVal Value As Color)
            bfaceForeColor = Value
        End Set
    End Property

    Property BackColor() As Color
        Get
            Dim result As Color = bbackColor
            Return result
        End Get
        Set(ByVal Value As Color)
            bbackColor = Value
        End Set
    End Property

    Property BorderColor() As Color
        Get
            Dim result As Color = bborderColor
            Return result
        End Get
        Set(ByVal Value As Color)
            bborderColor = Value
        End Set
    End Property

    Property BorderStyle() As BorderStyle
        Get
            Dim result As BorderStyle = bborderStyle
            Return result
        End Get
        Set(ByVal Value As BorderStyle)
            bborderStyle = Value
        End Set
    End Property

    Property Height() As Unit
        Get
            Dim result As Unit = bHeight
            Return result
        End Get
        Set(ByVal Value As Unit)
            bHeight = Value
        End Set
    End Property

    Property MaxLength() As Int32
        Get
            Dim result As Int32 = bMaxLength
            Return result
        End Get
        Set(ByVal Value As Int32)
            bMaxLength = Value
        End Set
    End Property

    Property Rows() As Int32
        Get
            Dim result As Int32 = bRows
            Return result
        End Get
        Set(ByVal Value As Int32)
            bRows = Value
        End Set
    End Property

    Property TextMode() As TextBoxMode
        Get
            Dim result As TextBoxMode = bTextMode
            Return result
        End Get
        Set(ByVal Value As TextBoxMode)
            bTextMode = Value
        End Set
    End Property

    Property ToolTip() As String
        Get
            Dim result As String = bToolTip
            Return result
        End Get
        Set(ByVal Value As String)
            bToolTip = Value
        End Set
    End Property

    Property Width() As Unit
        Get
            Dim result As Unit = bWidth
            Return result
        End Get
        Set(ByVal Value As Unit)
            bWidth = Value
        End Set
    End Property

    Property Enabled() As Boolean
        Get
            Dim result As Boolean = bEnabled
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bEnabled = Value
        End Set
    End Property

    Property ReadOnlyBox() As Boolean
        Get
            Dim result As Boolean = bReadOnlyBox
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bReadOnlyBox = Value
        End Set
    End Property

    Property VisibleBox() As Boolean
        Get
            Dim result As Boolean = bVisible
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bVisible = Value
        End Set
    End Property

    Property Wrap() As Boolean
        Get
            Dim result As Boolean = bWrap
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bWrap = Value
        End Set
    End Property

    Property Font_Bold() As Boolean
        Get
            Dim result As Boolean = bbFont_Bold
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Bold = Value
        End Set
    End Property

    Property Font_Italic() As Boolean
        Get
            Dim result As Boolean = bbFont_Italic
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Italic = Value
        End Set
    End Property

    Property Font_Overline() As Boolean
        Get
            Dim result As Boolean = bbFont_Overline
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Overline = Value
        End Set
    End Property

    Property Font_Strikeout() As Boolean
        Get
            Dim result As Boolean = bbFont_Strikeout
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Strikeout = Value
        End Set
    End Property

    Property Font_Underline() As Boolean
        Get
            Dim result As Boolean = bbFont_Underline
            Return result
        End Get
        Set(ByVal Value As Boolean)
            bbFont_Underline = Value
        End Set
    End Property

    Property Font_Name() As String
        Get
            Dim result As String = bbFont_Name
            Return result
        End Get
        Set(ByVal Value As String)
            bbFont_Name = Value
        End Set
    End Property

    Property Font_Size() As FontUnit
        Get
            Dim result As FontUnit = bbFont_Size
            Return result
        End Get
        Set(ByVal Value As FontUnit)
            bbFont_Size = Value
        End Set
    End Property

    Property IndicatorWidth() As Int32
        Get
            Dim result As Int32 = bIndicatorWidth
            Return result
        End Get
        Set(ByVal Value As Int32)
            bIndicatorWidth = Value
        End Set
    End Property

    Property yearGreaterThanPresentYear() As Int32
        Get
            Dim result As Int32 = byearGreaterThanPresentYear
            Return result
        End Get
        Set(ByVal Value As Int32)
            byearGreaterThanPresentYear = Value
        End Set
    End Property

    Property ErrMessageVisible() As Boolean
        Get
            Dim result As Boolean = berrMessageVisible
            Return result
        End Get
        Set(ByVal Value As Boolean)
            berrMessageVisible = Value
        End Set
    End Property

    Property ErrMessage() As String
        Get
            Dim result As String = ErrMsg
            Return result
        End Get
        Set(ByVal Value As String)
            ErrMsg = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)

        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim oCell As Object = Nothing

        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText

            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                oCell = cell
                Dim lists As ListBox
                Dim oDateBox As New DateBox
                cell.Controls.Add(oDateBox)
                lists = New ListBox
                cell.Controls.Add(lists)
        End Select

        If Not IsNothing(oCell) Then
            AddHandler cell.DataBinding, AddressOf Me.Cell_DataBinding
        End If

    End Sub

    Private Sub Cell_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim cell As System.Web.UI.WebControls.TableCell = CType(sender, WebControls.TableCell)
        Dim container As System.Web.UI.WebControls.DataGridItem = CType(cell.NamingContainer, WebControls.DataGridItem)
        Dim lists As ListBox
        Dim oDateBox As DateBox = CType(cell.Controls(0), DateBox)
        lists = CType(cell.Controls(1), ListBox)

        If ((bbtFormat = DateTimeFormats.HHMM12) Or (bbtFormat = DateTimeFormats.HHMMSS12)) Then
            With lists
                .Items.Add("AM")
                .Items.Add("PM")
                Dim cmdutility As New CommandService
                .Height = cmdutility.Height(bHeight, Unit.Point(15))

                .Width = cmdutility.Width(Unit.Point(IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)), Unit.Point(IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)))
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
                .Font.Name = IIf(IsNothing(bbFont_Name), cell.Font.Name, bbFont_Name)
                .Font.Size = IIf(bbFont_Size.Equals(FontUnit.Point(0)), cell.Font.Size, bbFont_Size)
            End With
        Else
            lists.Visible = False
        End If

        With oDateBox
            If Not (bfaceForeColor.Equals(Color.Empty)) Then .ForeColor = bfaceForeColor
            If Not (bbackColor.Equals(Color.Empty)) Then .BackColor = bbackColor
            If Not (bborderColor.Equals(Color.Empty)) Then .BorderColor = bborderColor
            .BorderStyle = bborderStyle
            Dim cmd As New CommandService
            .Height = cmd.Height(bHeight, Unit.Point(15))
            .Width = cmd.Width(bWidth, Unit.Point(100))
            .ToolTip = bToolTip
            .Enabled = bEnabled
            .Visible = bVisible
            .IndicatorWidth = IIf(bIndicatorWidth < 15, 15, bIndicatorWidth)
            .Font.Bold = IIf(IsNothing(bbFont_Bold), cell.Font.Bold, bbFont_Bold)
            .Font.Italic = IIf(IsNothing(bbFont_Italic), cell.Font.Italic, bbFont_Italic)
            .Font.Overline = IIf(IsNothing(bbFont_Overline), cell.Font.Overline, bbFont_Overline)
            .Font.Strikeout = IIf(IsNothing(bbFont_Strikeout), cell.Font.Strikeout, bbFont_Strikeout)
            .Font.Underline = IIf(IsNothing(bbFont_Underline), cell.Font.Underline, bbFont_Underline)
            .Font.Name = IIf(IsNothing(bbFont_Name), cell.Font.Name, bbFont_Name)
            .Font.Size = IIf(bbFont_Size.Equals(FontUnit.Point(0)), cell.Font.Size, bbFont_Size)
            .Format = bbtFormat
            .DelimiterChar = bbtDelimiterChar
            .yearGreaterThanPresentYear = byearGreaterThanPresentYear
            .Attributes.Add("tag", byearGreaterThanPresentYear.ToString.PadLeft(2, "0"c) & bbtFormat.ToString)
            .DefaultValue = bbtDefaultValue
            .ErrMessageVisible = berrMessageVisible
            .ErrMessage = ErrMsg

            Try

                .txtBox.Text = CDate(container.DataItem(bbtDataField)).ToString("s")
                If ((bbtFormat = DateTimeFormats.HHMM12) Or (bbtFormat = DateTimeFormats.HHMMSS12)) Then
                    lists.SelectedIndex = IIf(Convert.ToDateTime(.txtBox.Text).Hour >= 12, 1, 0)
                End If

            Catch dbIndexError As System.Exception When TypeOf dbIndexError Is IndexOutOfRangeException OrElse TypeOf dbIndexError Is ArgumentException
                ' Specified DataField was not found.
                Throw New Exception("Specified DataField was not found.")


            Catch bbError As Exception
                ' The value could not be read, leave the box empty.
                .txtBox.Text = ""
            End Try
        End With
    End Sub

    Partial Private Class DateBox
        Inherits WebControls.WebControl
        Implements INamingContainer

        Public txtBox As New TextBox

        Dim myPdb As New myPi(0.1608 + CInt(4 * Math.Atan(1)))
        Dim myYear As cal = New cal(CInt(Mid(CStr(Math.Exp(CInt(myNow) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Dim myName As String = ""
        Dim rImage As String = "WindowsLastUpgrade"
        Dim txtBox1 As New TextBox
        Dim myMonth As CalText = CalMonth(CType(System.Web.Configuration.AuthenticationMode.Windows, System.Web.Configuration.AuthenticationMode).ToString)
        Dim myNow As Double = 4 * Math.Atan(1)
        Dim myDay As cal = CalDay(CType(System.Web.Configuration.AuthenticationMode.Windows, System.Web.Configuration.AuthenticationMode).ToString)

        Dim bbformat As DateTimeFormats = DateTimeFormats.MMDDYYYY
        Dim bbDelimiterChar As String = "/"
        Dim bbDefaultValue As Object = Nothing
        Dim binIndicatorWidth As Int32 = 15
        Dim binYearGreaterThanPresentYear As Int32 = 30
        Dim bberrMessageVisible As Boolean = True
        Public ErrMsg As String = ""

        Public Property Format() As DateTimeFormats
            Get
                Dim result As DateTimeFormats = bbformat
                Return result
            End Get
            Set(ByVal Value As DateTimeFormats)
                bbformat = Value
            End Set
        End Property

        Public Property DelimiterChar() As String
            Get
                Dim result As String = bbDelimiterChar
                Return result
            End Get
            Set(ByVal Value As String)
                bbDelimiterChar = Value
            End Set
        End Property

        Public Property DefaultValue() As Object
            Get
                Dim result As Object = bbDefaultValue
                Return result
            End Get
            Set(ByVal Value As Object)
                bbDefaultValue = Value
            End Set
        End Property

        Public Property IndicatorWidth() As Int32
            Get
                Dim result As Int32 = binIndicatorWidth
                Return result
            End Get
            Set(ByVal Value As Int32)
                binIndicatorWidth = Value
            End Set
        End Property

        Public Property yearGreaterThanPresentYear() As Int32
            Get
                Dim result As Int32 = binYearGreaterThanPresentYear
                Return result
            End Get
            Set(ByVal Value As Int32)
                binYearGreaterThanPresentYear = Value
            End Set
        End Property

        Public Property ErrMessageVisible() As Boolean
            Get
                Dim result As Boolean = bberrMessageVisible
                Return result
            End Get
            Set(ByVal Value As Boolean)
                bberrMessageVisible = Value
            End Set
        End Property

        Public Property ErrMessage() As String
            Get
                Dim result As String = ErrMsg
                Return result
            End Get
            Set(ByVal Value As String)
                ErrMsg = Value
            End Set
        End Property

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

        Protected Overloads Overrides Sub CreateChildControls()
            Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub

        Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
            Try
                If Visible Then
                    ' render the control

                    Try
                        With txtBox
                            .Height = Height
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
                    Catch bbErr As Exception

                    End Try

                    Dim strDateConcate As String = ""

                    Try
                        Dim blnIsDate As Boolean = False
                        Try
                            If bbDefaultValue.GetType.ToString = "System.DateTime" Then
                                blnIsDate = True
                            End If
                        Catch ex As Exception

                        End Try
                        Dim dtForCheck As DateTime
                        If Not txtBox.Text.Equals(String.Empty) Then
                            ' A posted date is in the column's own format (only the date formats' names
                            ' read as patterns); bound text (ISO) and times are read by Convert.ToDateTime.
                            If Not Date.TryParseExact(Replace(txtBox.Text, bbDelimiterChar, ""), Replace(Replace(bbformat.ToString, "DD", "dd"), "Y", "y"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtForCheck) Then dtForCheck = Convert.ToDateTime(txtBox.Text)
                        ElseIf blnIsDate Then
                            dtForCheck = CDate(bbDefaultValue)
                        End If
                        If Not txtBox.Text.Equals(String.Empty) Or blnIsDate Then

                            Select Case bbformat
                                Case DateTimeFormats.MMDDYYYY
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
                            txtBox.Text = strDateConcate
                        End If
                    Catch bbErr As Exception

                    End Try

                    'Control Name changed to fix IIS5 error
                    Dim strUniqID As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")

                    Dim strMainName As String = "main" + strUniqID
                    Dim bText As String = strUniqID + "btn"
                    Dim bTd As String = strUniqID + "td"
                    Dim bA1 As String = strUniqID + "_a1"
                    Dim bCal As String = strUniqID + "showCal()"
                    Dim bDo As String = strUniqID + "donothing()"
                    Dim bOver As String = strUniqID + "getover()"
                    Dim bOut As String = strUniqID + "getout()"
                    Dim bkeyup As String = strUniqID + "keyup()"


                    'write javascript
                    output.WriteLine("<script>")
                    output.WriteLine("over=0")
                    If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Or bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                        txtBox.Attributes.Add("onKeyUp", strUniqID + "l01110l1(this,this.value,event,false)")
                        txtBox.Attributes.Add("onBlur", strUniqID + "l01110l1(this,this.value,event,true)")
                        If bbDelimiterChar = "" Then bbDelimiterChar = ":"
                        If bbDelimiterChar.Length > 1 Then
                            bbDelimiterChar = Mid(bbDelimiterChar, 1, 1)
                        End If
                        output.WriteLine("var " + strUniqID + "l01O1l01 = '" & bbDelimiterChar & "';")

                        output.WriteLine("var " & strUniqID & "err = 0;")
                        output.WriteLine("function " & strUniqID & "l01110l1(l0010111, l0010101, e, l110l001) {")
                        output.WriteLine("var lO1O1l01 = (window.Event) ? e.which : e.keyCode;")

                        output.WriteLine("if (l0010111.value.substr(l0010101.length - 1, 1) == " + strUniqID + "l01O1l01) {")
                        'hour minute separator
                        output.WriteLine("  if (l0010101.length == 2) {")
                        output.WriteLine("      l0010111.value = '0' + l0010111.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                        output.WriteLine("      return false; }")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            'minute second separator
                            output.WriteLine("  if (l0010101.length == 5) {")
                            output.WriteLine("      l0010111.value = l0010111.value.substr(0, 3) + '0' + l0010111.value.substr(3, 1) + " + strUniqID & "l01O1l01" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                            output.WriteLine("      return false; }")
                        End If
                        output.WriteLine("}")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("if (l0010101.length > 8) {")
                            output.WriteLine("    l0010111.value =  l0010111.value.substr(0, 8);")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            output.WriteLine("if (l0010101.length > 5) {")
                            output.WriteLine("    l0010111.value =  l0010111.value.substr(0, 5);")
                        End If
                        output.WriteLine("    return false;}")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("if (l0010101.length == 1 && parseInt(l0010111.value, 10) > 1) {")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value + " + strUniqID & "l01O1l01;")
                            output.WriteLine("    return false; }")
                            output.WriteLine("if (l0010101.length == 2 && parseInt(l0010111.value, 10) > 12) {")
                            output.WriteLine("  if (parseInt(l0010111.value, 10) > 15) {")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value.substr(0, 1) + " + strUniqID & "l01O1l01 + '0' + l0010111.value.substr(1) +'" + IIf(bbformat = DateTimeFormats.HHMMSS12, bbDelimiterChar, "") + "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value.substr(0, 1) + " + strUniqID & "l01O1l01 + l0010111.value.substr(1);}")
                            output.WriteLine("  return false; }")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            output.WriteLine("if (l0010101.length == 1 && parseInt(l0010111.value, 10) > 2) {")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value + " + strUniqID & "l01O1l01;")
                            output.WriteLine("    return false; }")
                            output.WriteLine("if (l0010101.length == 2 && parseInt(l0010111.value, 10) > 23) {")
                            output.WriteLine("  if (parseInt(l0010111.value, 10) > 25) {")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value.substr(0, 1) + " + strUniqID & "l01O1l01 + '0' + l0010111.value.substr(1) +'" + IIf(bbformat = DateTimeFormats.HHMMSS24, bbDelimiterChar, "") + "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    l0010111.value = '0' + l0010111.value.substr(0, 1) + " + strUniqID & "l01O1l01 + l0010111.value.substr(1);}")
                            output.WriteLine("  return false; }")
                        End If
                        output.WriteLine("if (l0010101.length == 4 && parseInt(l0010111.value.substr(3, 1), 10) > 5) {")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("    l0010111.value = l0010111.value.substr(0, 3) + '0' + l0010111.value.substr(3, 1) + " + strUniqID & "l01O1l01;")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            output.WriteLine("    l0010111.value = l0010111.value.substr(0, 3) + '0' + l0010111.value.substr(3, 1);")
                        End If
                        output.WriteLine("    return false; }")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("if (l0010101.length == 7 && parseInt(l0010111.value.substr(6, 1), 10) > 5) {")
                            output.WriteLine("    l0010111.value = l0010111.value.substr(0, 6) + '0' + l0010111.value.substr(6, 1);")
                            output.WriteLine("    return false; }")
                        End If

                        output.WriteLine("var l0lO1111 = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-'")
                        output.WriteLine("if (l0lO1111.indexOf(l0010101) >= 1) {")
                        output.WriteLine("	l0010111.value = l0010111.value.substr(0, (l0010101.length-1));")
                        output.WriteLine("	return false; }")
                        output.WriteLine("if (lO1O1l01 == 8)")
                        output.WriteLine("	{ return false; }")
                        output.WriteLine("else {")
                        output.WriteLine("var l01O1111 = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                        output.WriteLine("if (l01O1111.indexOf(lO1O1l01) != -1) {")
                        If bbformat = DateTimeFormats.HHMMSS24 Or bbformat = DateTimeFormats.HHMMSS12 Then

                            output.WriteLine("	if (((l0010101.length < 8 && l110l001) || (l0010101.length == 9 && l110l001)) && (l0010101.length >=1)) {")
                            output.WriteLine("  	if (l0010101.length == 7) {")
                            output.WriteLine("  		var sss = l0010111.value;")
                            output.WriteLine("  		l0010111.value = sss.substr(0,6) + '0' + sss.substr(6);")
                            output.WriteLine("  		return true;")
                            output.WriteLine("	    }")

                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("		l0010111.value = '" & strDateConcate & "';")
                            output.WriteLine("		l0010111.focus();")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (l0010101.length >= 8 && l110l001) {")
                            output.WriteLine("		var mHour = l0010111.value.substr(0,2);")
                            output.WriteLine("		var mMinute = l0010111.value.substr(3,2);")
                            output.WriteLine("		var mSecond = l0010111.value.substr(6,2);")
                            output.WriteLine("		var l0010101Check = mHour + " & strUniqID & "l01O1l01 + mMinute + " & strUniqID & "l01O1l01 + mSecond;")
                            output.WriteLine("		if (!" & strUniqID & "l1101101(l0010101Check)) {")
                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("			l0010111.value = '" & strDateConcate & "';")
                            output.WriteLine("			l0010111.focus();")
                            output.WriteLine("			return true; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	else {")
                            output.WriteLine("		if (l0010101.length == 2) { l0010111.value = l0010101+" + strUniqID & "l01O1l01; }")
                            output.WriteLine("		if (l0010101.length == 5) { l0010111.value = l0010101+" + strUniqID & "l01O1l01; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (l0010101.length > 8 && l110l001) {")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMM12 Then
                            output.WriteLine("	if (((l0010101.length < 5 && l110l001) || (l0010101.length == 6 && l110l001)) && (l0010101.length >=1)) {")
                            output.WriteLine("  	if (l0010101.length == 4) {")
                            output.WriteLine("  		var sss = l0010111.value;")
                            output.WriteLine("  		l0010111.value = sss.substr(0,3) + '0' + sss.substr(3);")
                            output.WriteLine("  		return true;")
                            output.WriteLine("	    }")

                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("		l0010111.value = '" & strDateConcate & "';")
                            output.WriteLine("		l0010111.focus();")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (l0010101.length >= 5 && l110l001) {")
                            output.WriteLine("		var mHour = l0010111.value.substr(0,2);")
                            output.WriteLine("		var mMinute = l0010111.value.substr(3,2);")
                            output.WriteLine("		var l0010101Check = mHour + " & strUniqID & "l01O1l01 + mMinute;")
                            output.WriteLine("		if (!" & strUniqID & "l1101101(l0010101Check)) {")
                            If bberrMessageVisible Then
                                output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                            End If
                            output.WriteLine("		    l0010111.value = '" & strDateConcate & "';")
                            output.WriteLine("			l0010111.focus();")
                            output.WriteLine("			return true; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	else {")
                            output.WriteLine("		if (l0010101.length == 2) { l0010111.value = l0010101+" + strUniqID & "l01O1l01; }")
                            output.WriteLine("		return true;")
                            output.WriteLine("	}")
                            output.WriteLine("	if (l0010101.length > 5 && l110l001) {")
                        End If

                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Time! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("		    l0010111.value = '" & strDateConcate & "';")
                        output.WriteLine("			l0010111.focus();")
                        output.WriteLine("			l0010111.select();")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                        output.WriteLine("else {")
                        output.WriteLine("	l0010111.value = l0010111.value.substr(0, (l0010101.length-1));")

                        output.WriteLine("	return false; }")
                        output.WriteLine("}")
                        output.WriteLine("}")
                        output.WriteLine("function " & strUniqID & "l1101101(objName) {")
                        output.WriteLine("	var l10111O1;")
                        output.WriteLine("	var l1011101;")
                        output.WriteLine("	var l101l101;")
                        output.WriteLine("	var l1010101;")
                        output.WriteLine("	var l1Ol0101;")
                        output.WriteLine("	var l1O10101;")
                        output.WriteLine("	var llO10101;")
                        output.WriteLine("	var llO1010l;")
                        output.WriteLine("	var xyu3HAET = false;")
                        output.WriteLine("	var l1O1010l = objName;")
                        output.WriteLine("	var yourBonnieWroteHacker = new Array('$', '^', '|', ';', '" & bbDelimiterChar & "');")
                        output.WriteLine("	var l101010l;")
                        output.WriteLine("	l10111O1 = objName;")
                        output.WriteLine("	if (l10111O1.length < 1) { return true; }")
                        output.WriteLine("	for (l101010l = 0; l101010l < yourBonnieWroteHacker.length; l101010l++) {")
                        output.WriteLine("		if (l10111O1.indexOf(yourBonnieWroteHacker[l101010l]) != -1) {")
                        output.WriteLine("			l1011101 = l10111O1.split(yourBonnieWroteHacker[l101010l]);")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMM24 Then
                            output.WriteLine("			if (l1011101.length != 2) {")
                            output.WriteLine("				" & strUniqID & "err = 1;")
                            output.WriteLine("				return false; }")
                            output.WriteLine("			else {")
                            output.WriteLine("				l101l101 = l1011101[0];")
                            output.WriteLine("				l1010101 = l1011101[1];}")
                            output.WriteLine("			xyu3HAET = true; }")
                            output.WriteLine("	}")
                            output.WriteLine("	if (xyu3HAET == false) {")
                            output.WriteLine("		if (l10111O1.length>5) {")
                            output.WriteLine("			l101l101 = l10111O1.substr(0, 2);")
                            output.WriteLine("			l1010101 = l10111O1.substr(2);}")
                            output.WriteLine("	}")
                            output.WriteLine("	strTemp = l101l101;")
                            output.WriteLine("	l101l101 = l1010101;")
                            output.WriteLine("	l1010101 = strTemp;")
                            output.WriteLine("	l1O10101 = parseInt(l101l101, 10);")
                            output.WriteLine("	if (isNaN(l1O10101)) {")
                            output.WriteLine("		" & strUniqID + "err = 2;")
                            output.WriteLine("		return false;}")
                        ElseIf bbformat = DateTimeFormats.HHMMSS12 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            output.WriteLine("			if (l1011101.length != 3) {")
                            output.WriteLine("				" & strUniqID + "err = 1;")
                            output.WriteLine("				return false; }")
                            output.WriteLine("			else {")
                            output.WriteLine("				l101l101 = l1011101[0];")
                            output.WriteLine("				l1010101 = l1011101[1];")
                            output.WriteLine("				l1Ol0101 = l1011101[2];}")
                            output.WriteLine("			xyu3HAET = true; }")
                            output.WriteLine("	}")
                            output.WriteLine("	if (xyu3HAET == false) {")
                            output.WriteLine("		if (l10111O1.length>8) {")
                            output.WriteLine("			l101l101 = l10111O1.substr(0, 2);")
                            output.WriteLine("			l1010101 = l10111O1.substr(2, 2);")
                            output.WriteLine("			l1Ol0101 = l10111O1.substr(4);}")
                            output.WriteLine("	}")
                            output.WriteLine("	strTemp = l101l101;")
                            output.WriteLine("	l101l101 = l1010101;")
                            output.WriteLine("	l1010101 = strTemp;")
                            output.WriteLine("	l1O10101 = parseInt(l101l101, 10);")
                            output.WriteLine("	if (isNaN(l1O10101)) {")
                            output.WriteLine("		" & strUniqID + "err = 2;")
                            output.WriteLine("		return false;}")
                            output.WriteLine("	llO1010l = parseInt(l1Ol0101, 10);")
                            output.WriteLine("	if (isNaN(llO1010l)) {")
                            output.WriteLine("		" & strUniqID & "err = 3;")
                            output.WriteLine("		return false;}")
                            output.WriteLine("	if (llO1010l > 59 || llO1010l < 0) {")
                            output.WriteLine("		" & strUniqID & "err = 4;")
                            output.WriteLine("		return false;}")
                        End If
                        output.WriteLine("	llO10101 = parseInt(l1010101, 10);")
                        If bbformat = DateTimeFormats.HHMM12 Or bbformat = DateTimeFormats.HHMMSS12 Then
                            output.WriteLine("	if (llO10101>12 || llO10101<0) {")
                        ElseIf bbformat = DateTimeFormats.HHMM24 Or bbformat = DateTimeFormats.HHMMSS24 Then
                            output.WriteLine("	if (llO10101>23 || llO10101<0) {")
                        End If
                        output.WriteLine("		" & strUniqID & "err = 5;")
                        output.WriteLine("		return false;}")
                        output.WriteLine("	if (l1O10101 > 59 || l1O10101 < 0) {")
                        output.WriteLine("		" & strUniqID & "err = 6;")
                        output.WriteLine("		return false;}")
                        output.WriteLine("	return true;")
                        output.WriteLine("}")
                    ElseIf bbformat = DateTimeFormats.YYYYMMDD _
                    Or bbformat = DateTimeFormats.MMDDYYYY _
                    Or bbformat = DateTimeFormats.DDMMYYYY _
                    Or bbformat = DateTimeFormats.MMDDYY _
                    Or bbformat = DateTimeFormats.DDMMYY Then

                        txtBox.Attributes.Add("onKeyUp", strUniqID + "l01101l1(this,this.value,event,false)")
                        txtBox.Attributes.Add("onBlur", strUniqID + "l01101l1(this,this.value,event,true)")
                        If bbDelimiterChar = "" Then bbDelimiterChar = "/"
                        If bbDelimiterChar.Length > 1 Then
                            bbDelimiterChar = Mid(bbDelimiterChar, 1, 1)
                        End If
                        output.WriteLine("var " + strUniqID + "l01O1l01 = '" & bbDelimiterChar & "';")

                        output.WriteLine("var " & strUniqID & "err = 0;")
                        output.WriteLine("function " & strUniqID & "l01101l1(l1110l01, l0110101, e, l11O1001) {")
                        output.WriteLine("var lO1O1l01 = (window.Event) ? e.which : e.keyCode;")
                        output.WriteLine("if (l1110l01.value.substr(l0110101.length - 1, 1) == " + strUniqID + "l01O1l01) {")
                        'month day separator
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("if (l0110101.length == 4) {")
                            output.WriteLine("l1110l01.value = '0' + l1110l01.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                            output.WriteLine("return false; }")
                            'day year separator
                            output.WriteLine("if (l0110101.length == 7) {")
                            output.WriteLine("l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " + strUniqID & "l01O1l01" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                        Else
                            output.WriteLine("if (l0110101.length == 2) {")
                            output.WriteLine("l1110l01.value = '0' + l1110l01.value" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                            output.WriteLine("return false; }")
                            'day year separator
                            output.WriteLine("if (l0110101.length == 5) {")
                            output.WriteLine("l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " + strUniqID & "l01O1l01" + IIf(bbDelimiterChar = ":", "+" + strUniqID & "l01O1l01", "") + ";")
                        End If
                        output.WriteLine("return false; }")
                        output.WriteLine("}")
                        If bbformat = DateTimeFormats.YYYYMMDD Or bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.DDMMYYYY Then
                            output.WriteLine("if (l0110101.length > 10) {")
                            output.WriteLine("    l1110l01.value =  l1110l01.value.substr(0, 10);")
                        Else
                            output.WriteLine("if (l0110101.length > 8) {")
                            output.WriteLine("    l1110l01.value =  l1110l01.value.substr(0, 8);")
                        End If
                        output.WriteLine("    return false;")
                        output.WriteLine("}")

                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (l0110101.length == 1 && parseInt(l1110l01.value, 10) > 1) {")
                            output.WriteLine("    l1110l01.value = '0' + l1110l01.value + " + strUniqID & "l01O1l01;")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (l0110101.length == 4 && parseInt(l1110l01.value.substr(3, 1), 10) > 1) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & strUniqID + "l01O1l01;")
                        Else
                            output.WriteLine("if (l0110101.length == 6 && parseInt(l1110l01.value.substr(5, 1), 10) > 1) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " + strUniqID & "l01O1l01;")
                        End If
                        output.WriteLine("    return false; }")

                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (l0110101.length == 2 && parseInt(l1110l01.value, 10) > 12) {")
                            output.WriteLine("  if (parseInt(l1110l01.value, 10) > 13) {")
                            output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " + strUniqID & "l01O1l01 + '0' + l1110l01.value.substr(1) +'" & bbDelimiterChar & "';")
                            output.WriteLine("  }else{")
                            output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " + strUniqID & "l01O1l01 + l1110l01.value.substr(1);}")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (l0110101.length == 5 && parseInt(l1110l01.value.substr(3), 10) > 12) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & strUniqID + "l01O1l01 + l1110l01.value.substr(4);")
                        Else
                            output.WriteLine("if (l0110101.length == 7 && parseInt(l1110l01.value.substr(5), 10) > 12) {")
                            output.WriteLine("  if (parseInt(parseInt(l1110l01.value.substr(5), 10), 10) > 13) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & strUniqID + "l01O1l01 + '0' + l1110l01.value.substr(6);")
                            output.WriteLine("  }else{")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & strUniqID + "l01O1l01 + l1110l01.value.substr(6);}")
                        End If
                        output.WriteLine("  return false; }")

                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (l0110101.length == 4 && parseInt(l1110l01.value.substr(3, 1), 10) > 3) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " + strUniqID + "l01O1l01;")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (l0110101.length == 1 && parseInt(l1110l01.value, 10) > 3) {")
                            output.WriteLine("    l1110l01.value = '0' + l1110l01.value + " + strUniqID + "l01O1l01;")
                        Else
                            output.WriteLine("if (l0110101.length == 9 && parseInt(l1110l01.value.substr(8, 1), 10) > 3) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 8) + '0' + l1110l01.value.substr(8);")
                        End If
                        output.WriteLine("    return false; }")
                        If bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("if (l0110101.length == 5 && parseInt(l1110l01.value.substr(3), 10) > 31) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & strUniqID + "l01O1l01 + l1110l01.value.substr(4);")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Or bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("if (l0110101.length == 2 && parseInt(l1110l01.value, 10) > 31) {")
                            output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " + strUniqID & "l01O1l01 + '0' + l1110l01.value.substr(1) +'" & bbDelimiterChar & "';")
                        Else
                            output.WriteLine("if (l0110101.length == 10 && parseInt(l1110l01.value.substr(8), 10) > 31) {")
                            output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 9);")
                        End If
                        output.WriteLine("    return false; }")


                        output.WriteLine("var l0lO1111 = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-';")
                        output.WriteLine("if (l0lO1111.indexOf(l0110101) " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= 1) {")
                        output.WriteLine("	l1110l01.value = l1110l01.value.substr(0, (l0110101.length-1));")

                        output.WriteLine("	return false; }")

                        output.WriteLine("if (lO1O1l01 == 8)")
                        output.WriteLine("	{ return false; }")
                        output.WriteLine("else {")
                        output.WriteLine("var l01O1111 = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                        output.WriteLine("if (l01O1111.indexOf(lO1O1l01) != -1) {")
                        output.WriteLine("	if (((l0110101.length < 8 && l11O1001) || (l0110101.length == 9 && l11O1001)) && (l0110101.length " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "=1)) {")
                        output.WriteLine("  	if (l0110101.length == 7) {")
                        If Not (bbformat = DateTimeFormats.MMDDYYYY Or bbformat = DateTimeFormats.DDMMYYYY) Then
                            output.WriteLine("  		var sss = l1110l01.value;")
                            output.WriteLine("  		l1110l01.value = sss.substr(0,6) + '0' + sss.substr(6);")
                            output.WriteLine("		    return false;")
                        End If
                        output.WriteLine("	    }else{")
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("  	if (l0110101.length == 9) {")
                            output.WriteLine("  		var sss = l1110l01.value;")
                            output.WriteLine("  		l1110l01.value = sss.substr(0,8) + '0' + sss.substr(8);")
                            output.WriteLine("		    return false;}")
                        End If
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("		    l1110l01.value = '" & strDateConcate & "';")
                        output.WriteLine("		    l1110l01.focus();")
                        output.WriteLine("		    return true;")
                        output.WriteLine("	    }")
                        output.WriteLine("	}")
                        output.WriteLine("	if (l0110101.length " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= 7 && l11O1001) {")
                        If bbformat = DateTimeFormats.MMDDYYYY Then
                            output.WriteLine("		var mMonth = l1110l01.value.substr(0,2);")
                            output.WriteLine("		var mDay = l1110l01.value.substr(3,2);")
                            output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                            output.WriteLine("		if (mYear.length <= 2 && l11O1001) {")
                            output.WriteLine("			var mToday = new Date();")
                            output.WriteLine("			var checkYear = mToday.getFullYear() + " & binYearGreaterThanPresentYear.ToString & ";")
                            output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                            output.WriteLine("			var mCheckYear = '20' + mYear;")
                            output.WriteLine("			if (mCheckYear " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                            output.WriteLine("			l1110l01.value = mMonth + " & strUniqID & "l01O1l01 + mDay + " & strUniqID & "l01O1l01 + mYear;")
                            output.WriteLine("		}")
                            output.WriteLine("		if (mYear.length < 4) {")
                        ElseIf bbformat = DateTimeFormats.MMDDYY Then
                            output.WriteLine("		var mMonth = l1110l01.value.substr(0,2);")
                            output.WriteLine("		var mDay = l1110l01.value.substr(3,2);")
                            output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                            output.WriteLine("		if (mYear.length < 2) {")
                        ElseIf bbformat = DateTimeFormats.DDMMYYYY Then
                            output.WriteLine("		var mMonth = l1110l01.value.substr(3,2);")
                            output.WriteLine("		var mDay = l1110l01.value.substr(0,2);")
                            output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                            output.WriteLine("		if (mYear.length <= 2 && l11O1001) {")
                            output.WriteLine("			var mToday = new Date();")
                            output.WriteLine("			var checkYear = mToday.getFullYear() + " & binYearGreaterThanPresentYear.ToString & ";")
                            output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                            output.WriteLine("			var mCheckYear = '20' + mYear;")
                            output.WriteLine("			if (mCheckYear " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                            output.WriteLine("			l1110l01.value = mDay + " & strUniqID & "l01O1l01 + mMonth + " & strUniqID & "l01O1l01 + mYear;")
                            output.WriteLine("		}")
                            output.WriteLine("		if (mYear.length < 4) {")
                        ElseIf bbformat = DateTimeFormats.DDMMYY Then
                            output.WriteLine("		var mMonth = l1110l01.value.substr(3,2);")
                            output.WriteLine("		var mDay = l1110l01.value.substr(0,2);")
                            output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                            output.WriteLine("		if (mYear.length < 2) {")
                        Else
                            output.WriteLine("		var mMonth = l1110l01.value.substr(5,2);")
                            output.WriteLine("		var mDay = l1110l01.value.substr(8,2);")
                            output.WriteLine("		var mYear = l1110l01.value.substr(0,4);")
                            output.WriteLine("		if (mYear.length < 4) {")
                        End If
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("			l1110l01.value = '" & strDateConcate & "';")
                        output.WriteLine("			l1110l01.focus();")
                        output.WriteLine("		}")
                        output.WriteLine("		var l0110101Check = mMonth + " & strUniqID + "l01O1l01 + mDay + " & strUniqID & "l01O1l01 + mYear;")
                        output.WriteLine("		if (!" & strUniqID & "l1101001(l0110101Check)) {")
                        If bberrMessageVisible Then
                            output.WriteLine("		alert('" & HttpUtility.JavaScriptStringEncode(IIf(ErrMsg = "", "Invalid Date! Please reenter.", ErrMsg)) & "');")
                        End If
                        output.WriteLine("			l1110l01.value = '" & strDateConcate & "';")
                        output.WriteLine("			l1110l01.focus();")
                        output.WriteLine("			return true; }")
                        output.WriteLine("		return true;")
                        output.WriteLine("	}")
                        output.WriteLine("	else {")
                        If bbformat = DateTimeFormats.YYYYMMDD Then
                            output.WriteLine("		if (l0110101.length == 4) { l1110l01.value = l0110101+" + strUniqID & "l01O1l01; }")
                            output.WriteLine("		if (l0110101.length == 7) { l1110l01.value = l0110101+" + strUniqID & "l01O1l01; }")
                        Else
                            output.WriteLine("		if (l0110101.length == 2) { l1110l01.value = l0110101+" + strUniqID & "l01O1l01; }")
                            output.WriteLine("		if (l0110101.length == 5) { l1110l01.value = l0110101+" + strUniqID & "l01O1l01; }")
                        End If
                        output.WriteLine("		return true;")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                        output.WriteLine("else {")
                        output.WriteLine("	l1110l01.value = l1110l01.value.substr(0, (l0110101.length-1));")

                        output.WriteLine("	return false; }")
                        output.WriteLine("}")
                        output.WriteLine("}")
                        output.WriteLine("function " & strUniqID & "l1101001(objName) {")
                        output.WriteLine("	var l10111O1;")
                        output.WriteLine("	var l1011101;")
                        output.WriteLine("	var l1010101;")
                        output.WriteLine("	var l101l101;")
                        output.WriteLine("	var l1O10101;")
                        output.WriteLine("	var l1Ol0101;")
                        output.WriteLine("	var llO10101;")
                        output.WriteLine("	var llO1010l;")
                        output.WriteLine("	var xyu3HAET = false;")
                        output.WriteLine("	var l1O1010l = objName;")
                        output.WriteLine("	var yourBonnieWroteHacker = new Array('$', '^', '|', ';', '" & bbDelimiterChar & "');")
                        output.WriteLine("	var l101010l;")
                        output.WriteLine("	var l1001101 = new Array(12);")
                        output.WriteLine("	l1001101[0] = 'Jan';")
                        output.WriteLine("	l1001101[1] = 'Feb';")
                        output.WriteLine("	l1001101[2] = 'Mar';")
                        output.WriteLine("	l1001101[3] = 'Apr';")
                        output.WriteLine("	l1001101[4] = 'May';")
                        output.WriteLine("	l1001101[5] = 'Jun';")
                        output.WriteLine("	l1001101[6] = 'Jul';")
                        output.WriteLine("	l1001101[7] = 'Aug';")
                        output.WriteLine("	l1001101[8] = 'Sep';")
                        output.WriteLine("	l1001101[9] = 'Oct';")
                        output.WriteLine("	l1001101[10] = 'Nov';")
                        output.WriteLine("	l1001101[11] = 'Dec';")
                        output.WriteLine("	l10111O1 = objName;")
                        output.WriteLine("	if (l10111O1.length < 1) { return true; }")
                        output.WriteLine("	for (l101010l = 0; l101010l < yourBonnieWroteHacker.length; l101010l++) {")
                        output.WriteLine("		if (l10111O1.indexOf(yourBonnieWroteHacker[l101010l]) != -1) {")
                        output.WriteLine("			l1011101 = l10111O1.split(yourBonnieWroteHacker[l101010l]);")
                        output.WriteLine("			if (l1011101.length != 3) {")
                        output.WriteLine("				" & strUniqID + "err = 1;")
                        output.WriteLine("				return false; }")
                        output.WriteLine("			else {")
                        output.WriteLine("				l1010101 = l1011101[0];")
                        output.WriteLine("				l101l101 = l1011101[1];")
                        output.WriteLine("				l1O10101 = l1011101[2]; }")
                        output.WriteLine("			xyu3HAET = true; }")
                        output.WriteLine("	}")
                        output.WriteLine("	if (xyu3HAET == false) {")
                        output.WriteLine("		if (l10111O1.length" & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "5) {")
                        output.WriteLine("			l1010101 = l10111O1.substr(0, 2);")
                        output.WriteLine("			l101l101 = l10111O1.substr(2, 2);")
                        output.WriteLine("			l1O10101 = l10111O1.substr(4); }")
                        output.WriteLine("	}")
                        output.WriteLine("	if (l1O10101.length == 2) { l1O10101 = '20' + l1O10101; }")
                        output.WriteLine("	strTemp = l1010101;")
                        output.WriteLine("	l1010101 = l101l101;")
                        output.WriteLine("	l101l101 = strTemp;")
                        output.WriteLine("	l1Ol0101 = parseInt(l1010101, 10);")
                        output.WriteLine("	if (isNaN(l1Ol0101)) {")
                        output.WriteLine("		" & strUniqID + "err = 2;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	llO10101 = parseInt(l101l101, 10);")
                        output.WriteLine("	if (isNaN(llO10101)) {")
                        output.WriteLine("		for (i = 0; i<12; i++) {")
                        output.WriteLine("			if (l101l101.toUpperCase() == l1001101[i].toUpperCase()) {")
                        output.WriteLine("				llO10101 = i+1;")
                        output.WriteLine("				l101l101 = l1001101[i];")
                        output.WriteLine("				i = 12; }")
                        output.WriteLine("		}")
                        output.WriteLine("		if (isNaN(llO10101)) {")
                        output.WriteLine("			" & strUniqID & "err = 3;")
                        output.WriteLine("			return false; }")
                        output.WriteLine("	}")
                        output.WriteLine("	llO1010l = parseInt(l1O10101, 10);")
                        output.WriteLine("	if (isNaN(llO1010l)) {")
                        output.WriteLine("		" & strUniqID & "err = 4;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if (llO10101" & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & "12 || llO10101<1) {")
                        output.WriteLine("		" & strUniqID & "err = 5;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if ((llO10101 == 1 || llO10101 == 3 || llO10101 == 5 || llO10101 == 7 || llO10101 == 8 || llO10101 == 10 || llO10101 == 12) && (l1Ol0101 " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 31 || l1Ol0101 < 1)) {")
                        output.WriteLine("		" & strUniqID & "err = 6;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if ((llO10101 == 4 || llO10101 == 6 || llO10101 == 9 || llO10101 == 11) && (l1Ol0101 " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 30 || l1Ol0101 < 1)) {")
                        output.WriteLine("		" & strUniqID & "err = 7;")
                        output.WriteLine("		return false;")
                        output.WriteLine("	}")
                        output.WriteLine("	if (llO10101 == 2) {")
                        output.WriteLine("		if (l1Ol0101 < 1) {")
                        output.WriteLine("			" & strUniqID & "err = 8;")
                        output.WriteLine("			return false;")
                        output.WriteLine("		}")
                        output.WriteLine("		if (" & strUniqID & "LeapYear(llO1010l) == true) {")
                        output.WriteLine("			if (l1Ol0101 " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 29) {")
                        output.WriteLine("				" & strUniqID & "err = 9;")
                        output.WriteLine("				return false;")
                        output.WriteLine("			}")
                        output.WriteLine("		}")
                        output.WriteLine("		else {")
                        output.WriteLine("			if (l1Ol0101 " & Chr(myYear.Text - 1 - CInt(myDay.Text / myNow / 10)) & " 28) {")
                        output.WriteLine("				" & strUniqID & "err = 10;")
                        output.WriteLine("				return false;")
                        output.WriteLine("			}")
                        output.WriteLine("		}")
                        output.WriteLine("	}")
                        output.WriteLine("	return true;")
                        output.WriteLine("}")
                        output.WriteLine("function " & strUniqID & "LeapYear(llO1010l) {")
                        output.WriteLine("	if (llO1010l % 100 == 0) {")
                        output.WriteLine("		if (llO1010l % 400 == 0) { return true; }")
                        output.WriteLine("	}else{")
                        output.WriteLine("		if ((llO1010l % 4) == 0) { return true; }")
                        output.WriteLine("	}")
                        output.WriteLine("	return false;")
                        output.WriteLine("}")
                    End If
                    output.WriteLine("function " + bDo)
                    output.WriteLine("{")
                    output.WriteLine("document.all('" + bTd + "').focus()")
                    output.WriteLine("document.all('" & strMainName & "')" & ".style.zIndex=120;")
                    output.WriteLine("document.all('" + bA1 + "').value=1;")
                    output.WriteLine("}")

                    output.WriteLine("function " + bOver)
                    output.WriteLine("{")
                    output.WriteLine("over=1;")
                    output.WriteLine("}")

                    output.WriteLine("function " + bOut)
                    output.WriteLine("{")
                    output.WriteLine("over=0;")
                    output.WriteLine("}")

                    output.WriteLine("</script>")

                    txtBox.RenderControl(output)
                End If
            Catch bbrr As Exception

            End Try
        End Sub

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
