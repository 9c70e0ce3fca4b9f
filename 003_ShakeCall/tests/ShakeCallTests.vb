<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Under the test host Application.StartupPath is the host's folder, so the tests put the shipped
''' data file there as the build puts it beside the program, and remove what they wrote.
''' </summary>
Public Class ShakeCallTests
    Implements IDisposable

    ''' <summary>
    ''' Main loads and saves the file at StartupPath, so the test copy must sit there, not in the
    ''' test's own folder.
    ''' </summary>
    Private ReadOnly DataPath As String = Path.Combine(Application.StartupPath, "ShakeCall.xml")
    ''' <summary>
    ''' The error-log helpers write here; Dispose deletes it so one test's log does not leak into
    ''' another's checks.
    ''' </summary>
    Private ReadOnly LogPath As String = Path.Combine(Application.StartupPath, "ErrLog.txt")
    ''' <summary>
    ''' clsLanguageInfo holds its data set and language as shared state for every label lookup, so
    ''' each test resets both in the constructor.
    ''' </summary>
    Private ReadOnly Dst As New dstShakeCall

    Public Sub New()
        ' Copies the shipped data file from the source folder four levels above the build output,
        ' overwriting any earlier copy, so every test starts from the same content.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "ShakeCall.xml"), DataPath, True)
        Dst.ReadXml(DataPath)
        clsLanguageInfo.Dst = Dst
        clsLanguageInfo.Language = "English"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(DataPath)
        File.Delete(LogPath)
    End Sub

    ''' <summary>Runs Main, and acts on the window it opens; a failed check closes the window.</summary>
    Private Sub RunMain(ByVal args() As String, ByVal act As Action(Of Form))
        Dim Failure As Exception = Nothing
        ' A Forms Timer ticks through the message loop, so its ticks run inside the dialog loop
        ' Main starts, on the UI thread.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' Polls until a visible form exists; the last one is the window
                                 ' Main has just opened.
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
                                 If frm Is Nothing Then Exit Sub
                                 ' Stopping before act keeps later ticks from running act again
                                 ' while it works or after it fails.
                                 tmr.Stop()
                                 Try
                                     act(frm)
                                 Catch ex As Exception
                                     ' An assert thrown inside a tick would not reach the test. It
                                     ' is kept and rethrown after Main returns, and closing the
                                     ' window lets Main return instead of waiting forever.
                                     Failure = ex
                                     frm.Close()
                                 End Try
                             End Sub
        tmr.Start()
        ' Main blocks until its window closes, so act must close it by a button or Close.
        basMain.Main(args)
        tmr.Dispose()
        If Failure IsNot Nothing Then Throw Failure
    End Sub

    Private Function SavedRow() As DataRow
        Dim Saved As New dstShakeCall
        ' A fresh data set reads the file back, so the asserts see what Main wrote to disk, not
        ' the in-memory rows.
        Saved.ReadXml(DataPath)
        Return Saved.Tables("CopySetting").Rows(0)
    End Function

    Private Function ShowDialogOn(ByVal dRow As DataRow) As frmCopySetting
        ' Show, not ShowDialog, keeps control with the test so it can drive the form directly. The
        ' callers' Using disposes it.
        Dim frm As New frmCopySetting With {.Dst = Dst, .dRow = dRow}
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub StartOpensDialogInFirstLanguageAndOkSavesTheChange()
        RunMain(New String() {}, Sub(dlg)
                                     Dim frm As frmCopySetting = CType(dlg, frmCopySetting)
                                     ' With no argument, Main takes the first Language row, which
                                     ' these texts show is English. The shipped row's copy type
                                     ' reads Control Capacity.
                                     Assert.Equal("Copy Type", frm.lblCopyType.Text)
                                     Assert.Equal("Control Capacity", frm.cmbCopyType.Text)
                                     ' Control Files maps to code 3. OK makes Main write the file,
                                     ' which SavedRow re-reads.
                                     frm.cmbCopyType.Text = "Control Files"
                                     frm.txtQuantity.Value = 40
                                     frm.btnOK.PerformClick()
                                 End Sub)
        Assert.Equal(3, SavedRow()("copyType"))
        Assert.Equal(40, SavedRow()("quantity"))
    End Sub

    <Fact>
    Public Sub StartInJapaneseAndCancelLeavesTheDataFile()
        ' The whole file text is compared, so Cancel must not rewrite the file at all.
        Dim Before As String = File.ReadAllText(DataPath)
        RunMain(New String() {"Japanese"}, Sub(dlg)
                                               Dim frm As frmCopySetting = CType(dlg, frmCopySetting)
                                               Assert.Equal("コピー種別", frm.lblCopyType.Text)
                                               Assert.Equal("フォルダ選択", frm.btnFoldaSelect.Text)
                                               frm.cmbCopyType.Text = "全容量"
                                               frm.btnCancel.PerformClick()
                                           End Sub)
        Assert.Equal(Before, File.ReadAllText(DataPath))
    End Sub

    <Fact>
    Public Sub StartWithoutItsDataFileLogsAndShowsTheError()
        ' Without the data file, ReadXml throws inside Main's Try. Main logs the exception, and
        ' the window the test sees is the error window, not the copy dialog.
        File.Delete(DataPath)
        Dim Shown As String = Nothing
        RunMain(New String() {}, Sub(dlg)
                                     Shown = dlg.Text
                                     dlg.Close()
                                 End Sub)
        Assert.Equal("エラー", Shown)
        ' The log names the missing file because the exception message carries its path.
        Assert.Contains("ShakeCall.xml", File.ReadAllText(LogPath))
    End Sub

    <Fact>
    Public Sub QuantityBoxAndUnitFollowTheCopyType()
        Using frm As frmCopySetting = ShowDialogOn(Dst.Tables("CopySetting").Rows(0))
            ' The shipped row is copy type 2 (Control Capacity) with target 1 (File Addition), so
            ' the quantity shows in MB stepping by 128. Control Files switches to Items stepping
            ' by 10, and Full Capacity or No Copy hide the box.
            Assert.Equal(4, frm.cmbCopyType.Items.Count)
            Assert.Equal("File Addition", frm.cmbTargetControl.Text)
            Assert.True(frm.txtQuantity.Visible)
            Assert.Equal("MB", frm.Label3.Text)
            Assert.Equal(128D, frm.txtQuantity.Increment)
            frm.cmbCopyType.Text = "Control Files"
            Assert.Equal("Items", frm.Label3.Text)
            Assert.Equal(10D, frm.txtQuantity.Increment)
            frm.cmbCopyType.Text = "Full Capacity"
            Assert.False(frm.txtQuantity.Visible)
            Assert.False(frm.Label3.Visible)
            frm.cmbCopyType.Text = "No Copy"
            Assert.False(frm.txtQuantity.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OkWritesEveryFieldIntoTheRowAndCancelWritesNone()
        ' The same row is edited twice. Cancel must leave the shipped 2, 1, Backup, 256; then OK
        ' writes 4 (No Copy), 2 (File Delete) and Archive, while quantity stays 256.
        Dim dRow As DataRow = Dst.Tables("CopySetting").Rows(0)
        For Each Ok As Boolean In New Boolean() {False, True}
            Using frm As frmCopySetting = ShowDialogOn(dRow)
                frm.cmbCopyType.Text = "No Copy"
                frm.cmbTargetControl.Text = "File Delete"
                frm.txtTargetFolda.Text = "Archive"
                If Ok Then frm.btnOK.PerformClick() Else frm.btnCancel.PerformClick()
            End Using
            If Not Ok Then Assert.Equal(New Object() {2, 1, "Backup", 256}, dRow.ItemArray)
        Next
        Assert.Equal(New Object() {4, 2, "Archive", 256}, dRow.ItemArray)
    End Sub

    <Fact>
    Public Sub EveryLabelComesFromTheCurrentLanguagesRow()
        ' Pairs each Language column with the function that should return it. moveToTheTop pairs
        ' with MoveTop, whose name differs from its column.
        Dim Labels As New Dictionary(Of String, Func(Of String)) From {
            {"extensionDefinition", AddressOf clsLanguageInfo.ExtensionDefinition},
            {"copyLimitation", AddressOf clsLanguageInfo.CopyLimitation},
            {"copyType", AddressOf clsLanguageInfo.CopyType},
            {"noCopy", AddressOf clsLanguageInfo.NoCopy},
            {"fullCapacity", AddressOf clsLanguageInfo.FullCapacity},
            {"controlCapacity", AddressOf clsLanguageInfo.ControlCapacity},
            {"controlFiles", AddressOf clsLanguageInfo.ControlFiles},
            {"targetFolda", AddressOf clsLanguageInfo.targetFolda},
            {"foldaControl", AddressOf clsLanguageInfo.FoldaControl},
            {"fileAddition", AddressOf clsLanguageInfo.FileAddition},
            {"foldaSelect", AddressOf clsLanguageInfo.FoldaSelect},
            {"fileDelete", AddressOf clsLanguageInfo.FileDelete},
            {"addCategory", AddressOf clsLanguageInfo.AddCategory},
            {"addExtension", AddressOf clsLanguageInfo.AddExtension},
            {"moveToTheTop", AddressOf clsLanguageInfo.MoveTop},
            {"deleteItem", AddressOf clsLanguageInfo.DeleteItem},
            {"addCopyOrigin", AddressOf clsLanguageInfo.AddCopyOrigin},
            {"deleteCopyOrigin", AddressOf clsLanguageInfo.DeleteCopyOrigin},
            {"searchOfFile", AddressOf clsLanguageInfo.SearchOfFile},
            {"searchOfLowerFolda", AddressOf clsLanguageInfo.SearchOfLowerFolda},
            {"listClear", AddressOf clsLanguageInfo.ListClear},
            {"fileSearch", AddressOf clsLanguageInfo.FileSearch},
            {"addTVItem", AddressOf clsLanguageInfo.AddTVItem},
            {"delTVItem", AddressOf clsLanguageInfo.DelTVItem},
            {"moveTVItem", AddressOf clsLanguageInfo.MoveTVItem},
            {"renameTVItem", AddressOf clsLanguageInfo.RenameTVItem}}
        ' Setting Language per row makes every function read that row, so each shipped language is
        ' checked against all 26 columns.
        For Each dRow As DataRow In Dst.Tables("Language").Rows
            clsLanguageInfo.Language = CStr(dRow("languageName"))
            For Each Label As KeyValuePair(Of String, Func(Of String)) In Labels
                Assert.Equal(dRow(Label.Key), Label.Value.Invoke())
            Next
        Next
        ' A language with no row gives Nothing rather than throwing.
        clsLanguageInfo.Language = "Klingon"
        Assert.Null(clsLanguageInfo.CopyType())
    End Sub

    <Fact>
    Public Sub CopyTypeAndTargetControlCodesMapBothWays()
        ' Codes follow the CopySetting note in dstShakeCall, copy types 1 to 4 and target controls
        ' 1 and 2. A code outside these gives Nothing, and text matching none gives 0.
        clsLanguageInfo.Language = "Japanese"
        Assert.Equal("制御ファイル", clsLanguageInfo.getCopyType(3))
        Assert.Equal("非コピー", clsLanguageInfo.getCopyType(4))
        Assert.Null(clsLanguageInfo.getCopyType(5))
        Assert.Equal(2, clsLanguageInfo.setCopyType("制御容量"))
        Assert.Equal(4, clsLanguageInfo.setCopyType("非コピー"))
        Assert.Equal(0, clsLanguageInfo.setCopyType("?"))
        Assert.Equal("Fileの削除", clsLanguageInfo.getTargetControl(2))
        Assert.Null(clsLanguageInfo.getTargetControl(3))
        Assert.Equal(1, clsLanguageInfo.setTargetControl("Fileの追加"))
        Assert.Equal(0, clsLanguageInfo.setTargetControl("?"))
    End Sub

    <Fact>
    Public Sub ErrorLogIsClearedWrittenReadAndCopied()
        Dim CopyPath As String = Path.Combine(Path.GetTempPath(), "ErrLogCopy.txt")
        File.Delete(CopyPath)
        ' Writing first shows that ErrFileInit clears an existing log, leaving a single line
        ' break.
        DeveloperFileWrite("old entry")
        ErrFileInit()
        Assert.Equal(vbCrLf, ErrFileRead())
        ' An entry is a Developer Information header, then the text and a blank line, so the file
        ' ends with the text and two line breaks.
        DeveloperFileWrite("disk full")
        Assert.Contains("Developer Information : ", ErrFileRead())
        Assert.EndsWith("disk full" & vbCrLf & vbCrLf, ErrFileRead())
        ErrFileCopy(CopyPath)
        Assert.Contains("disk full", File.ReadAllText(CopyPath))
        File.Delete(CopyPath)
        ' With the log file gone, ErrFileRead gives Nothing instead of throwing.
        File.Delete(LogPath)
        Assert.Null(ErrFileRead())
    End Sub

    <Fact>
    Public Sub SplitKeepsQuotedDelimitersAndUnescapesDoubledQuotes()
        ' Splits only outside double quotes, dropping the enclosing quotes and turning a doubled
        ' quote into one. The delimiter may be several characters; a trailing delimiter yields a
        ' last Nothing, and a Nothing input yields one empty string.
        Assert.Equal(New String() {"a", "b,c", "d"}, OrSplitStr("a,""b,c"",d", ","))
        Assert.Equal(New String() {"x""y", "z"}, OrSplitStr("""x""""y"",z", ","))
        Assert.Equal(New String() {"a", "b", "c"}, OrSplitStr("a<>b<>c", "<>"))
        Assert.Equal(New String() {"a", "b", Nothing}, OrSplitStr("a,b,", ","))
        Assert.Equal(New String() {""}, OrSplitStr(Nothing, ","))
    End Sub
End Class
