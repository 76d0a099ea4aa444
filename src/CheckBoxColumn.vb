' Renders a DataGrid column that holds one CheckBox per data row and plain header text in the
' header. The column keeps its own styling and state fields and copies them onto each box twice:
' when the cell is created, and again when the cell binds. At bind time the box's Checked value is
' read from the row's DataItem by DataField. InitializeCell must run first, because it adds the
' box as the cell's first control and hooks the DataBinding handler that formatDataCell relies on.
#Region " Imports "

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region


#Region " CheckBoxColumn "
 
''' <summary>
''' Lets a designer toolbox emit the column as a server tag with the page's tag prefix in place of
''' {0}.
''' </summary>
<ToolboxData("<{0}:CheckBoxColumn runat=""server""></{0}:CheckBoxColumn>")> _
Public Class CheckBoxColumn
    Inherits DataGridColumn

#Region " Member Variables "
    ''' <summary>
    ''' Names the field read from each row's DataItem at bind time; if the lookup raises an
    ''' IndexOutOfRangeException or ArgumentException, binding fails with the "not found" exception.
    ''' </summary>
    Private _dataField As String = ""
#End Region

#Region " Attributes "
    Public Property DataField() As String
        Get
            Return Me._dataField
        End Get
        Set(Value As String)
            Me._dataField = Value
        End Set
    End Property

    ' CommonProperty
    Private _foreColor As System.Drawing.Color = System.Drawing.Color.Empty
    ''' <summary>
    ''' Color.Empty defaults mean "not set": only non-empty colors are copied onto the box, so an
    ''' unset color leaves the CheckBox's own value.
    ''' </summary>
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return Me._foreColor
        End Get
        Set(Value As System.Drawing.Color)
            Me._foreColor = Value
        End Set
    End Property

    Private _backColor As System.Drawing.Color = System.Drawing.Color.Empty
    Public Property BackColor() As System.Drawing.Color
        Get
            Return Me._backColor
        End Get
        Set(Value As System.Drawing.Color)
            Me._backColor = Value
        End Set
    End Property

    Private _borderColor As System.Drawing.Color = System.Drawing.Color.Empty
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return Me._borderColor
        End Get
        Set(Value As System.Drawing.Color)
            Me._borderColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the colors, BorderStyle and ToolTip are always copied, so these defaults overwrite
    ''' whatever the box had.
    ''' </summary>
    Private _borderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return Me._borderStyle
        End Get
        Set(Value As System.Web.UI.WebControls.BorderStyle)
            Me._borderStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Height and Width are not copied directly but passed to CommandService together with the
    ''' cell's own value.
    ''' </summary>
    Private _height As Unit = Unit.Empty
    Public Property Height() As System.Web.UI.WebControls.Unit
        Get
            Return Me._height
        End Get
        Set(Value As System.Web.UI.WebControls.Unit)
            Me._height = Value
        End Set
    End Property

    Private _toolTip As String = String.Empty
    Public Property ToolTip() As String
        Get
            Return Me._toolTip
        End Get
        Set(Value As String)
            Me._toolTip = Value
        End Set
    End Property

    Private _width As Unit = Unit.Empty
    Public Property Width() As System.Web.UI.WebControls.Unit
        Get
            Return Me._width
        End Get
        Set(Value As System.Web.UI.WebControls.Unit)
            Me._width = Value
        End Set
    End Property

    ' CheckBoxControl
    Private _enabled As Boolean = True
    Public Property Enabled() As Boolean
        Get
            Return Me._enabled
        End Get
        Set(Value As Boolean)
            Me._enabled = Value
        End Set
    End Property

    Private _visible As Boolean = True
    ''' <summary>
    ''' Affects only the check box; the column's own Visible, inherited from DataGridColumn, is
    ''' separate.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return Me._visible
        End Get
        Set(Value As Boolean)
            Me._visible = Value
        End Set
    End Property
#End Region

#Region " InitializeCell "
    Public Overrides Sub InitializeCell(cell As TableCell, columnIndex As Integer, itemType As ListItemType)
        MyBase.InitializeCell(cell, columnIndex, itemType)

        ' Stays Nothing for headers, footers and any other item type, so only Item,
        ' AlternatingItem and EditItem cells get the binding handler.
        Dim dataCell As Object = Nothing

        Select Case itemType
            Case ListItemType.Header
                ' Footer and separator cells match no case and get no content here.
                cell.Text = HeaderText
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                dataCell = cell
                Dim box As New CheckBox()
                Dim service As CommandService
                With box

                    ' CommonProperty
                    If Not Me._foreColor.Equals(System.Drawing.Color.Empty) Then
                        .ForeColor = Me._foreColor
                    End If

                    If Not Me._backColor.Equals(System.Drawing.Color.Empty) Then
                        .BackColor = Me._backColor
                    End If

                    If Not Me._borderColor.Equals(System.Drawing.Color.Empty) Then
                        .BorderColor = Me._borderColor
                    End If

                    .BorderStyle = Me._borderStyle
                    .ToolTip = Me._toolTip

                    service = New CommandService
                    .Height = service.Height(Me._height, cell.Height)
                    .Width = service.Width(Me._width, cell.Width)

                    ' CheckBoxControl
                    .Enabled = Me._enabled
                    .Visible = Me._visible
                End With
                ' The box is the first control added here, which formatDataCell depends on when it
                ' reads Controls(0).
                cell.Controls.Add(box)
        End Select

        If Not IsNothing(dataCell) Then
            ' Checked is set later, when the cell binds, since the row's data is not available
            ' while the cell is built.
            AddHandler cell.DataBinding, AddressOf formatDataCell
        End If
    End Sub

    Private Sub formatDataCell(sender As Object, e As EventArgs)
        Dim dataCell As TableCell = CType(sender, TableCell)
        ' The cell's NamingContainer is the DataGridItem whose DataItem holds the bound row.
        Dim source As DataGridItem = CType(dataCell.NamingContainer, DataGridItem)
        Dim service As CommandService

        ' Reapplying the styling here means property changes made after the cells were built, but
        ' before DataBind, still reach the box.
        With CType(dataCell.Controls(0), CheckBox)
            ' CommonProperty
            If Not Me._foreColor.Equals(System.Drawing.Color.Empty) Then
                .ForeColor = Me._foreColor
            End If

            If Not Me._backColor.Equals(System.Drawing.Color.Empty) Then
                .BackColor = Me._backColor
            End If

            If Not Me._borderColor.Equals(System.Drawing.Color.Empty) Then
                .BorderColor = Me._borderColor
            End If

            .BorderStyle = Me._borderStyle
            .ToolTip = Me._toolTip

            service = New CommandService
            .Height = service.Height(Me._height, dataCell.Height)
            .Width = service.Width(Me._width, dataCell.Width)

            ' CheckBoxControl
            .Enabled = Me._enabled
            .Visible = Me._visible

            Try
                ' CBool turns 1 into True and 0 into False; a value it cannot convert, such as
                ' DBNull, raises an error that the second handler turns into an unchecked box.
                .Checked = CBool(source.DataItem(Me._dataField))
            Catch e1 As Exception When TypeOf e1 Is IndexOutOfRangeException OrElse TypeOf e1 Is ArgumentException
                ' An IndexOutOfRangeException or an ArgumentException is taken to mean the field is
                ' missing from the row, so only these stop the bind. Every other error only clears the box.
                Throw New Exception("Specified DataField was not found.")
            Catch e2 As Exception
                .Checked = False
            End Try
        End With
    End Sub
#End Region

End Class
#End Region
