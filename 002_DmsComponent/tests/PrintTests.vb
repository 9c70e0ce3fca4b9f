''' <summary>
''' Draws on a white bitmap as on a page in pixels, and looks at where the ink lands.
''' </summary>
Public Class PrintTests
    ''' <summary>
    ''' The page and margin bounds cover the whole bitmap, so the print functions draw straight onto
    ''' it. The font is sized in pixels.
    ''' </summary>
    Private ReadOnly bmp As New Bitmap(400, 200)
    Private ReadOnly g As Graphics = Graphics.FromImage(bmp)
    Private ReadOnly e As New PrintPageEventArgs(g, New Rectangle(0, 0, 400, 200), New Rectangle(0, 0, 400, 200), New PageSettings)
    Private ReadOnly font As New Font(FontFamily.GenericSansSerif, 20, GraphicsUnit.Pixel)

    Public Sub New()
        ' Starting from white means Ink finds only what a test draws.
        g.Clear(Color.White)
    End Sub

    ''' <summary>The smallest rectangle holding every dark pixel.</summary>
    Private Function Ink() As Rectangle
        ' The bounds start inverted, so the first dark pixel sets all four. A brightness under 0.6
        ' counts black and also red, whose brightness is 0.5.
        Dim left As Integer = bmp.Width, top As Integer = bmp.Height, right As Integer = -1, bottom As Integer = -1
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.6 Then
                    left = Math.Min(left, x) : right = Math.Max(right, x)
                    top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        If right < 0 Then Return Rectangle.Empty
        ' Right and bottom are exclusive, so one dark pixel at (5, 5) gives a 1 by 1 rectangle. If
        ' there is no dark pixel, the result is Rectangle.Empty.
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    <Fact>
    Public Sub PrintFunctionsSetUpThePageAndWriteText()
        ' PrintStart keeps the font name and sets the page unit to millimetres. ChgUnit then
        ' switches to pixels for the checks.
        PrintStart(e, "Serif")
        Assert.Equal("Serif", PrintFontName)
        Assert.Equal(GraphicsUnit.Millimeter, g.PageUnit)
        ChgUnit(e, GraphicsUnit.Pixel)

        ' The ink starts near (100, 50) for the position (10, 5), which is ten pixels for each
        ' unit given.
        FontWriteEx(e, 10, 5, "W", font, False, Color.Black)
        Dim plain As Rectangle = Ink()
        Assert.InRange(plain.Left, 100, 115)
        Assert.InRange(plain.Top, 50, 65)
        g.Clear(Color.White)
        ' Scales of 2 and 1 double the width of the same W and keep its starting point.
        FontWriteEx(e, 2, 1, 10, 5, "W", font, False)
        Assert.InRange(Ink().Width, plain.Width * 2 - 4, plain.Width * 2 + 4)
        Assert.InRange(Ink().Left, 100, 115)
        g.Clear(Color.White)
        FontWriteEx(e, 1, 1, 10, 5, "WWWW", font, True, Color.Black, 3)
        Assert.InRange(Ink().Right, 100, 132)
        ' getFontHight gives 12.5 back unchanged here.
        Assert.Equal(12.5F, getFontHight(12.5F))

        Dim doc As New PrintDocument
        PrintDocumentSet(doc, PaperKind.A4, True, "Report")
        ' Setting the paper size again keeps the landscape setting and the document name set
        ' before.
        ChgPrintPaperSize(doc, PaperKind.A4)
        Assert.True(doc.DefaultPageSettings.Landscape)
        Assert.Equal("Report", doc.DocumentName)
    End Sub

    <Fact>
    Public Sub PrinterMarginsComeFromTheDeviceCaps()
        ' The bitmap's device reports 5 mm margins on an A4 page of 210 by 297 mm, so the
        ' printable width is 210 - 5 - 5 = 200.
        Dim margin As PrintMargin = GetPrtMargin(e)
        Assert.Equal(5.0F, margin.Left, 1)
        Assert.Equal(5.0F, margin.Top, 1)
        Assert.Equal(210.0F, margin.PaperWidth, 1)
        Assert.Equal(297.0F, margin.PaperHeight, 1)
        Assert.Equal(5.0F, margin.Right, 1)
        Assert.Equal(200.0F, margin.PhysicalWidth, 1)
    End Sub

    <Fact>
    Public Sub NumbersAreRightAlignedWithAMarkerForANegative()
        ' Numbers are right-aligned in the box from x 10 to 310, so the last digit ends near 300.
        evtaVo.PrintString.Number(e, 123, 10, 10, 300, 40, font)
        Dim positive As Rectangle = Ink()
        Assert.InRange(positive.Right, 290, 311)
        g.Clear(Color.White)
        evtaVo.PrintString.Number(e, -123, 10, 10, 300, 40, font)
        Assert.InRange(Ink().Left, 10, 20)
        ' Past the marker, only the digits are drawn: the marker replaces the minus.
        g.FillRectangle(Brushes.White, 0, 0, 100, 200)
        Assert.Equal(positive, Ink())

        g.Clear(Color.White)
        evtaVo.PrintString.StrNumber(e, "45", 10, 10, 300, 40, font)
        Dim digits As Rectangle = Ink()
        g.Clear(Color.White)
        ' For a number given as text, the minus mark is drawn just before the digits, well to the
        ' right of the box start.
        evtaVo.PrintString.StrNumber(e, "-45", 10, 10, 300, 40, font)
        Assert.True(Ink().Left < digits.Left)
        Assert.True(Ink().Left > 150)
        g.Clear(Color.White)
        evtaVo.PrintString.StrNumber(e, "-45", 10, 10, 300, 40, font, True, Color.Black, ReplaceSign:=False)
        Assert.True(Ink().Left < digits.Left)
    End Sub

    <Fact>
    Public Sub StandardPrintsAcrossOrOneCharacterARowDown()
        ' Drawn across, the ink is more than twice as wide as it is high. Drawn down, with one
        ' character per row starting at the box top, it is more than twice as high as it is wide.
        evtaVo.PrintString.Standard(e, "ABC", 10, 10, 200, 40, font, True)
        Dim across As Rectangle = Ink()
        Assert.True(across.Width > across.Height * 2)
        g.Clear(Color.White)
        evtaVo.PrintString.Standard(e, "ABC", 10, 10, 40, 150, font, False, Color.Black)
        Dim down As Rectangle = Ink()
        Assert.True(down.Height > down.Width * 2)
        Assert.InRange(down.Top, 10, 20)
    End Sub

    <Fact>
    Public Sub LayoutSpreadsCharactersOverTheBox()
        ' The two characters spread from the box's left edge at 10 to near its right edge at 310.
        evtaVo.PrintString.Layout(e, "AB", 10, 10, 300, 40, font, True)
        Assert.InRange(Ink().Left, 10, 20)
        Assert.InRange(Ink().Right, 280, 312)
        g.Clear(Color.White)
        evtaVo.PrintString.Layout(e, "AB", 10, 10, 40, 150, font, False, Color.Black)
        Assert.InRange(Ink().Height, 120, 160)
        ' A single character starts at the box's start, across and down.
        g.Clear(Color.White)
        evtaVo.PrintString.Layout(e, "A", 10, 10, 300, 40, font, True)
        Assert.InRange(Ink().Left, 10, 20)
        g.Clear(Color.White)
        evtaVo.PrintString.Layout(e, "A", 10, 10, 40, 150, font, False)
        Assert.InRange(Ink().Top, 10, 20)
    End Sub

    <Fact>
    Public Sub LayoutWithBlankLeavesTheMarginsEmpty()
        ' A blank of 50 on each side keeps the ink between about 60 and 260.
        evtaVo.PrintString.LayoutWithBlank(e, "AB", 10, 10, 300, 40, font, True, 50.0F)
        Assert.InRange(Ink().Left, 60, 70)
        Assert.InRange(Ink().Right, 230, 262)
        ' A string too wide for the space between the margins is squeezed into it.
        g.Clear(Color.White)
        ' The box runs from 10 to 110, so 20 on each side leaves 30 to 90, and the eight Ws are
        ' squeezed into that space.
        evtaVo.PrintString.LayoutWithBlank(e, "WWWWWWWW", 10, 10, 100, 40, font, True, 20.0F)
        Assert.InRange(Ink().Left, 20, 35)
        Assert.InRange(Ink().Right, 70, 92)
        Dim isRed As Func(Of Boolean) = Function() Enumerable.Range(0, 400).Any(Function(x) Enumerable.Range(0, 200).Any(Function(y) bmp.GetPixel(x, y).R > 150 AndAlso bmp.GetPixel(x, y).G < 100))
        g.Clear(Color.White)
        evtaVo.PrintString.LayoutWithBlank(e, "AB", 10, 10, 300, 40, font, True, 50.0F, Color.Red)
        Assert.InRange(Ink().Left, 60, 70)
        Assert.True(isRed())

        g.Clear(Color.White)
        ' The Boolean overload chooses gaps. With True the ink starts past 60; with False the
        ' characters fill the box from edge to edge.
        evtaVo.PrintString.LayoutWithBlank(e, "AB", 10, 10, 300, 40, font, True, True)
        Dim gaps As Rectangle = Ink()
        Assert.True(gaps.Left > 60)
        g.Clear(Color.White)
        evtaVo.PrintString.LayoutWithBlank(e, "AB", 10, 10, 300, 40, font, True, False, Color.Red)
        Assert.True(isRed())

        ' Without gaps the characters run from the start of the box to its far edge.
        g.Clear(Color.White)
        evtaVo.PrintString.LayoutWithBlank(e, "ABC", 10, 10, 60, 40, font, True, False)
        Assert.InRange(Ink().Left, 10, 20)
        Assert.InRange(Ink().Right, 60, 71)
        g.Clear(Color.White)
        evtaVo.PrintString.LayoutWithBlank(e, "ABC", 10, 10, 40, 150, font, False, False)
        Assert.InRange(Ink().Top, 10, 20)
        Assert.InRange(Ink().Bottom, 140, 161)
    End Sub

    <Fact>
    Public Sub ShapesSignsAndMeasures()
        ' With a line width of 2, the left edge at x 10 is black and the middle stays white.
        ' BoxFill draws the border red and fills the inside blue.
        evtaVo.DrawLine.Box(e, 10, 10, 100, 50, 2)
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(10, 30).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(50, 30).ToArgb())
        evtaVo.DrawLine.BoxFill(e, 200, 10, 100, 50, 2, Color.Red, Color.Blue)
        Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(250, 30).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(200, 30).ToArgb())
        ' The line runs from (10, 150), 300 across and 0 down, so x 160 on it is green.
        evtaVo.DrawLine.Line(e, 10, 150, 300, 0, 2, Color.Green)
        Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(160, 150).ToArgb())

        g.Clear(Color.White)
        ' SignFont and SignColor are shared settings, so they are put back at the end for other
        ' tests.
        Dim oldFont As Font = evtaVo.DrowSign.SignFont
        evtaVo.DrowSign.SignFont = New Font(FontFamily.GenericSansSerif, 40, GraphicsUnit.Pixel)
        evtaVo.DrowSign.SignColor = Color.Red
        evtaVo.DrowSign.Standard(e, evtaVo.DrowSign.Up, 50, 50, 40, 60, StringAlignment.Center, StringAlignment.Center, False)
        Dim red As Integer = 0
        For x As Integer = 0 To 399
            For y As Integer = 0 To 199
                If bmp.GetPixel(x, y).R > 150 AndAlso bmp.GetPixel(x, y).G < 100 Then red += 1
            Next
        Next
        Assert.True(red > 10)
        evtaVo.DrowSign.SignColor = Color.Black
        evtaVo.DrowSign.SignFont = oldFont

        Dim measured As SizeF = g.MeasureString("Width", font)
        ' StringWidth and StringHeight give 0.87 and 0.82 of MeasureString's width and height,
        ' checked to two decimal places.
        Assert.Equal(measured.Width * 0.87F, evtaVo.Measure.StringWidth(e, "Width", font), 2)
        Assert.Equal(measured.Height * 0.82F, evtaVo.Measure.StringHeight(e, "Width", font), 2)
    End Sub
End Class
