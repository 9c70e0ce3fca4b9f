' Module-level helpers for drawing on a printed page. PrintDocumentSet and ChgPrintPaperSize pick
' the paper before printing, PrintStart switches the page to millimetres, and the FontWriteEx
' overloads place text through PrintText or PrintTextEx. Text positions and box sizes are given in
' tens of page units, so the text helpers multiply them by 10 before drawing and divide
' MeasureString results by 10 to match. GetPrtMargin reads the printer's device capabilities and
' reports its margins and paper size in millimetres. Several helpers change the Graphics transform
' and end with ResetTransform, so any transform a caller set beforehand is gone afterwards.
Imports System.Drawing
Imports System.Drawing.Printing

Public Module basPrintFunction
  
  ''' <summary>
  ''' Set by PrintStart; no method in this module reads it.
  ''' </summary>
  Public PrintFontName As String
  Public PrintPageNo As Integer=1
  ' 物理定数定義
  Private Declare Auto Function GetDeviceCaps Lib "gdi32.dll" (ByVal Phdc As IntPtr, ByVal cIndex As Integer) As Integer
  ' GetDeviceCaps関数のパラメータ
  Private Const PHYSICALOFFSETX As Integer = 112
  ''' <summary>
  ''' Offset from the sheet's top-left corner to the printable area, in device dots.
  ''' </summary>
  Private Const PHYSICALOFFSETY As Integer = 113
  ''' <summary>
  ''' Full sheet size in device dots, including the border the printer cannot reach.
  ''' </summary>
  Private Const PHYSICALWIDTH As Integer = 110
  Private Const PHYSICALHEIGHT As Integer = 111
  ''' <summary>
  ''' Printable area in dots (HORZRES, VERTRES) and in whole millimetres (HORZSIZE, VERTSIZE); their
  ''' ratio gives dots per millimetre.
  ''' </summary>
  Private Const HORZRES As Integer = 8
  Private Const VERTRES As Integer = 10
  Private Const HORZSIZE As Integer = 4
  Private Const VERTSIZE As Integer = 6
  
  ''' <summary>
  ''' Filled by GetPrtMargin with every field in millimetres; PhysicalWidth/Height hold the
  ''' printable area and PaperWidth/Height the whole sheet.
  ''' </summary>
  Public Structure PrintMargin
    Dim Top As Single
    Dim Left As Single
    Dim Right As Single
    Dim Bottom As Single
    Dim PaperWidth As Single
    Dim PaperHeight As Single
    Dim PhysicalWidth As Single
    Dim PhysicalHeight As Single
  End Structure
  
  ''' <summary>
  ''' Returns its argument unchanged, with no unit conversion.
  ''' </summary>
  Public Function getFontHight(ByVal Value As Single) As Single
    Return Value
  End Function
  
  ' 印字マージン取得
  Public Function GetPrtMargin(ByVal pe As PrintPageEventArgs) As PrintMargin
    Dim hdc As IntPtr
    Dim HorzSizeMm As Single
    Dim HorzResDot As Single
    Dim VertSizeMm As Single
    Dim VertResDot As Single
    Dim HorzRate As Single
    Dim VertRate As Single
    Dim PhyWidth As Single
    Dim PhyHeight As Single
    Dim Margin As PrintMargin
    
    ' The Graphics object must not be used for drawing while its HDC is held, so the handle is
    ' released before returning.
    hdc = pe.Graphics.GetHdc
    
    ' Dots per millimetre for each axis: 4760 dots over 200 mm gives 23.8. GetDeviceCaps reports
    ' whole millimetres, so the rate is approximate.
    HorzSizeMm = GetDeviceCaps(hdc, HORZSIZE)
    HorzResDot = GetDeviceCaps(hdc, HORZRES)
    VertSizeMm = GetDeviceCaps(hdc, VERTSIZE)
    VertResDot = GetDeviceCaps(hdc, VERTRES)
    ' 倍率
    HorzRate = HorzResDot / HorzSizeMm
    VertRate = VertResDot / VertSizeMm
    
    ' 物理原点
    Margin.Left = GetDeviceCaps(hdc, PHYSICALOFFSETX)
    Margin.Top = GetDeviceCaps(hdc, PHYSICALOFFSETY)
    ' Offset dots become millimetres: 119 dots / 23.8 = 5 mm left margin.
    Margin.Left = Margin.Left / HorzRate
    Margin.Top = Margin.Top / VertRate
    
    ' 用紙サイズ
    PhyWidth = GetDeviceCaps(hdc, PHYSICALWIDTH)
    PhyHeight = GetDeviceCaps(hdc, PHYSICALHEIGHT)
    ' Sheet width in millimetres: 4998 dots / 23.8 = 210 mm.
    Margin.PaperWidth = PhyWidth / HorzRate
    Margin.PaperHeight = PhyHeight / VertRate
    
    ' The right margin is what remains after the left margin and the printable width: 210 - 5 -
    ' 200 = 5 mm.
    Margin.Right = Margin.PaperWidth - Margin.Left - HorzSizeMm
    Margin.Bottom = Margin.PaperHeight - Margin.Top - VertSizeMm
    
    ' 実際の印刷可能サイズ
    Margin.PhysicalWidth = Margin.PaperWidth - (Margin.Left + Margin.Right)
    ' PhysicalWidth/Height therefore equal HORZSIZE/VERTSIZE, which is 200 mm in the example.
    Margin.PhysicalHeight = Margin.PaperHeight - (Margin.Top + Margin.Bottom)
    
    ' リリース
    pe.Graphics.ReleaseHdc(hdc)
    Return Margin
  End Function
  
  ' 単位変更
  Public Sub ChgUnit(ByVal e As PrintPageEventArgs, ByVal UnitType As System.Drawing.GraphicsUnit)
    ' MeasureString results and all later coordinates are in this unit, so set it before drawing.
    ' PrintStart sets millimetres.
    e.Graphics.PageUnit = UnitType
  End Sub
  
  ''' <summary>
  ''' Scans every size the printer offers. If several share the kind, the last one wins; if none
  ''' matches, the page settings stay as they were.
  ''' </summary>
  Public Sub ChgPrintPaperSize(ByVal PrintDocument As PrintDocument, ByVal PaperSize As PaperKind)
    Dim ps As PaperSize
    
    For Each ps In PrintDocument.PrinterSettings.PaperSizes
      If PaperSize = ps.Kind Then
        PrintDocument.DefaultPageSettings.PaperSize = ps
      End If
    Next
  End Sub
  
  ''' <summary>
  ''' Draws PrintStr in a box whose origin and size are in tens of page units, so x = 2.5 on a
  ''' millimetre page lands at 25 mm. A width or height of 0 means the string is measured and its
  ''' natural size used, so the box just fits the text. Text that overflows a given box wraps inside
  ''' it.
  ''' </summary>
  Private Sub PrintText(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal PrintStr As String, ByVal drawFont As Font, ByVal Color As Color, Optional ByVal DispWidth As Single = 0.0, Optional ByVal DispHeight As Single = 0.0, Optional ByVal stringAlignment As System.Drawing.StringAlignment = StringAlignment.Near, Optional ByVal lineAlignment As System.Drawing.StringAlignment = StringAlignment.Near)
    Dim drawBrush As New SolidBrush(Color)
    Dim drawStringFormat As New StringFormat
    If DispHeight = 0.0 Then
      ' MeasureString answers in page units, and dividing by 10 brings the size to the caller's
      ' scale before the box is multiplied back by 10.
      DispHeight = e.Graphics.MeasureString(PrintStr, drawFont).Height / 10
    End If
    If DispWidth = 0.0 Then
      DispWidth = e.Graphics.MeasureString(PrintStr, drawFont).Width / 10
    End If
    ' 座標x,y ※mm * 10
    Dim drawRectangle As System.Drawing.RectangleF = New RectangleF(x * 10, y * 10, DispWidth * 10, DispHeight * 10)
    drawStringFormat.Alignment = stringAlignment
    drawStringFormat.LineAlignment = lineAlignment
    
    e.Graphics.DrawString(PrintStr, drawFont, drawBrush, drawRectangle, drawStringFormat)
    drawBrush.Dispose()
    drawStringFormat.Dispose()
  End Sub
  
  ''' <summary>
  ''' Works like PrintText, except that a box narrower than the text's natural width squeezes the
  ''' text horizontally instead of wrapping it. A wider or zero width draws it at normal size.
  ''' </summary>
  Private Sub PrintTextEx(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal PrintStr As String, ByVal drawFont As Font, ByVal Color As Color, Optional ByVal DispWidth As Single = 0.0, Optional ByVal DispHeight As Single = 0.0, Optional ByVal stringAlignment As System.Drawing.StringAlignment = StringAlignment.Near, Optional ByVal lineAlignment As System.Drawing.StringAlignment = StringAlignment.Near)
    Dim drawBrush As New SolidBrush(Color)
    Dim drawStringFormat As New StringFormat
    Dim orgWidth As Single = e.Graphics.MeasureString(PrintStr, drawFont).Width / 10
    Dim fitRate As Single
    If DispHeight = 0.0 Then
      DispHeight = e.Graphics.MeasureString(PrintStr, drawFont).Height / 10
    End If
    If DispWidth = 0.0 Then
      DispWidth = e.Graphics.MeasureString(PrintStr, drawFont).Width / 10
    End If
    ' A natural width of 4.0 and a DispWidth of 3.0 give fitRate 0.75. A zero DispWidth was
    ' already replaced by the natural width, so it yields fitRate 1.
    If DispWidth < orgWidth Then
      fitRate = DispWidth / orgWidth
    Else
      fitRate = 1
    End If
    ' 座標x,y ※mm * 10
    Dim drawRectangle As System.Drawing.RectangleF = New RectangleF(x * 10 / fitRate, y * 10, DispWidth * 10 / fitRate, DispHeight * 10)
    ' X and the width were divided by fitRate, so after the x axis is scaled the box starts at
    ' x*10 and is DispWidth*10 wide: with 0.75, a 40-unit box shrinks to 30. ScaleTransform
    ' compounds with any transform already in place.
    e.Graphics.ScaleTransform(fitRate, 1)
    drawStringFormat.Alignment = stringAlignment
    drawStringFormat.LineAlignment = lineAlignment
    e.Graphics.DrawString(PrintStr, drawFont, drawBrush, drawRectangle, drawStringFormat)
    drawBrush.Dispose()
    drawStringFormat.Dispose()
    ' Resets to identity, which clears both this scale and any transform the caller had set.
    e.Graphics.ResetTransform()
  End Sub
  
  ''' <summary>
  ''' Stretches the glyphs by scaleX and scaleY and always draws in black. The position and box
  ''' sizes are divided by the scale so the box still lands at the unscaled coordinates: scaleX 2
  ''' and x 3 pass 1.5, drawn at 15 and scaled to 30. A zero box size stays zero and still means the
  ''' text is measured.
  ''' </summary>
  Public Sub FontWriteEx(ByVal e As PrintPageEventArgs, ByVal scaleX As Single, ByVal scaleY As Single, ByVal x As Single, ByVal y As Single, ByVal PrintStr As String, ByVal drowFont As Font, ByVal FitBox As Boolean, Optional ByVal DispWidth As Single = 0.0, Optional ByVal stringAlignment As System.Drawing.StringAlignment = StringAlignment.Near, Optional ByVal DispHeigth As Single = 0.0, Optional ByVal lineAlignment As System.Drawing.StringAlignment = StringAlignment.Near)
    e.Graphics.ScaleTransform(scaleX, scaleY)
    If FitBox Then
      PrintTextEx(e, x / scaleX, y / scaleY, PrintStr, drowFont, Color.Black, DispWidth / scaleX, DispHeigth / scaleY, stringAlignment, lineAlignment)
    Else
      PrintText(e, x / scaleX, y / scaleY, PrintStr, drowFont, Color.Black, DispWidth / scaleX, DispHeigth / scaleY, stringAlignment, lineAlignment)
    End If
    e.Graphics.ResetTransform()
  End Sub
  
  ''' <summary>
  ''' Unscaled variant that forwards straight to PrintText or PrintTextEx in the given colour.
  ''' </summary>
  Public Sub FontWriteEx(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal PrintStr As String, ByVal drowFont As Font, ByVal FitBox As Boolean, ByVal Color As Color, Optional ByVal DispWidth As Single = 0.0, Optional ByVal stringAlignment As System.Drawing.StringAlignment = StringAlignment.Near, Optional ByVal DispHeigth As Single = 0.0, Optional ByVal lineAlignment As System.Drawing.StringAlignment = StringAlignment.Near)
    If FitBox Then
      PrintTextEx(e, x, y, PrintStr, drowFont, Color, DispWidth, DispHeigth, stringAlignment, lineAlignment)
    Else
      PrintText(e, x, y, PrintStr, drowFont, Color, DispWidth, DispHeigth, stringAlignment, lineAlignment)
    End If
  End Sub
  
  ''' <summary>
  ''' Scaled variant with a caller-chosen colour; it divides by the scale and resets the transform
  ''' just like the black-only overload.
  ''' </summary>
  Public Sub FontWriteEx(ByVal e As PrintPageEventArgs, ByVal scaleX As Single, ByVal scaleY As Single, ByVal x As Single, _
                         ByVal y As Single, ByVal PrintStr As String, ByVal drowFont As Font, ByVal FitBox As Boolean, _
                         ByVal Color As Color, Optional ByVal DispWidth As Single = 0.0, _
                         Optional ByVal stringAlignment As System.Drawing.StringAlignment = StringAlignment.Near, _
                         Optional ByVal DispHeigth As Single = 0.0, _
                         Optional ByVal lineAlignment As System.Drawing.StringAlignment = StringAlignment.Near)
    e.Graphics.ScaleTransform(scaleX, scaleY)
    If FitBox Then
      PrintTextEx(e, x / scaleX, y / scaleY, PrintStr, drowFont, Color, DispWidth / scaleX, DispHeigth / scaleY, stringAlignment, lineAlignment)
    Else
      PrintText(e, x / scaleX, y / scaleY, PrintStr, drowFont, Color, DispWidth / scaleX, DispHeigth / scaleY, stringAlignment, lineAlignment)
    End If
    e.Graphics.ResetTransform()
  End Sub
  
  
  ''' <summary>
  ''' Each PrintPage event supplies its own Graphics, so call this in every page's handler before
  ''' drawing.
  ''' </summary>
  Public Sub PrintStart(ByVal e As PrintPageEventArgs, ByVal FontName As String)
    PrintFontName = FontName
    ChgUnit(e, GraphicsUnit.Millimeter)
  End Sub
  
  ''' <summary>
  ''' Selects the paper kind the same way ChgPrintPaperSize does, then sets the orientation and the
  ''' document name shown while printing. Call it before Print so these default page settings apply.
  ''' </summary>
  Public Sub PrintDocumentSet(ByVal printDocument As PrintDocument, ByVal paperSize As PaperKind, ByVal landscape As Boolean, ByVal documentName As String)
    Dim ps As PaperSize
    
    For Each ps In printDocument.PrinterSettings.PaperSizes
      If paperSize = ps.Kind Then
        printDocument.DefaultPageSettings.PaperSize = ps
      End If
    Next
    printDocument.DefaultPageSettings.Landscape = landscape
    printDocument.DocumentName = documentName
  End Sub
  
End Module
