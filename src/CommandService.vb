Imports System.Web.UI.WebControls

''' <summary>
''' Sizes the columns' editors and reads the edited row's cell ID for DataGridCommands.
''' </summary>
Friend Class CommandService

    ''' <summary>
    ''' The height set on the column, or DefaultHeight when the column's is Unit.Empty.
    ''' </summary>
    Public Function Height(ByVal ColumnHeight As Unit, ByVal DefaultHeight As Unit) As Unit
        If ColumnHeight.Equals(Unit.Empty) Then Return DefaultHeight
        Return ColumnHeight
    End Function

    ''' <summary>
    ''' The width set on the column, or DefaultWidth when the column's is Unit.Empty.
    ''' </summary>
    Public Function Width(ByVal ColumnWidth As Unit, ByVal DefaultWidth As Unit) As Unit
        If ColumnWidth.Equals(Unit.Empty) Then Return DefaultWidth
        Return ColumnWidth
    End Function

    ''' <summary>
    ''' The UniqueID of the command row's first cell, as DeleteRow reads it.
    ''' </summary>
    Public Function ReturnText(ByVal SourceTable As System.Data.DataTable, ByVal e As DataGridCommandEventArgs) As String
        Return e.Item.Cells(0).UniqueID
    End Function

End Class
