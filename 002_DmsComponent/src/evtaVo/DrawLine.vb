' Static helpers that draw boxes, filled boxes and straight lines on a print page. Overloads that
' take a line width and an optional colour build a pen (black when no colour is given), pass it to
' the private writers and dispose it afterwards. Overloads that take a Pen use it as given and
' leave its disposal to the caller. Coordinates go straight to Graphics in the page's current
' unit, without the tenfold scaling the text helpers apply.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace evtaVo

 Public Class DrawLine
   
  ''' <summary>
  ''' Fills first and outlines second, so the border is drawn over the edge of the fill.
  ''' </summary>
  Public Shared Sub BoxFill(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single, ByVal PenColor As Color, ByVal FillColor As Color)
    Dim PenStyle As New Drawing.Pen(PenColor)
    PenStyle.Width = LineWidth
    PrintLineFill(e, X, Y, Width, Height, 0, FillColor)
    PrintLineBox(e, X, Y, Width, Height, PenStyle)
    PenStyle.Dispose()
  End Sub
  
  Public Shared Sub BoxFill(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single, ByVal FillColor As Color)
    Dim PenStyle As New Drawing.Pen(Color.Black)
    PenStyle.Width = LineWidth
    PrintLineFill(e, X, Y, Width, Height, 0, FillColor)    
    PrintLineBox(e, X, Y, Width, Height, PenStyle)
    PenStyle.Dispose()
  End Sub
  
  Public Shared Sub BoxFill(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal penStyle As Pen, ByVal FillColor As Color)
    PrintLineFill(e, X, Y, Width, Height, 0, FillColor)
    PrintLineBox(e, X, Y, Width, Height, penStyle)
  End Sub

  Public Shared Sub Box(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single, ByVal PenColor As Color)
    Dim PenStyle As New Drawing.Pen(PenColor)
    PenStyle.Width = LineWidth
    PrintLineBox(e, X, Y, Width, Height, PenStyle)
    PenStyle.Dispose()
  End Sub

  Public Shared Sub Box(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single)
    Dim PenStyle As New Drawing.Pen(Color.Black)
    PenStyle.Width = LineWidth
    PrintLineBox(e, X, Y, Width, Height, PenStyle)
    PenStyle.Dispose()
  End Sub

  Public Shared Sub Box(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal penStyle As Pen)
    PrintLineBox(e, X, Y, Width, Height, penStyle)
  End Sub
  
  ''' <summary>
  ''' Width and Height are offsets from the start point: the line runs from (X, Y) to (X+Width,
  ''' Y+Height). Width 0 therefore gives a vertical line and Height 0 a horizontal one.
  ''' </summary>
  Public Shared Sub Line(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single, ByVal PenColor As Color)
    Dim LineStyle As New Drawing.Pen(PenColor)
    LineStyle.Width = LineWidth
    LineWrite(e, X, Y, Width, Height, LineStyle)
    LineStyle.Dispose()
  End Sub
    
  Public Shared Sub Line(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal LineWidth As Single)
    Dim LineStyle As Drawing.Pen = New Pen(Color.Black)
    LineStyle.Width = LineWidth
    LineWrite(e, X, Y, Width, Height, LineStyle)
    LineStyle.Dispose()
  End Sub

  Public Shared Sub Line(ByVal e As PrintPageEventArgs, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal penStyle As Pen)
    LineWrite(e, X, Y, Width, Height, penStyle)
  End Sub

  Private Shared Sub LineWrite(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal penStyle As Pen)
    ' x 10, width 50, y 20 and height 0 draw a line from (10, 20) to (60, 20).
    Dim w As Single = x + width
    Dim h As Single = y + height
    e.Graphics.DrawLine(penStyle, x, y, w, h)
  End Sub

  Private Shared Sub PrintLineFill(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal Linewidth As Single, ByVal Color As Color)
    Dim drawBrush As New SolidBrush(Color)
    ' A new brush is created for each call and disposed right after the fill.
    e.Graphics.FillRectangle(drawBrush, x, y, width, height)
    drawBrush.Dispose()
  End Sub

  Private Shared Sub PrintLineBox(ByVal e As PrintPageEventArgs, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal penStyle As Pen)
    ' The pen stroke is centred on the rectangle's edge, so half of a thick line falls outside the
    ' given box.
    e.Graphics.DrawRectangle(penStyle, x, y, width, height)
  End Sub

 End Class

End Namespace
