Option Explicit On

Namespace StdFunction
    ''' <summary>
    ''' Shared helper that copies one DataRow's values into another row by column name.
    ''' </summary>
    Public Class Dataset

#Region "データセット関連"

        Public Shared Function CopyDataRow(ByVal BeforeRow As DataRow, ByVal AfterRow As DataRow)
            Dim i As Integer
            Dim ColumnsName As String
            For i = 0 To AfterRow.Table.Columns.Count - 1
                ColumnsName = AfterRow.Table.Columns(i).ColumnName
                ' Copies from AfterRow into BeforeRow; the names come from AfterRow's table, so
                ' BeforeRow's table needs every one of them.
                BeforeRow.Item(ColumnsName) = AfterRow.Item(ColumnsName)
            Next
        End Function
#End Region

    End Class
End Namespace
