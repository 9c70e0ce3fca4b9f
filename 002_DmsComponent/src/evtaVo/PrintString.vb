Option Strict Off
Option Explicit On 

Imports System.Drawing.Printing
Imports System.Drawing

Namespace evtaVo
''' <summary>
''' Has only shared members, so it is used without creating an instance.
''' </summary>
Public Class PrintString

    '符号として使用する文字列（▲）
    Private Const signString As String = "▲"
    '符号の大きさ倍率
    Private Const signSize As Double = 0.6

#Region " Number"

    ''' <summary>
    ''' Prints a Long right-aligned across the box. With ReplaceSign and a negative value it draws
    ''' the number first without its minus, then the ▲ marker in a smaller font. The marker call
    ''' must come after the number, because printFont is replaced for it.
    ''' </summary>
    Public Shared Sub Number(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                            ByVal printNumber As Long, _
                            ByVal X As Single, _
                            ByVal Y As Single, _
                            ByVal Width As Single, _
                            ByVal Height As Single, _
                            ByVal printFont As System.Drawing.Font, _
                            Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal ReplaceSign As Boolean = True)

        Dim g As Graphics = e.Graphics
        Dim signWidth As Single

        ' Negating Long.MinValue overflows, since it has no positive Long; any other negative
        ' value is printed as its absolute value, so -1234 prints as 1234.
        If ReplaceSign AndAlso printNumber < 0 Then

            ' With Option Strict Off the Long is measured as its string. Here signWidth is that
            ' width divided by 10, and the marker's box is the number's box shortened by it at the
            ' right end.
            signWidth = g.MeasureString((-1 * printNumber), printFont).Width / 10
            ' LandScape True makes StandardBase draw the digits in a single horizontal FontWriteEx
            ' call, right-aligned.
            Call StandardBase(e, (-1 * printNumber), X, Y, Width, Height, printFont, True, Color.Black, StringAlignment.Far, VerticalAlignment, False)

            ' printFont.Size is read in the original font's own unit, but the new font takes it as
            ' pixels; a size of 20 gives a 12-pixel marker font.
            printFont = New System.Drawing.Font(printFont.Name, CType(printFont.Size * signSize, Single), printFont.Style, GraphicsUnit.Pixel)
            Call StandardBase(e, signString, X, Y, (Width - signWidth), Height, printFont, True, Color.Black, StringAlignment.Near, VerticalAlignment, False)
            ' Only the marker font made here is disposed, because printFont now refers to it; the
            ' caller's Font is left open.
            printFont.Dispose()

        Else

            ' Zero, positive values and negatives with ReplaceSign False print as their plain
            ' string, minus included.
            Call StandardBase(e, printNumber, X, Y, Width, Height, printFont, True, Color.Black, StringAlignment.Far, VerticalAlignment, False)

        End If

    End Sub

    ''' <summary>
    ''' Same sign handling with a caller-chosen colour, except that signWidth is the full measured
    ''' width of the digits, not a tenth of it.
    ''' </summary>
    Public Shared Sub Number(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                           ByVal printNumber As Long, _
                           ByVal X As Single, _
                           ByVal Y As Single, _
                           ByVal Width As Single, _
                           ByVal Height As Single, _
                           ByVal printFont As System.Drawing.Font, _
                           ByVal LandScape As Boolean, _
                           ByVal Color As System.Drawing.Color, _
                           Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Near, _
                           Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                           Optional ByVal ReplaceSign As Boolean = True)

        Dim g As Graphics = e.Graphics
        Dim signWidth As Single

        If ReplaceSign AndAlso printNumber < 0 Then

            signWidth = g.MeasureString((-1 * printNumber), printFont).Width
            Call StandardBase(e, (-1 * printNumber), X, Y, Width, Height, printFont, True, Color, StringAlignment.Far, VerticalAlignment, False)

            printFont = New System.Drawing.Font(printFont.Name, CType(printFont.Size * signSize, Single), printFont.Style, GraphicsUnit.Pixel)
            ' The marker is Near-aligned, so it starts at the box's left edge; the shortened width
            ' only bounds its box.
            Call StandardBase(e, signString, X, Y, (Width - signWidth), Height, printFont, True, Color, StringAlignment.Near, VerticalAlignment, False)
            printFont.Dispose()

        Else

            Call StandardBase(e, printNumber, X, Y, Width, Height, printFont, True, Color, StringAlignment.Far, VerticalAlignment, False)

        End If

    End Sub

    ''' <summary>
    ''' Prints a numeric string right-aligned in black; with ReplaceSign and a first character that
    ''' is not a digit, that character is dropped and ▲ is drawn instead.
    ''' </summary>
    Public Shared Sub StrNumber(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                ByVal printString As String, _
                                ByVal X As Single, _
                                ByVal Y As Single, _
                                ByVal Width As Single, _
                                ByVal Height As Single, _
                                ByVal printFont As System.Drawing.Font, _
                                Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                                Optional ByVal ReplaceSign As Boolean = True)

        ' VB treats Nothing as equal to an empty string in this comparison, so both Nothing and ""
        ' print nothing.
        If printString = Nothing Then
            Exit Sub
        End If

        Dim g As Graphics = e.Graphics
        Dim signWidth As Single

        ' IsNumeric sees only the first character, so any non-digit lead counts as a sign:
        ' "-1,234" prints 1,234 with the marker, and "X9" prints 9 with the marker.
        If ReplaceSign AndAlso IsNumeric(Left(printString, 1)) = False Then

            ' A one-character string such as "-" leaves "", which StandardBase skips, so only the
            ' marker appears.
            Dim str As String = Right(printString, printString.Length - 1)

            signWidth = g.MeasureString(str, printFont).Width
            Call StandardBase(e, str, X, Y, Width, Height, printFont, True, Color.Black, StringAlignment.Far, VerticalAlignment, False)

            printFont = New System.Drawing.Font(printFont.Name, CType(printFont.Size * signSize, Single), printFont.Style, GraphicsUnit.Pixel)
            ' Unlike Number, the marker is Far-aligned in the box shortened by the digits' width,
            ' so it sits at that shorter box's right end instead of the left edge.
            Call StandardBase(e, signString, X, Y, (Width - signWidth), Height, printFont, True, Color.Black, StringAlignment.Far, VerticalAlignment, False)
            printFont.Dispose()

        Else

            Call StandardBase(e, printString, X, Y, Width, Height, printFont, True, Color.Black, StringAlignment.Far, VerticalAlignment, False)

        End If

    End Sub

    ''' <summary>
    ''' Colour variant of StrNumber with the same first-character rule.
    ''' </summary>
    Public Shared Sub StrNumber(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                            ByVal printString As String, _
                            ByVal X As Single, _
                            ByVal Y As Single, _
                            ByVal Width As Single, _
                            ByVal Height As Single, _
                            ByVal printFont As System.Drawing.Font, _
                            ByVal LandScape As Boolean, _
                            ByVal Color As System.Drawing.Color, _
                            Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal ReplaceSign As Boolean = True)

        If printString = Nothing Then
            Exit Sub
        End If

        Dim g As Graphics = e.Graphics
        Dim signWidth As Single

        If ReplaceSign AndAlso IsNumeric(Left(printString, 1)) = False Then

            Dim str As String = Right(printString, printString.Length - 1)

            signWidth = g.MeasureString(str, printFont).Width
            Call StandardBase(e, str, X, Y, Width, Height, printFont, True, Color, StringAlignment.Far, VerticalAlignment, False)

            printFont = New System.Drawing.Font(printFont.Name, CType(printFont.Size * signSize, Single), printFont.Style, GraphicsUnit.Pixel)
            Call StandardBase(e, signString, X, Y, (Width - signWidth), Height, printFont, True, Color, StringAlignment.Far, VerticalAlignment, False)
            printFont.Dispose()

        Else

            Call StandardBase(e, printString, X, Y, Width, Height, printFont, True, Color, StringAlignment.Far, VerticalAlignment, False)

        End If

    End Sub
#End Region

#Region " Standard"

    ''' <summary>
    ''' Black-text entry to StandardBase.
    ''' </summary>
    Public Shared Sub Standard(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                ByVal printString As String, _
                                ByVal X As Single, _
                                ByVal Y As Single, _
                                ByVal Width As Single, _
                                ByVal Height As Single, _
                                ByVal printFont As System.Drawing.Font, _
                                ByVal LandScape As Boolean, _
                                Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Near, _
                                Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                                Optional ByVal FitBox As Boolean = False)

        Call StandardBase(e, printString, X, Y, Width, Height, printFont, LandScape, Color.Black, HorizontalAlignment, VerticalAlignment, FitBox)

    End Sub

    Public Shared Sub Standard(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                            ByVal printString As String, _
                            ByVal X As Single, _
                            ByVal Y As Single, _
                            ByVal Width As Single, _
                            ByVal Height As Single, _
                            ByVal printFont As System.Drawing.Font, _
                            ByVal LandScape As Boolean, _
                            ByVal Color As System.Drawing.Color, _
                            Optional ByVal HorizontalAlignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal VerticalAlignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal FitBox As Boolean = False)

        Call StandardBase(e, printString, X, Y, Width, Height, printFont, LandScape, Color, HorizontalAlignment, VerticalAlignment, FitBox)

    End Sub

    ''' <summary>
    ''' Draws printString as one horizontal string when LandScape is True, otherwise top to bottom
    ''' with one character per row of printFont.Height. Number and StrNumber reach the page through
    ''' here as well.
    ''' </summary>
    Private Shared Sub StandardBase(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                            ByVal printString As String, _
                            ByVal X As Single, _
                            ByVal Y As Single, _
                            ByVal Width As Single, _
                            ByVal Height As Single, _
                            ByVal printFont As System.Drawing.Font, _
                            ByVal LandScape As Boolean, _
                            ByVal Color As System.Drawing.Color, _
                            ByVal HorizontalAlignment As StringAlignment, _
                            ByVal VerticalAlignment As StringAlignment, _
                            ByVal FitBox As Boolean)

        ' Nothing and "" both end the call here, as in the other routines.
        If printString = Nothing Then
            Exit Sub
        End If

        Dim fh As Single
        Dim i As Integer

        ' The horizontal case passes every argument in one FontWriteEx call, with positions and
        ' sizes divided by 10.
        If LandScape = True Then

            '--- printFontサイズを超える　　　　　　-----------------------------
            Call basPrintFunction.FontWriteEx(e, (X / 10), (Y / 10), printString, printFont, FitBox, Color, (Width / 10), HorizontalAlignment, (Height / 10), VerticalAlignment)
            '--------------------------------------------------------------------

        Else
            ' Row height is Font.Height, so the column needs that times the character count. Each
            ' row gets its own box of that height, Near vertically, FitBox off, with
            ' HorizontalAlignment applied per character.
            fh = printFont.Height

            '--- font height * row count > Height  ------------------------------
            '----- Veritical Alignment = TopかBottomかCenterか---------------------------------
            Select Case VerticalAlignment
                ' Near keeps Y, so the first character sits at the top of the box.
                Case StringAlignment.Near
                ' Example: Height 300, row height 40 and 5 characters leave 100, so Far starts at
                ' Y + 100 and Center at Y + 50. A column taller than the box gives a negative
                ' shift and starts above Y.
                Case StringAlignment.Far
                    '----- 印字位置が下方向へ-----------------------------
                    Y = Y + (Height - (fh * printString.Length))
                Case StringAlignment.Center
                    '----- 印字位置が下方向へ-----------------------------
                    Y = Y + ((Height - (fh * printString.Length)) / 2)
            End Select

            '----- 一行に一文字を印字-----------------------------------
            For i = 1 To printString.Length
                '----- printFontサイズを超える（縦書き）　----------------
                Call basPrintFunction.FontWriteEx(e, (X / 10), ((Y + (fh * (i - 1))) / 10), Mid$(printString, i, 1), printFont, False, Color, (Width / 10), HorizontalAlignment, (fh / 10), StringAlignment.Near)
            Next
        End If

    End Sub

#End Region

#Region " Layout"

    ''' <summary>
    ''' Black-text entry to LayoutBase.
    ''' </summary>
    Public Shared Sub Layout(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                            ByVal printString As String, _
                            ByVal X As Single, _
                            ByVal Y As Single, _
                            ByVal Width As Single, _
                            ByVal Height As Single, _
                            ByVal printFont As System.Drawing.Font, _
                            ByVal LandScape As Boolean, _
                            Optional ByVal Alignment As StringAlignment = StringAlignment.Near, _
                            Optional ByVal FitBox As Boolean = False)

        Call LayoutBase(e, printString, X, Y, Width, Height, printFont, LandScape, Color.Black, Alignment, FitBox)

    End Sub

    Public Shared Sub Layout(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                        ByVal printString As String, _
                        ByVal X As Single, _
                        ByVal Y As Single, _
                        ByVal Width As Single, _
                        ByVal Height As Single, _
                        ByVal printFont As System.Drawing.Font, _
                        ByVal LandScape As Boolean, _
                        ByVal Color As System.Drawing.Color, _
                        Optional ByVal Alignment As StringAlignment = StringAlignment.Near, _
                        Optional ByVal FitBox As Boolean = False)

        Call LayoutBase(e, printString, X, Y, Width, Height, printFont, LandScape, Color, Alignment, FitBox)

    End Sub

    ''' <summary>
    ''' Spreads printString's characters evenly along the box, across when LandScape is True and top
    ''' to bottom otherwise. When the text is longer than the box, a scale factor sl below 1 goes to
    ''' FontWriteEx.
    ''' </summary>
    Private Shared Sub LayoutBase(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                        ByVal printString As String, _
                        ByVal X As Single, _
                        ByVal Y As Single, _
                        ByVal Width As Single, _
                        ByVal Height As Single, _
                        ByVal printFont As System.Drawing.Font, _
                        ByVal LandScape As Boolean, _
                        ByVal Color As System.Drawing.Color, _
                        ByVal Alignment As StringAlignment, _
                        ByVal FitBox As Boolean)

        If printString = Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        Dim fw As Single
        ' sl stays 1 whenever the text fits.
        Dim sl As Single = 1 'printStringScale
        Dim fs As Single
        Dim aw As Single

        If LandScape = True Then
            ' fw is the whole string's width as given by Measure.StringWidth.
            fw = Measure.StringWidth(e, printString, printFont)
            ' Example: Width 200 and a measured width of 400 over 4 characters give sl = 0.5 and
            ' fs = 50, so cells start at X, X + 50, X + 100 and X + 150.
            If Width < fw Then
                sl = Width / fw
                fs = Width / printString.Length
                '縮小すると若干左に寄るため
                X = X - (Measure.StringWidth(e, "＠", printFont) * 0.1 * sl)
            Else
                aw = Measure.StringWidth(e, "＠", printFont)
                ' Even spacing uses the width of '＠' as the cell, so the first character starts at
                ' X and the last cell ends at X + Width. Example: Width 300, '＠' 40 and 5
                ' characters give fs = 65, with starts at 0, 65, 130, 195 and 260. A single
                ' character starts at X.
                fs = (Width - aw) / Math.Max(printString.Length - 1, 1)
            End If
            ' This branch passes sl then 1 to FontWriteEx, and the vertical branch 1 then sl.
            ' Alignment here sets the vertical placement, and each character is Near inside its
            ' box.
            For i = 1 To printString.Length
                '----- printFontサイズを超える　-------------------------
                Call basPrintFunction.FontWriteEx(e, sl, 1, ((X + (fs * (i - 1))) / 10), (Y / 10), Mid(printString, i, 1), printFont, FitBox, Color, (Width / 10), StringAlignment.Near, (Height / 10), Alignment)
            Next
        Else
            ' In this branch fw holds the row height, and the column needs fw times the character
            ' count.
            fw = printFont.Height
            If Height < (fw * printString.Length) Then
                ' Example: Height 100, row 40 and 5 characters give sl = 100 / 200 = 0.5.
                sl = Height / (fw * printString.Length)
                fs = Height / printString.Length
            Else
                ' Math.Max keeps the divisor at least 1. For a single character a zero divisor
                ' would make fs infinite, and 0 * fs would be NaN for the first position.
                fs = (Height - fw * sl) / Math.Max(printString.Length - 1, 1)
            End If
            ' fs is worked out again with the current sl, so in both cases the last character
            ' starts at Y + Height - fw * sl and ends at the box bottom. Height 300 with row 40
            ' and 5 characters gives fs = 65, rows 0 to 260; Height 100 gives fs = (100 - 20) / 4
            ' = 20.
            fs = (Height - fw * sl) / Math.Max(printString.Length - 1, 1)

            '縦向きの場合は、行間を均等にする
            For i = 1 To printString.Length
                '----- printFontサイズを超える（縦書き）　----------------
                Call basPrintFunction.FontWriteEx(e, 1, sl, (X / 10), ((Y + (fs * (i - 1))) / 10), Mid$(printString, i, 1), printFont, FitBox, Color, (aw / 10), Alignment, (Height / 10), StringAlignment.Near)
            Next
        End If

    End Sub

#End Region

#Region " Layout With Blank"

    '-----文字間にブランクを指定-----------------------------------------------------
    Public Shared Sub LayoutWithBlank(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                           ByVal printString As String, _
                           ByVal X As Single, _
                           ByVal Y As Single, _
                           ByVal Width As Single, _
                           ByVal Height As Single, _
                           ByVal printFont As System.Drawing.Font, _
                           ByVal LandScape As Boolean, _
                           ByVal BlankLength As Single, _
                           Optional ByVal Alignment As StringAlignment = StringAlignment.Near)

        ' Black-text entry to LayoutWithBlankBase.
        Call LayoutWithBlankBase(e, printString, X, Y, Width, Height, printFont, LandScape, BlankLength, Color.Black, Alignment)

    End Sub

    Public Shared Sub LayoutWithBlank(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                          ByVal printString As String, _
                          ByVal X As Single, _
                          ByVal Y As Single, _
                          ByVal Width As Single, _
                          ByVal Height As Single, _
                          ByVal printFont As System.Drawing.Font, _
                          ByVal LandScape As Boolean, _
                          ByVal BlankLength As Single, _
                          ByVal Color As System.Drawing.Color, _
                          Optional ByVal Alignment As StringAlignment = StringAlignment.Near)

        Call LayoutWithBlankBase(e, printString, X, Y, Width, Height, printFont, LandScape, BlankLength, Color, Alignment)

    End Sub

    ''' <summary>
    ''' Like LayoutBase, but BlankLength is kept free at both ends of the run, and FitBox is passed
    ''' as True in every call.
    ''' </summary>
    Private Shared Sub LayoutWithBlankBase(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                        ByVal printString As String, _
                        ByVal X As Single, _
                        ByVal Y As Single, _
                        ByVal Width As Single, _
                        ByVal Height As Single, _
                        ByVal printFont As System.Drawing.Font, _
                        ByVal LandScape As Boolean, _
                        ByVal BlankLength As Single, _
                        ByVal Color As System.Drawing.Color, _
                        ByVal Alignment As StringAlignment)

        If printString = Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        Dim fw As Single
        Dim sl As Single = 1 'printStringScale
        Dim fs As Single
        Dim aw As Single

        If LandScape = True Then
            fw = Measure.StringWidth(e, printString, printFont)
            ' Only Width less both margins is available. Example: Width 240, BlankLength 20, text
            ' 400 wide over 4 characters give sl = 0.5 and fs = 50.
            If Width - BlankLength * 2 < fw Then
                sl = (Width - BlankLength * 2) / fw
                fs = (Width - BlankLength * 2) / printString.Length
                '縮小すると若干左に寄るため
                X = X - (Measure.StringWidth(e, "＠", printFont) * 0.1 * sl)
            Else
                aw = Measure.StringWidth(e, "＠", printFont)
                ' The same spacing as Layout, but inside a BlankLength margin at each end.
                ' Example: Width 300, BlankLength 20, '＠' 40 and 5 characters give fs = 55;
                ' characters start at X + 20 and the last cell ends at X + 280.
                fs = (Width - BlankLength * 2 - aw) / Math.Max(printString.Length - 1, 1)
            End If
            ' Each position is offset by BlankLength, so the first character starts one margin in.
            For i = 1 To printString.Length
                '----- printFontサイズを超える　-------------------------
                Call basPrintFunction.FontWriteEx(e, sl, 1, ((X + BlankLength + (fs * (i - 1))) / 10), (Y / 10), Mid(printString, i, 1), printFont, True, Color, (Width / 10), StringAlignment.Near, (Height / 10), Alignment)
            Next
        Else
            fw = printFont.Height
            ' Example: Height 300, BlankLength 20, row 40, 5 characters: 260 holds 200, so fs =
            ' (260 - 40) / 4 = 55. Rows start from Y + 20 to Y + 240, and the last ends at Y +
            ' 280.
            If Height - BlankLength * 2 < (fw * printString.Length) Then
                ' Example: Height 140 leaves 100 for a 200 column, giving sl = 0.5 and fs = 20.
                ' Rows of scaled height 20 then run from Y + 20 to Y + 120.
                sl = (Height - BlankLength * 2) / (fw * printString.Length)
                fs = (Height - BlankLength * 2) / printString.Length
            Else
                fs = (Height - BlankLength * 2 - fw * sl) / Math.Max(printString.Length - 1, 1)
            End If

            '縦向きの場合は、行間を均等にする
            For i = 1 To printString.Length
                '----- printFontサイズを超える（縦書き）　----------------
                Call basPrintFunction.FontWriteEx(e, 1, sl, (X / 10), ((Y + BlankLength + (fs * (i - 1))) / 10), Mid$(printString, i, 1), printFont, True, Color, aw / 10, Alignment, (Height / 10), StringAlignment.Near)
            Next
        End If

    End Sub
#End Region

#Region " Layout With Blank Flag"

    ''' <summary>
    ''' With BlankFlg, the leftover space also goes before the first and after the last character;
    ''' without it, only between characters.
    ''' </summary>
    Public Shared Sub LayoutWithBlank(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                ByVal printString As String, _
                                ByVal X As Single, _
                                ByVal Y As Single, _
                                ByVal Width As Single, _
                                ByVal Height As Single, _
                                ByVal printFont As System.Drawing.Font, _
                                ByVal LandScape As Boolean, _
                                ByVal BlankFlg As Boolean, _
                                Optional ByVal Alignment As StringAlignment = StringAlignment.Near, _
                                Optional ByVal FitBox As Boolean = False)

        Call LayoutWithBlankFlgBase(e, printString, X, Y, Width, Height, printFont, LandScape, BlankFlg, Color.Black, Alignment, FitBox)

    End Sub

    Public Shared Sub LayoutWithBlank(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                ByVal printString As String, _
                                ByVal X As Single, _
                                ByVal Y As Single, _
                                ByVal Width As Single, _
                                ByVal Height As Single, _
                                ByVal printFont As System.Drawing.Font, _
                                ByVal LandScape As Boolean, _
                                ByVal BlankFlg As Boolean, _
                                ByVal Color As System.Drawing.Color, _
                                Optional ByVal Alignment As StringAlignment = StringAlignment.Near, _
                                Optional ByVal FitBox As Boolean = False)

        Call LayoutWithBlankFlgBase(e, printString, X, Y, Width, Height, printFont, LandScape, BlankFlg, Color, Alignment, FitBox)

    End Sub

    ''' <summary>
    ''' Spaces characters using the width of '＠' (across) or the row height (down) as each cell; bh
    ''' is the offset before the first character and hh the step between character starts. Text
    ''' longer than the box is shrunk through sl and placed with no outer gaps.
    ''' </summary>
    Private Shared Sub LayoutWithBlankFlgBase(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                        ByVal printString As String, _
                        ByVal X As Single, _
                        ByVal Y As Single, _
                        ByVal Width As Single, _
                        ByVal Height As Single, _
                        ByVal printFont As System.Drawing.Font, _
                        ByVal LandScape As Boolean, _
                        ByVal BlankFlg As Boolean, _
                        ByVal Color As System.Drawing.Color, _
                        ByVal Alignment As StringAlignment, _
                        ByVal FitBox As Boolean)

        If printString = Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        Dim fw, fh, bh As Single
        Dim sl As Single = 1
        Dim hh As Single

        If LandScape = True Then
            ' In this branch fh holds the whole string's width, not a height.
            fh = Measure.StringWidth(e, printString, printFont)
            If Width < fh Then
                ' Example: Width 200, text width 400, 4 characters: sl = 0.5, no leading gap and a
                ' step of 50.
                sl = Width / fh

                bh = 0
                hh = Width / printString.Length
                '縮小すると若干左に寄るため
                X = X - (Measure.StringWidth(e, "＠", printFont) * 0.1 * sl)
            Else
                fw = Measure.StringWidth(e, "＠", printFont)
                If BlankFlg Then
                    ' Example: Width 300, '＠' 40 and 5 characters leave 100, so bh = 100 / 6 ≈
                    ' 16.7 and hh ≈ 56.7, giving equal gaps before, between and after the
                    ' characters.
                    bh = (Width - (fw * printString.Length)) / (printString.Length + 1)
                    hh = bh + fw
                Else
                    bh = 0
                    ' The same numbers without the flag give hh = 100 / 4 + 40 = 65, starting at
                    ' X. A single character starts at X, since only i = 1 is drawn and Math.Max
                    ' avoids a zero divisor.
                    hh = (Width - (fw * printString.Length)) / Math.Max(printString.Length - 1, 1)
                    hh = hh + fw
                End If
            End If
            For i = 1 To printString.Length
                '----- printFontサイズを超える　-------------------------
                Call basPrintFunction.FontWriteEx(e, sl, 1, ((X + bh + (hh * (i - 1))) / 10), (Y / 10), Mid$(printString, i, 1), printFont, FitBox, Color, Width / 10, StringAlignment.Near, Height / 10, Alignment)
            Next
        Else
            fh = printFont.Height
            ' bh is still 0 at this point, so the test compares Height with the row height times
            ' the count.
            If Height - bh * 2 < fh * printString.Length Then
                ' Example: Height 100, row 40, 5 characters: sl = 0.5 and hh = 20, so scaled rows
                ' of 20 fill the box exactly.
                sl = (Height - bh * 2) / (fh * printString.Length)
                bh = 0
                hh = Height / printString.Length
            Else
                If BlankFlg Then
                    ' Example: Height 300, row 40, 5 characters: bh ≈ 16.7 and hh ≈ 56.7; without
                    ' the flag hh = 65 and the first row is at Y.
                    bh = (Height - (fh * printString.Length)) / (printString.Length + 1)
                    hh = bh + fh
                Else
                    bh = 0
                    hh = (Height - (fh * printString.Length)) / Math.Max(printString.Length - 1, 1)
                    hh = hh + fh
                End If
            End If

            '縦向きの場合は、行間を均等にする
            For i = 1 To printString.Length
                '----- printFontサイズを超える（縦書き）　----------------
                Call basPrintFunction.FontWriteEx(e, 1, sl, (X / 10), ((Y + (bh) + (hh * (i - 1))) / 10), Mid$(printString, i, 1), printFont, FitBox, Color, Width / 10, Alignment, Height / 10, StringAlignment.Near)
            Next
        End If

    End Sub


#End Region

End Class
End Namespace
