''' <summary>
''' The program's data: the Language table holding every label clsLanguageInfo reads, one row a
''' language, and the CopySetting table that frmCopySetting edits.
''' </summary>
Public Class dstShakeCall
    Inherits DataSet

    Public Sub New()
        MyBase.New("dstShakeCall")

        Dim tblLanguage As DataTable = Tables.Add("Language")
        For Each ColumnName As String In New String() { _
                "languageName", "extensionDefinition", "copyLimitation", "copyType", "noCopy", _
                "fullCapacity", "controlCapacity", "controlFiles", "targetFolda", "foldaControl", _
                "fileAddition", "foldaSelect", "fileDelete", "addCategory", "addExtension", _
                "moveToTheTop", "deleteItem", "addCopyOrigin", "deleteCopyOrigin", "searchOfFile", _
                "searchOfLowerFolda", "listClear", "fileSearch", "addTVItem", "delTVItem", _
                "moveTVItem", "renameTVItem"}
            tblLanguage.Columns.Add(ColumnName, GetType(String))
        Next

        'コピー設定 (copyType: 1 全容量, 2 制御容量, 3 制御ファイル, 4 非コピー / targetControl: 1 Fileの追加, 2 Fileの削除)
        Dim tblCopySetting As DataTable = Tables.Add("CopySetting")
        tblCopySetting.Columns.Add("copyType", GetType(Integer))
        tblCopySetting.Columns.Add("targetControl", GetType(Integer))
        tblCopySetting.Columns.Add("targetFolda", GetType(String))
        tblCopySetting.Columns.Add("quantity", GetType(Integer))
    End Sub
End Class
