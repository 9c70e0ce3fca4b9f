' Prints a single arrow or other sign character in a box, either through the plain text helpers or
' stretched so the glyph fills the box. A shared default font and colour, changeable through
' SignFont and SignColor, serve callers that pass none. Both Standard overloads keep only the
' first character and hand it to StandardBase. StandardBase takes coordinates in page units and
' divides them by 10 for FontWriteEx.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace evtaVo

 Public Class DrowSign
  Public Const Up As String = "↑"
  Public Const Down As String = "↓"
  Public Const Left As String = "←"
  Public Const Right As String = "→"
  
  ''' <summary>
  ''' Created once for the class and sized by orConvert.Unit.Length(12, point, mm) in millimetre
  ''' units. Replacing it through SignFont does not dispose the previous font.
  ''' </summary>
  Private Shared _SignFont As Font = New Font("ＭＳ 明朝", orConvert.Unit.Length(12, orConvert.Unit.point, orConvert.Unit.mm), FontStyle.Bold, GraphicsUnit.Millimeter)
  Private Shared _SignColor As Color = Color.Black
  
  Public Shared Property SignFont() As Font
    Get
      Return _SignFont
    End Get
    
    Set
      _SignFont = Value
    End Set
  End Property
  
  Public Shared Property SignColor() As Color
    Get
      Return _SignColor
    End Get
    
    Set
      _SignColor = Value
    End Set
  End Property
  
  Public Shared Sub Standard(ByVal e As PrintPageEventArgs, ByVal printSign As String, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal printFont As Font, ByVal printColor As Color, Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Center, Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Center, Optional ByVal FitBox As Boolean = True, Optional ByVal Scale As Single = 0.9)
    ' VB treats Nothing as equal to an empty string here, so both a null and an empty sign print
    ' nothing.
    If printSign = Nothing Then Exit Sub
    ' Only the first character is printed, so "→→" draws a single arrow.
    StandardBase(e, Microsoft.VisualBasic.Left(printSign, 1), X, Y, Width, Height, _
                 printFont, printColor, HorizontalAlignment, VerticalAlignment, FitBox, Scale)
  End Sub
  
  Public Shared Sub Standard(ByVal e As PrintPageEventArgs, ByVal printSign As String, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Center, Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Center, Optional ByVal FitBox As Boolean = True, Optional ByVal Scale As Single = 0.9)
    If printSign = Nothing Then Exit Sub
    StandardBase(e, Microsoft.VisualBasic.Left(printSign, 1), X, Y, Width, Height, _
                 DrowSign.SignFont, DrowSign.SignColor, HorizontalAlignment, VerticalAlignment, FitBox, Scale)
  End Sub
  
  Private Shared Sub StandardBase(ByVal e As PrintPageEventArgs, ByVal printSign As Char, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal printFont As Font, ByVal Color As Color, ByVal HorizontalAlignment As StringAlignment, ByVal VerticalAlignment As StringAlignment, ByVal FitBox As Boolean, ByVal Scale As Single)
    ' フォント幅比率（80%:0.8倍、120%:1.2倍）
    
    Dim downScaleFont As Font
    Dim downScaleFontWidth As Single
    Dim downScaleFontHeight As Single
    Dim orgsingleHight As Single
    Dim fontWidthRate As Single
    Dim rectF As RectangleF
    
    ' Without fitting, dividing X and the sizes by 10 undoes PrintText's tenfold scaling, so X =
    ' 25 still lands at 25 page units.
    If Not FitBox Then
        FontWriteEx(e, X / 10, Y / 10, printSign, printFont, False, Color, Width / 10, HorizontalAlignment, Height / 10, VerticalAlignment)
    Else
      ' ｻｲｽﾞ100%をFont.SizeとしてFontを作成
      downScaleFont = New Font(printFont.Name, Height * Scale, printFont.Style, GraphicsUnit.Millimeter)
      
      ' 100％の文字幅を計測
      downScaleFontWidth = e.Graphics.MeasureString(printSign, downScaleFont).Width
      downScaleFontHeight = e.Graphics.MeasureString(printSign, downScaleFont).Height
      
      ' The font's em size is Height*Scale, so a 5 mm box with Scale 0.9 uses a 4.5 mm font. Five
      ' percent of the glyph's measured height is added to Y to push it slightly down.
      orgsingleHight = downScaleFontHeight * 0.05
      
      ' フォント幅の比率を計算
      fontWidthRate = Width / downScaleFontWidth
      
      rectF = New RectangleF(X * 10 / fontWidthRate, Y * 10, downScaleFontWidth * 10 / fontWidthRate, downScaleFontHeight * 10)
      
      ' fontWidthRate stretches the glyph to exactly Width: a 4 mm box and a 5 mm measured glyph
      ' give 0.8. X and Width are divided by it so they land back at the requested place once the
      ' x axis is scaled.
      e.Graphics.ScaleTransform(fontWidthRate, 1)
      
      ' 印字処理(X,Y)座標,(width,height)幅,高さは10倍する
      FontWriteEx(e, X / 10 / fontWidthRate, (Y + orgsingleHight) / 10, printSign, downScaleFont, True, Color, Width / 10 / fontWidthRate, HorizontalAlignment, Height / 10, VerticalAlignment)
      e.Graphics.ResetTransform()
      ' Only the temporary font is disposed; the caller's font is left untouched.
      downScaleFont.Dispose()
      
    End If
  End Sub
  
 End Class
 
End Namespace
