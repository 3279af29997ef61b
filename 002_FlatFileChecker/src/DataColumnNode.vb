' Tree node for one data column: its label is the column's name, read through its TableColumn
' form. The icon depends on the column type, with File columns getting a different image from the
' others.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources
Public Class DataColumnNode
    Inherits TreeNode
    Friend Property Column() As DataColumn
    Friend Sub New(ByVal column As DataColumn)
        Me.Column = column
        Me.Text = CType(column, TableColumn).Name
        ' Expression, External and None share index 11. Any other column type leaves the node's
        ' default image indices untouched.
        Select Case column.ColumnType
            Case DataColumnType.File
                Me.ImageIndex = 13
                Me.SelectedImageIndex = 13
            Case DataColumnType.Expression
                Me.ImageIndex = 11
                Me.SelectedImageIndex = 11
            Case DataColumnType.External
                Me.ImageIndex = 11
                Me.SelectedImageIndex = 11
            Case DataColumnType.None
                Me.ImageIndex = 11
                Me.SelectedImageIndex = 11
        End Select
    End Sub

End Class
