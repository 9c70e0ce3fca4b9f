' Builds a DataGrid's backing DataTable and its column styles together. Callers set Dtset and
' DtGrid first, then call TblStyleAdd, then add columns. The column methods work on DtTable and
' tblStyle, which hold the most recently added table and style.
Imports System.Data
Public Class clsDataGrid

    Public DtGrid As DataGrid
    Public Dtset As DataSet
    Private DtTable As DataTable
    Private tblStyle As DataGridTableStyle


    Public Sub TblStyleAdd(ByVal Str As String)
        'Add Table
        DtTable = Me.Dtset.Tables.Add(Str)
        'TableStyle設定
        tblStyle = New DataGridTableStyle
        ' The style only applies when MappingName matches the table name, so both use Str.
        tblStyle.MappingName = Str
        tblStyle.AlternatingBackColor = Color.FromArgb(240, 240, 240)
        tblStyle.HeaderForeColor = Color.FromArgb(255, 255, 255)
        tblStyle.HeaderBackColor = Color.FromArgb(0, 0, 0)
        tblStyle.HeaderFont = New Font("Tahoma", 9, FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtGrid.TableStyles.Add(tblStyle)
    End Sub
    ''' <summary>
    ''' Adds a String column shown read-only; NullText "" draws empty cells as blank.
    ''' </summary>
    Public Sub ClmStringAdd(ByVal Str As String, ByVal Width As Integer, ByVal Alignment As HorizontalAlignment)
        'Column
        DtTable.Columns.Add(Str, GetType(String))
        Dim clmStyle As New DataGridTextBoxColumn
        clmStyle.MappingName = Str
        clmStyle.HeaderText = Str
        clmStyle.Alignment = Alignment
        clmStyle.Width = Width
        clmStyle.ReadOnly = True
        clmStyle.NullText = ""
        tblStyle.GridColumnStyles.Add(clmStyle)
    End Sub
    ''' <summary>
    ''' Adds an Integer column drawn right-aligned and formatted with FormatString.
    ''' </summary>
    Public Sub ClmNumericAdd(ByVal Str As String, ByVal FormatString As String, ByVal Width As Integer)
        DtTable.Columns.Add(Str, GetType(Integer))
        Dim clmStyle As New DataGridTextBoxColumn
        clmStyle.MappingName = Str
        clmStyle.HeaderText = Str
        clmStyle.Alignment = HorizontalAlignment.Right
        clmStyle.Width = Width
        clmStyle.Format = FormatString         'フォーマットを追加※
        clmStyle.NullText = ""
        tblStyle.GridColumnStyles.Add(clmStyle)
    End Sub
    ''' <summary>
    ''' Adds an expression column that the DataTable computes from the Calculate expression, so its
    ''' values are derived and not entered.
    ''' </summary>
    Public Sub ClmCalculateAdd(ByVal Str As String, ByVal Calculate As String, ByVal FormatString As String, ByVal Width As Integer)
        '計算項目のカラムは#の項数で指定

        DtTable.Columns.Add(Str, GetType(Integer), Calculate)
        Dim clmStyle As New DataGridTextBoxColumn
        clmStyle.MappingName = Str
        clmStyle.HeaderText = Str
        clmStyle.Alignment = HorizontalAlignment.Right
        clmStyle.Width = Width
        clmStyle.Format = FormatString         'フォーマットを追加※
        clmStyle.NullText = ""
        tblStyle.GridColumnStyles.Add(clmStyle)

    End Sub

End Class
