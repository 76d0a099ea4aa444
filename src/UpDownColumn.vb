' Adds a DataGrid column whose item, alternating and edit cells each hold a single-selection
' ListBox, while the header cell shows HeaderText. InitializeCell adds the ListBox as the cell's
' first control and hooks the cell's DataBinding event. When the grid binds, cell_DataBinding
' applies the column's look settings to that ListBox, fills it from the DataSource field and
' selects the entry whose value equals the row's DataField value. DataSource and the member names
' must be set before the grid binds, because each cell reads them at that point.
Imports System.Web.UI.WebControls

Public Class UpDownColumn : Inherits Web.UI.WebControls.DataGridColumn

    'Property
    Dim strDataField As String = ""
    ''' <summary>
    ''' Field or column shown as each list entry's text; strValueMember names the one used as its
    ''' value.
    ''' </summary>
    Dim strDisplayMember As String = ""
    Dim strValueMember As String = ""

    ''' <summary>
    ''' Late-bound list source read at each cell's binding: a DataTable, or any enumerable of String
    ''' or DataRowView items.
    ''' </summary>
    Public DataSource As Object

    Public Property DataField() As String
        Get
            Return strDataField
        End Get
        Set(ByVal Value As String)
            strDataField = Value
        End Set
    End Property

    '
    Public Property DisplayMember() As String
        Get
            Return strDisplayMember
        End Get
        Set(ByVal Value As String)
            strDisplayMember = Value
        End Set
    End Property

    '
    Public Property ValueMember() As String
        Get
            Return strValueMember
        End Get
        Set(ByVal Value As String)
            strValueMember = Value
        End Set
    End Property

    '
    Private foreColor_t As System.Drawing.Color = System.Drawing.Color.Empty
    Private backColor_t As System.Drawing.Color = System.Drawing.Color.Empty

    Public Property ForeColor() As System.Drawing.Color
        Get
            Return foreColor_t
        End Get
        Set(ByVal Value As System.Drawing.Color)
            foreColor_t = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return backColor_t
        End Get
        Set(ByVal Value As System.Drawing.Color)
            backColor_t = Value
        End Set
    End Property

    '
    Dim borderColor_t As System.Drawing.Color = System.Drawing.Color.Empty
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return borderColor_t
        End Get
        Set(ByVal Value As System.Drawing.Color)
            borderColor_t = Value
        End Set
    End Property

    '
    Dim style As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return style
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            style = Value
        End Set
    End Property

    '
    Dim height_t As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Empty
    Public Property Height() As Unit
        Get
            Return height_t
        End Get
        Set(ByVal Value As Unit)
            height_t = Value
        End Set
    End Property

    '
    Dim rows_t As Integer = 0
    Public Property Rows() As Integer
        Get
            Return rows_t
        End Get
        Set(ByVal Value As Integer)
            rows_t = Value
        End Set
    End Property

    'Returns the text associated with this control.
    Dim strMemberToolTip As String = String.Empty
    Public Property ToolTip() As String
        Get
            Return Me.strMemberToolTip
        End Get
        Set(ByVal Value As String)
            strMemberToolTip = Value
        End Set
    End Property

    '
    Dim width_t As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Empty
    Public Property Width() As Unit
        Get
            Return width_t
        End Get
        Set(ByVal Value As Unit)
            width_t = Value
        End Set
    End Property


    Dim enabled_t As Boolean = True
    Public Property Enabled() As Boolean
        Get
            Return enabled_t
        End Get
        Set(ByVal Value As Boolean)
            enabled_t = Value
        End Set
    End Property

    '
    Dim visible_t As Boolean = True
    Public Property VisibleBox() As Boolean
        Get
            Return visible_t
        End Get
        Set(ByVal Value As Boolean)
            visible_t = Value
        End Set
    End Property

    '
    Dim fontBold As Boolean = False
    Public Property Font_Bold() As Boolean
        Get
            Return fontBold
        End Get
        Set(ByVal Value As Boolean)
            fontBold = Value
        End Set
    End Property

    '
    Dim fontItalic As Boolean = False
    Public Property Font_Italic() As Boolean
        Get
            Return fontItalic
        End Get
        Set(ByVal Value As Boolean)
            fontItalic = Value
        End Set
    End Property

    '
    Dim fontOverline As Boolean = False
    Public Property Font_Overline() As Boolean
        Get
            Return fontOverline
        End Get
        Set(ByVal Value As Boolean)
            fontOverline = Value
        End Set
    End Property

    '
    Dim fontStrikeout As Boolean = False
    Public Property Font_Strikeout() As Boolean
        Get
            Return fontStrikeout
        End Get
        Set(ByVal Value As Boolean)
            fontStrikeout = Value
        End Set
    End Property

    '
    Dim fontUnderline As Boolean = False
    Public Property Font_Underline() As Boolean
        Get
            Return fontUnderline
        End Get
        Set(ByVal Value As Boolean)
            fontUnderline = Value
        End Set
    End Property

    '
    Dim fontName As String = Nothing
    Public Property Font_Name() As String
        Get
            Return fontName
        End Get
        Set(ByVal Value As String)
            fontName = Value
        End Set
    End Property

    '
    Dim fontSize As FontUnit = FontUnit.Point(0)
    Public Property Font_Size() As FontUnit
        Get
            Return fontSize
        End Get
        Set(ByVal Value As FontUnit)
            fontSize = Value
        End Set
    End Property

    '
    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
        ' The base call runs first, so the ListBox added below is the cell's first control, which
        ' cell_DataBinding relies on.
        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim dataCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText
            Case ListItemType.Item, ListItemType.EditItem, ListItemType.AlternatingItem
                ' Only these item types set dataCell, so footer, pager and separator cells get
                ' neither a list nor the binding handler.
                dataCell = cell

                Dim upDownBox As New ListBox
                cell.Controls.Add(upDownBox)
        End Select

        If Not IsNothing(dataCell) Then
            AddHandler cell.DataBinding, AddressOf cell_DataBinding
        End If
    End Sub
    Private Sub cell_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs once per data cell as the grid binds it, so every row builds and fills its own
        ' ListBox.
        Dim cell As TableCell = CType(sender, TableCell)
        Dim item As DataGridItem = CType(cell.NamingContainer, DataGridItem)
        ' Finds the list by position, so it breaks if another control is put in front of it in the
        ' cell.
        Dim upDownBox As ListBox = CType(cell.Controls.Item(0), ListBox)

        With upDownBox
            .SelectionMode = ListSelectionMode.Single
            If Not Me.foreColor_t.Equals(System.Drawing.Color.Empty) Then .ForeColor = Me.foreColor_t
            If Not Me.backColor_t.Equals(System.Drawing.Color.Empty) Then .BackColor = Me.backColor_t
            If Not Me.borderColor_t.Equals(System.Drawing.Color.Empty) Then .BorderColor = Me.borderColor_t
            .BorderStyle = Me.style

            Dim service As New CommandService
            ' Hands the configured height to CommandService together with an 18-point value, and
            ' the configured width with the cell's width.
            .Height = service.Height(Me.height_t, Unit.Point(18))
            .Width = service.Width(Me.width_t, cell.Width)
            If Me.rows_t > 0 Then .Rows = Me.rows_t

            .ToolTip = Me.strMemberToolTip
            .Enabled = Me.enabled_t
            .Visible = Me.visible_t
            .Font.Bold = IIf(IsNothing(Me.fontBold), cell.Font.Bold, fontBold)
            .Font.Italic = IIf(IsNothing(Me.fontItalic), cell.Font.Italic, fontItalic)
            .Font.Overline = IIf(IsNothing(Me.fontOverline), cell.Font.Overline, fontOverline)
            .Font.Strikeout = IIf(IsNothing(Me.fontStrikeout), cell.Font.Strikeout, fontStrikeout)
            .Font.Underline = IIf(IsNothing(Me.fontUnderline), cell.Font.Underline, fontUnderline)
            ' fontName starts as Nothing, so the cell's font name is used unless Font_Name was
            ' set.
            .Font.Name = IIf(IsNothing(Me.fontName), cell.Font.Name, fontName)
            .Font.Size = IIf(Me.fontSize.Equals(FontUnit.Point(0)), cell.Font.Size, fontSize)

        End With
        Dim singleDataItem As Object
        Dim selected As ListItem
        Dim dataRow As DataRow
        Try
            ' Tests the runtime type name by substring with a case-sensitive compare; a null
            ' DataSource fails here, and the outer handler rethrows it.
            If InStr(Me.DataSource.GetType.ToString, "System.Data.DataTable", vbBinaryCompare) > 0 Then
                ' A DataTable source gets an empty first entry, so a row whose field matches no
                ' value can still show a blank choice.
                upDownBox.Items.Add(New ListItem(""))
                For Each dataRow In Me.DataSource.Rows
                    ' Each row's DisplayMember column becomes the entry text and its ValueMember
                    ' column the entry value, both converted to String.
                    selected = New ListItem(CType(dataRow(Me.strDisplayMember), String), CType(dataRow(Me.strValueMember), String))
                    upDownBox.Items.Add(selected)
                Next dataRow
            Else
                ' Other sources have no blank entry, and each item is checked by its exact runtime
                ' type name.
                For Each singleDataItem In Me.DataSource
                    Select Case singleDataItem.GetType.ToString
                        Case "System.String"
                            ' A plain string serves as both text and value, so DisplayMember and
                            ' ValueMember are not used here.
                            selected = New ListItem(CType(singleDataItem, String), CType(singleDataItem, String))
                            upDownBox.Items.Add(selected)
                        Case "System.Data.DataRowView"
                            Dim row As DataRowView = CType(singleDataItem, DataRowView)
                            selected = New ListItem(CType(row(Me.strDisplayMember), String), CType(row(Me.strValueMember), String))
                            upDownBox.Items.Add(selected)
                        Case Else
                            ' Any other item type stops the fill; entries already added stay in
                            ' the list.
                            Throw New Exception("Invalid DataSource type.")
                    End Select
                Next singleDataItem
            End If
            Try
                item = CType(cell.NamingContainer, DataGridItem)
                ' The row's DataField value is turned into a string and matched against entry
                ' values, so with value "3" the entry whose value is "3" gets selected.
                selected = upDownBox.Items.FindByValue(Convert.ToString(item.DataItem(Me.strDataField)))
            Catch e1 As Exception When TypeOf e1 Is IndexOutOfRangeException OrElse TypeOf e1 Is ArgumentException
                Throw New Exception("Specified DataField was not found.")
            Catch e2 As Exception
                ' Other failures are rethrown as a new Exception whose message is the text of the
                ' inner exception when there is one, else of the caught one.
                Throw New Exception(IIf(e2.InnerException Is Nothing, e2, e2.InnerException).ToString)
            End Try
            ' When no entry value matches, nothing is selected, and earlier selections are not
            ' cleared.
            If Not selected Is Nothing Then selected.Selected = True
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
