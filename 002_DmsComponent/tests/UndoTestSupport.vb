<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' FlexUndo keeps its log in SettingFile beside the program; under the test host that is the
''' host's folder, so the folder is made there as the build makes it beside a program.
''' </summary>
Public Module UndoTestSupport
    Public ReadOnly LogPath As String = Path.Combine(Application.StartupPath, "SettingFile", "OpeRecord.dms")

    ''' <summary>A FlexUndo over dst that starts from an empty log.</summary>
    Public Function NewUndo(ByVal dst As DataSet) As FlexUndo
        Directory.CreateDirectory(Path.GetDirectoryName(LogPath))
        File.Delete(LogPath)
        Return New FlexUndo(dst)
    End Function

    ''' <summary>Groups and items: Sales[Tokyo[Bob, Ann], Osaka], Dev[Cid].</summary>
    Public Function NewSpiralData() As DataSet
        Dim dst As New DataSet
        Dim tblSpiral As DataTable = dst.Tables.Add("Spiral")
        tblSpiral.Columns.Add("SpiralID", GetType(Integer))
        tblSpiral.Columns.Add("SortID", GetType(Integer))
        tblSpiral.Columns.Add("SpiralName", GetType(String))
        tblSpiral.Columns.Add("ParentID", GetType(Integer))
        tblSpiral.Rows.Add(1, 1, "Sales", 0)
        tblSpiral.Rows.Add(2, 2, "Dev", 0)
        tblSpiral.Rows.Add(3, 1, "Tokyo", 1)
        tblSpiral.Rows.Add(4, 2, "Osaka", 1)
        Dim tblItem As DataTable = dst.Tables.Add("Item")
        tblItem.Columns.Add("ItemID", GetType(Integer))
        tblItem.Columns.Add("SortID", GetType(Integer))
        tblItem.Columns.Add("ItemName", GetType(String))
        tblItem.Columns.Add("SpiralID", GetType(Integer))
        tblItem.Rows.Add(1, 2, "Ann", 3)
        tblItem.Rows.Add(2, 1, "Bob", 3)
        tblItem.Rows.Add(3, 1, "Cid", 2)
        dst.AcceptChanges()
        Return dst
    End Function
End Module
