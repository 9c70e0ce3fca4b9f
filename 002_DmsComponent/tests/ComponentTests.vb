Imports Janus.Windows.EditControls

Public Class ComponentTests

    ''' <summary>
    ''' Fills a 4 by 4 bitmap with one colour, so any pixel stands for the whole image.
    ''' </summary>
    Private Shared Function Solid(ByVal col As Color) As Bitmap
        Dim bmp As New Bitmap(4, 4)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(col)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Reads pixel (1, 1). Every image set in these tests is a Bitmap, so the cast holds.
    ''' </summary>
    Private Shared Function Pixel(ByVal pic As PictureBox) As Color
        Return CType(pic.Image, Bitmap).GetPixel(1, 1)
    End Function

    <Fact>
    Public Sub AdjustPictureBoxReplacesTheImageAndCancelEditRestoresIt()
        Dim pic As New AdjustPictureBox With {.Image = Solid(Color.FromArgb(100, 200, 27))}
        ' Edit keeps the current image. Each CancelEdit below restores that copy, even when called
        ' a second time.
        pic.Edit()
        pic.ChangeBrightness(20)
        Assert.Equal(Color.FromArgb(120, 220, 47).ToArgb(), Pixel(pic).ToArgb())
        ' This change works on the result of the last one: 120 + 50 = 170, 220 + 50 clips to 255,
        ' and 47 + 50 = 97.
        pic.ChangeBrightness(50)
        Assert.Equal(Color.FromArgb(170, 255, 97).ToArgb(), Pixel(pic).ToArgb())
        pic.CancelEdit()
        Assert.Equal(Color.FromArgb(100, 200, 27).ToArgb(), Pixel(pic).ToArgb())

        pic.ChangeContrast(50)
        ' The values match stretching each channel's distance from 128 by 1.5: 100 gives 86, 200
        ' gives 236, and 27 gives -23.5, which is clipped to 0.
        Assert.Equal(Color.FromArgb(86, 236, 0).ToArgb(), Pixel(pic).ToArgb())
        pic.CancelEdit()
        ' Red rises from 100 to about 150, with the range allowing for rounding, while green stays
        ' at 200.
        pic.ChangeCMY(100, 0, 0)
        Assert.InRange(CInt(Pixel(pic).R), 148, 152)
        Assert.Equal(200, CInt(Pixel(pic).G))
        pic.CancelEdit()
        ' Lowering the value by 100 takes the strongest channel, green, from 200 to 100, and red
        ' falls below 100 with it.
        pic.ChangeHSV(0, 0, -100)
        Assert.Equal(100, CInt(Pixel(pic).G))
        Assert.True(Pixel(pic).R < 100)
        ' The hue turns round the circle: 340 + 40 gives 20, an orange.
        pic.Image = Solid(Color.FromArgb(255, 0, 85))
        pic.ChangeHSV(40, 0, 0)
        ' At hue 20 with full saturation and value, red is 255, green is 255 * 20 / 60 = 85 and
        ' blue is 0. The bounds allow for rounding, and the pixel text serves as the failure
        ' message.
        Assert.True(Pixel(pic).G > 50 AndAlso Pixel(pic).B < 10, Pixel(pic).ToString())
    End Sub

    <Fact>
    Public Sub ChangeCMYLeavesBlackAndWhiteAlone()
        Dim pic As New AdjustPictureBox With {.Image = Solid(Color.White)}
        pic.ChangeCMY(100, 100, 100)
        Assert.Equal(Color.White.ToArgb(), Pixel(pic).ToArgb())
    End Sub

    <Fact>
    Public Sub ColorBarPaintsAGradientInStepsOnTheChosenChannels()
        ' At width 256, column x gets level x. With gFlg and bFlg off only red varies, so x = 100
        ' gives (100, 0, 0).
        Dim bar As New ColorBar With {.Width = 256, .Height = 4, .gFlg = False, .bFlg = False}
        bar.Edit()
        Assert.Equal(Color.FromArgb(100, 0, 0).ToArgb(), CType(bar.Image, Bitmap).GetPixel(100, 3).ToArgb())
        ' A step of 32 takes x = 100 down to 96, and green now follows red. The last column still
        ' reaches 255 rather than 224.
        bar.colorStep = 32
        bar.gFlg = True
        bar.Edit()
        Assert.Equal(Color.FromArgb(96, 96, 0).ToArgb(), CType(bar.Image, Bitmap).GetPixel(100, 0).ToArgb())
        Assert.Equal(Color.FromArgb(255, 255, 0).ToArgb(), CType(bar.Image, Bitmap).GetPixel(255, 0).ToArgb())
    End Sub

    ''' <summary>
    ''' Has the edit and upDateData members that DmsViewSelect calls on its views, and records each
    ''' call.
    ''' </summary>
    Public Class TestView
        Inherits UserControl
        Public Edited As Object()
        Public Updated As Boolean

        Public Sub edit(ByVal Dst As DataSet, ByVal iView As Object, ByVal owner As DmsViewSelect)
            Edited = New Object() {Dst, iView, owner}
        End Sub

        Public Function upDateData() As Boolean
            Updated = True
            Return True
        End Function
    End Class

    <Fact>
    Public Sub DmsViewSelectShowsOneViewOrTheBackground()
        Dim sel As New DmsViewSelect
        Dim dst As New DataSet
        Dim back As New Panel
        Dim viewA As New TestView
        Dim viewB As New TestView
        sel.Edit("owner", dst)
        sel.BackGroundAdd(back)
        sel.ViewAdd(viewA, "A")
        sel.ViewAdd(viewB, "B")
        ' Edit ran before ViewAdd, so the view received the dataset, the object passed to Edit,
        ' and the selector itself, in that order.
        Assert.Equal(New Object() {dst, "owner", sel}, viewA.Edited)
        ' Visible reads False for a control whose parent is not shown, so these checks need a
        ' shown form.
        Using frm As New Form
            frm.Controls.Add(sel)
            frm.Show()
            sel.ViewSelect("B")
            Assert.True(viewB.Visible)
            Assert.False(viewA.Visible OrElse back.Visible)
            ' A name with no view behind it shows the background panel and hides the view that was
            ' shown before.
            sel.ViewSelect("none")
            Assert.True(back.Visible)
            Assert.False(viewB.Visible)
            ' Only the named view is updated, and its result is returned. The background name
            ' gives False.
            Assert.True(sel.upDateData("A"))
            Assert.True(viewA.Updated)
            Assert.False(viewB.Updated)
            Assert.False(sel.upDateData("BackGround"))
        End Using
    End Sub

    ''' <summary>
    ''' Calls the protected OnKeyDown, so keys can be fed in without a keyboard.
    ''' </summary>
    Private Class KeyView
        Inherits DmsUserView
        Public Sub Press(ByVal key As Keys)
            OnKeyDown(New KeyEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub DmsUserViewMovesFocusOnItsKeysUnlessCancelled()
        Using frm As New Form
            Dim view As New KeyView
            Dim boxes() As TextBox = {New TextBox With {.TabIndex = 0}, New TextBox With {.TabIndex = 1, .Top = 30}}
            view.Controls.AddRange(boxes)
            frm.Controls.Add(view)
            frm.Show()
            view.ActiveControl = boxes(0)
            view.Press(Keys.Tab)
            Assert.Same(boxes(1), view.ActiveControl)
            ' On the last box, Tab moves nowhere, and focus does not wrap to the first box.
            view.Press(Keys.Tab)
            Assert.Same(boxes(1), view.ActiveControl)
            ' Setting the ByRef Cancel in MoveFocusPrev stops the move that Escape would make, so
            ' focus stays where it is.
            AddHandler view.MoveFocusPrev, Sub(ctl As Control, ByRef Cancel As Boolean) Cancel = True
            view.Press(Keys.Escape)
            Assert.Same(boxes(1), view.ActiveControl)
        End Using
    End Sub

    <Fact>
    Public Sub DmsUserViewMainRunsUntilEnter()
        Dim output As New StringWriter
        Dim oldIn As TextReader = Console.In
        Dim oldOut As TextWriter = Console.Out
        ' The single line feed ends Main's wait for Enter at once. The Finally restores the
        ' console streams even if Main throws.
        Console.SetIn(New StringReader(vbLf))
        Console.SetOut(output)
        Try
            DmsUserView.Main()
        Finally
            Console.SetIn(oldIn)
            Console.SetOut(oldOut)
        End Try
        Assert.Contains("Press the Enter key", output.ToString())
    End Sub

    <Fact>
    Public Sub ComboBoxHelpersAddEachNonEmptyTextOnce()
        Dim tbl As New DataTable
        tbl.Columns.Add("City")
        tbl.Rows.Add("Tokyo")
        tbl.Rows.Add("Osaka")
        tbl.Rows.Add(DBNull.Value)
        tbl.Rows.Add("")
        tbl.Rows.Add("Tokyo")
        Dim cmb As New UIComboBox
        cmb.Items.Add("old")
        Dim helper As New clsComboBox
        ' The old item is removed, then each row's text is added in row order, skipping DBNull,
        ' the empty string and the repeated Tokyo.
        helper.ItemIni(tbl.Select(), "City", cmb)
        Assert.Equal(New String() {"Tokyo", "Osaka"}, Enumerable.Range(0, cmb.Items.Count).Select(Function(i) cmb.Items(i).Text).ToArray())
        helper.ItemAdd("Osaka", cmb)
        helper.ItemAdd("Kobe", cmb)
        helper.ItemAdd("", cmb)
        ' Osaka is already there and the empty string is skipped, so only Kobe is added, at the
        ' end.
        Assert.Equal(3, cmb.Items.Count)
        Assert.Equal("Kobe", cmb.Items(2).Text)
    End Sub

    <Fact>
    Public Sub DataGridHelperAddsTheTableStyleAndColumns()
        Dim helper As New clsDataGrid With {.Dtset = New DataSet, .DtGrid = New DataGrid}
        ' TblStyleAdd makes both the Order table and a grid table style of that name. Each Clm
        ' call adds a data column and its column style.
        helper.TblStyleAdd("Order")
        helper.ClmStringAdd("Name", 80, HorizontalAlignment.Left)
        helper.ClmNumericAdd("Qty", "#,##0", 40)
        helper.ClmNumericAdd("Price", "#,##0", 40)
        helper.ClmCalculateAdd("Total", "Qty * Price", "#,##0", 60)
        Dim tbl As DataTable = helper.Dtset.Tables("Order")
        tbl.Rows.Add("Tea", 3, 120)
        ' The DataTable evaluates the expression itself: Qty 3 times Price 120 gives 360.
        Assert.Equal(360, tbl.Rows(0)("Total"))
        Dim style As DataGridTableStyle = helper.DtGrid.TableStyles("Order")
        Assert.Equal(4, style.GridColumnStyles.Count)
        Assert.True(style.GridColumnStyles("Name").ReadOnly)
        Assert.Equal("#,##0", CType(style.GridColumnStyles("Qty"), DataGridTextBoxColumn).Format)
    End Sub

    <Fact>
    Public Sub EncryptedDataSetFilesReadBackOnlyWithTheirKey()
        Dim filePath As String = Path.GetTempFileName()
        Dim source As New DataSet("Book")
        source.Tables.Add("Page").Columns.Add("Text")
        source.Tables("Page").Rows.Add("secret words")
        Dim key() As Byte = Enumerable.Range(1, 16).Select(Function(i) CByte(i)).ToArray()
        Dim writer As New clsDataSet With {.Dst = source, .BytKey = key, .BytIV = New Byte(15) {}}
        Assert.True(writer.WriteXmlSecurity(filePath))
        ' The message runs on a thread of its own; no other test may draw while it does.
        CType(GetType(clsDataSet).GetField("MsgThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(writer), Threading.Thread).Join()
        Assert.DoesNotContain("secret", File.ReadAllText(filePath))

        ' With ShowMessage off, the reader starts no message thread, so there is nothing to join.
        Dim reader As New clsDataSet With {.Dst = New DataSet, .BytKey = key, .BytIV = New Byte(15) {}, .ShowMessage = False}
        Assert.True(reader.ReadXmlSecurity(filePath))
        Assert.Equal("secret words", reader.Dst.Tables("Page").Rows(0)("Text"))

        Dim wrongKey As New clsDataSet With {.Dst = New DataSet, .BytKey = New Byte(15) {}, .BytIV = New Byte(15) {}, .ShowMessage = False}
        ' A different key gives False rather than an exception, and so does a clsDataSet with
        ' nothing set.
        Assert.False(wrongKey.ReadXmlSecurity(filePath))
        Assert.False(New clsDataSet().WriteXmlSecurity(filePath))
        File.Delete(filePath)
    End Sub

    <Fact>
    Public Sub SecurityEncodesToByteTextAndDecodesBack()
        Dim security As New clsSecurity
        Dim encoded As String = security.StringEncode("pass word")
        ' Each byte is written as a decimal number, with one space between numbers.
        Assert.Matches("^\d+( \d+)+$", encoded)
        ' Decoding adds a new line at the end of the text.
        Assert.Equal("pass word" & Environment.NewLine, security.StringDecode(encoded))
        ' Spaces at either end are ignored, and each number becomes one byte.
        Assert.Equal(New Byte() {1, 20, 255}, security.GetByteData(" 1 20 255 "))
    End Sub

    <Fact>
    Public Sub TreeViewHelperAddsSelectsAndRemovesPaths()
        Dim tv As New TreeView
        Dim helper As New clsTreeView
        Dim leaf As TreeNode = helper.NodeAddNormal(tv.Nodes, New String() {"A", "B", "C"})
        Assert.Equal("A\B\C", leaf.FullPath)
        ' The Revers methods take the path leaf first, so D is added under the existing A\B.
        Assert.Equal("A\B\D", helper.NodeAddRevers(tv.Nodes, New String() {"D", "B", "A"}).FullPath)
        Assert.Same(leaf, helper.NodeSelectNormal(tv.Nodes, New String() {"A", "B", "C"}))
        Assert.Same(leaf, helper.NodeSelectRevers(tv.Nodes, New String() {"C", "B", "A"}))
        ' A Nothing ends the walk at the node reached so far, and a name that is not found gives
        ' Nothing.
        Assert.Equal("A\B", helper.NodeSelectNormal(tv.Nodes, New String() {"A", "B", Nothing}).FullPath)
        Assert.Null(helper.NodeSelectNormal(tv.Nodes, New String() {"X", "B"}))
        Assert.Null(helper.NodeSelectRevers(tv.Nodes, New String() {"B", "X"}))
        Assert.False(helper.RemoveNormal(tv, New String() {"A", "X"}))

        ' Removing C keeps B, which still holds D. Removing D then also removes B and A, which are
        ' now childless, leaving the tree empty.
        Assert.True(helper.RemoveNormal(tv, New String() {"A", "B", "C"}))
        Assert.Equal(1, helper.NodeSelectNormal(tv.Nodes, New String() {"A", "B"}).Nodes.Count)
        Assert.True(helper.RemoveRevers(tv, New String() {"D", "B", "A"}))
        Assert.Equal(0, tv.Nodes.Count)
    End Sub

    <Fact>
    Public Sub SecurityImportDialogOpensWithItsButtonsAndImages()
        Using frm As New frmSecurityImport
            frm.Show()
            Dim button8 As UIButton = CType(frm.Controls("uiButton8"), UIButton)
            Assert.Equal(11, frm.Controls.Count)
            Assert.Equal(New Size(24, 24), button8.Image.Size)
            Assert.Equal(New Size(32, 32), CType(frm.Controls("uiButton9"), UIButton).ImageSize)
            Assert.Equal(ContentAlignment.MiddleRight, button8.TextAlign)
            ' The text is compared exactly, including its full-width digit.
            Assert.Equal("２項目 > 件数", button8.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertersAndCopyDataRow()
        ' 2 inches at 2.54 cm each is 5.08, checked to three decimal places.
        Assert.Equal(5.08F, orConvert.Unit.Length(2, orConvert.Unit.inch, orConvert.Unit.cm), 3)
        ' Noon at UTC+9.5 is 02:30 UTC, which is 21:30 on the day before at UTC-5.
        Assert.Equal(#12/31/2026 9:30:00 PM#, orConvert.Time.TimeZone(#1/1/2027 12:00:00 PM#, 9.5, -5))
        ' Going from cIDLW to cIDLE moves the clock a whole day forward.
        Assert.Equal(#1/1/2027 11:00:00 PM#, orConvert.Time.TimeZone(#12/31/2026 11:00:00 PM#, orConvert.Time.cIDLW, orConvert.Time.cIDLE))
        Dim oldCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' With the en-US culture the names come out in English. 22:05:09 at UTC+9 is 13:05:09 GMT.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Assert.Equal("Fri, 1 Jan 2027 13:05:09 GMT", orConvert.Time.HttpTimeString(#1/1/2027 10:05:09 PM#, 9))
        Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        Assert.Equal("Friday", orConvert.Time.GetWeekString(#1/1/2027#))
        Assert.Equal("January", orConvert.Time.GetMonthString(#1/1/2027#))

        Dim tbl As New DataTable
        tbl.Columns.Add("ID", GetType(Integer))
        tbl.Columns.Add("Name")
        Dim target As DataRow = tbl.Rows.Add(1, "old")
        ' Every value of the second row is copied into the first.
        StdFunction.Dataset.CopyDataRow(target, tbl.Rows.Add(2, "new"))
        Assert.Equal(New Object() {2, "new"}, target.ItemArray)
    End Sub
End Class
