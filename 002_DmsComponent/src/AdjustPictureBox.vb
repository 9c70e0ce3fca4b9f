' Adds colour adjustments to a PictureBox's displayed image: contrast, brightness, CMY balance and
' HSV shifts. Each public Change method copies the current Image and reads every pixel with
' GetPixel. It converts the pixel through the private colour-model helpers, clamps it, and writes
' an opaque pixel into a new bitmap. That bitmap then becomes Image and the control repaints. Each
' call starts from the current Image, so adjustments stack; Edit snapshots the picture into
' OriginalBmp and CancelEdit puts it back, so Edit must run before CancelEdit. The private
' functions convert RGB to and from gamma-encoded RGB and the luma/chroma models built on it, as
' well as XYZ, HLS, HSV, CMY and CMYK, while the Adjust helpers wrap hues and clamp values into
' the ranges those conversions expect.
Option Explicit On 
Option Strict On

Public Class AdjustPictureBox
    Inherits PictureBox

#Region " Windows 窗體設計工具產生的程式碼 "

    Public Sub New()
        MyBase.New()

        ' 這個呼叫為 Windows 窗體設計工具所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

#End Region

#Region " 變數宣告 "
    ''' <summary>
    ''' Snapshot taken by Edit and assigned back to Image by CancelEdit; it stays Nothing until Edit
    ''' has run.
    ''' </summary>
    Private OriginalBmp As Bitmap
    ''' <summary>
    ''' Largest shift ChangeCMY applies to a CMY component, on the 0–1 scale, when an argument
    ''' reaches ±MaxValue; on the 0–255 scale that is 25.5.
    ''' </summary>
    Private Const MaxAdjust As Double = 0.1
    ''' <summary>
    ''' Full-scale argument for ChangeContrast and ChangeCMY: dividing by it turns an argument of
    ''' ±100 into a factor of ±1.
    ''' </summary>
    Private Const MaxValue As Integer = 100
#End Region

    ''' <summary>
    ''' 開始編輯
    ''' </summary>
    Public Sub Edit()
        ' New Bitmap makes a separate bitmap from the current picture, so the Change calls, which
        ' replace Image with new bitmaps, leave the snapshot as it was. Image must be set before
        ' this is called.
        OriginalBmp = New Bitmap(Me.Image)
        '建立原圖資料
    End Sub

    ''' <summary>
    ''' 取消編輯
    ''' </summary>
    Public Sub CancelEdit()
        '還原編輯前的圖片
        Image = OriginalBmp
        ' Repaints at once. The snapshot bitmap itself is now Image; later Change calls only read
        ' it, since each one writes into a new bitmap.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' 修改對比度, 範圍從-100到100
    ''' </summary>
    Public Sub ChangeContrast(ByVal Contrast As Integer)
        '宣告變數
        Dim ContrastBmp As New Bitmap(Me.Image) '處理原始影像的暫存檔, 產生對比影像用
        ' Reads come from a copy of the current Image and writes go to a blank bitmap of the same
        ' size, so no source pixel changes mid-pass; because the copy is of the current Image,
        ' repeated calls compound.
        Dim DestinationBmp As New Bitmap( _
            ContrastBmp.Width, ContrastBmp.Height) '對比處理後的影像檔, 最後會顯示在PictureBox上
        Dim col As Color '處理某點顏色
        Dim R, G, B As Integer
        Dim rgbTemp As RGB
        Dim x, y As Integer

        For y = 0 To DestinationBmp.Height - 1
            For x = 0 To DestinationBmp.Width - 1
                col = ContrastBmp.GetPixel(x, y)
                ' Each channel moves away from (positive Contrast) or toward (negative) the
                ' midpoint 127 by Contrast percent of its distance; e.g. R 200, Contrast 50:
                ' (200-127)*50/100 = 36.5, rounded to even 36, giving 236. At -100 every channel
                ' lands on 127, and at +100 the distance doubles before clamping.
                R = CType((col.R - 127) * Contrast / MaxValue, Integer)
                G = CType((col.G - 127) * Contrast / MaxValue, Integer)
                B = CType((col.B - 127) * Contrast / MaxValue, Integer)
                ' Clamping before the Byte conversion turns results such as 273 into 255 instead
                ' of letting CType throw on an out-of-range value.
                rgbTemp.R = CType(AdjustValue(col.R + R, 0, 255), Byte)
                rgbTemp.G = CType(AdjustValue(col.G + G, 0, 255), Byte)
                rgbTemp.B = CType(AdjustValue(col.B + B, 0, 255), Byte)
                rgbTemp = AdjustRGB(rgbTemp)
                ' Alpha is always written as 255, so any transparency in the source is dropped.
                DestinationBmp.SetPixel(x, y, _
                    Color.FromArgb(255, rgbTemp.R, rgbTemp.G, rgbTemp.B))
            Next
        Next

        ' Only the read copy is disposed; DestinationBmp is handed to the control as its new
        ' Image.
        ContrastBmp.Dispose()
        Image = DestinationBmp
        Refresh()
    End Sub

    ''' <summary>
    ''' 修改亮度, 範圍從-100到100
    ''' </summary>
    Public Sub ChangeBrightness(ByVal Brightness As Integer)
        '宣告變數
        Dim BrightnessBmp As New Bitmap(Me.Image) '正在处理的图
        ' Same scheme as ChangeContrast: read from a copy, write into a new bitmap, and stack on
        ' earlier adjustments.
        Dim DestinationBmp As New Bitmap( _
            BrightnessBmp.Width, _
            BrightnessBmp.Height) '处理后的图
        Dim col As Color '處理某點的顏色
        Dim rgbTemp As RGB
        Dim x, y As Integer

        For y = 0 To DestinationBmp.Height - 1
            For x = 0 To DestinationBmp.Width - 1
                col = BrightnessBmp.GetPixel(x, y)
                ' Brightness is added straight to each channel and then clamped: 250 + 20 gives
                ' 255 and 10 - 30 gives 0, so detail pushed past either end is not recovered by a
                ' reverse call.
                rgbTemp.R = CType(AdjustValue(col.R + Brightness, 0, 255), Byte)
                rgbTemp.G = CType(AdjustValue(col.G + Brightness, 0, 255), Byte)
                rgbTemp.B = CType(AdjustValue(col.B + Brightness, 0, 255), Byte)
                rgbTemp = AdjustRGB(rgbTemp)
                DestinationBmp.SetPixel(x, y, _
                    Color.FromArgb(255, rgbTemp.R, rgbTemp.G, rgbTemp.B))
            Next
        Next

        BrightnessBmp.Dispose()
        Image = DestinationBmp
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' 增減青色(Cyan)-紅色(Red)
    ''' </summary>
    Public Sub ChangeCMY(ByVal CyanRed As Integer, ByVal MagentaGreen As Integer, ByVal YellowBlue As Integer)
        '宣告變數
        If CyanRed = 0 AndAlso MagentaGreen = 0 AndAlso YellowBlue = 0 Then Exit Sub
        ' When all three arguments are zero the method has already returned, leaving Image and the
        ' display as they were.
        Dim CMYBmp As New Bitmap(Me.Image)
        '产生原始影像的暫存档, 生成颜色调整后的影像用
        Dim DestinationBmp As New Bitmap( _
            CMYBmp.Width, CMYBmp.Height)
        '颜色调整后的影像档, 最後会显示在PictureBox上
        Dim col As Color '處理某點的顏色
        Dim rgbTemp As RGB
        Dim cmyTemp As CMY
        Dim x, y As Integer

        For y = 0 To DestinationBmp.Height - 1
            For x = 0 To DestinationBmp.Width - 1
                col = CMYBmp.GetPixel(x, y)
                rgbTemp.R = col.R
                rgbTemp.G = col.G
                rgbTemp.B = col.B

                '其余颜色进行CMY调整后RGB还原
                If Not isBlackWhite(rgbTemp) Then
                    ' Pure black (0,0,0) and pure white (255,255,255) skip this block and are
                    ' written back unchanged; every other pixel is shifted.
                    cmyTemp = RGB2CMY(rgbTemp)
                    ' An argument in -100..100 lowers its CMY component by up to MaxAdjust; e.g.
                    ' CyanRed 40 subtracts 0.04 from C, which raises red, while a negative
                    ' argument adds cyan.
                    cmyTemp.C = CType(cmyTemp.C - MaxAdjust * CyanRed / MaxValue, Single)
                    cmyTemp.M = CType(cmyTemp.M - MaxAdjust * MagentaGreen / MaxValue, Single)
                    cmyTemp.Y = CType(cmyTemp.Y - MaxAdjust * YellowBlue / MaxValue, Single)
                    ' Clamping C, M and Y to 0–1 keeps the Byte conversions in CMY2RGB in range.
                    cmyTemp = AdjustCMY(cmyTemp)
                    rgbTemp = CMY2RGB(cmyTemp)
                    ' The same shift is then added again on the 0–255 scale, so the net move is
                    ' about twice MaxAdjust: R 100 with CyanRed 40 gives C 0.608, then 0.568, then
                    ' R 110, then 110 + 10.2 rounds to 120.
                    rgbTemp.R = CType(AdjustValue(CType(rgbTemp.R + MaxAdjust * CyanRed / MaxValue * 255, Single), 0, 255), Byte)
                    rgbTemp.G = CType(AdjustValue(CType(rgbTemp.G + MaxAdjust * MagentaGreen / MaxValue * 255, Single), 0, 255), Byte)
                    rgbTemp.B = CType(AdjustValue(CType(rgbTemp.B + MaxAdjust * YellowBlue / MaxValue * 255, Single), 0, 255), Byte)
                    rgbTemp = AdjustRGB(rgbTemp)
                End If
                DestinationBmp.SetPixel(x, y, _
                   Color.FromArgb(255, rgbTemp.R, rgbTemp.G, rgbTemp.B))
            Next
        Next

        CMYBmp.Dispose()
        Me.Image = DestinationBmp
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' 修改色調(Hue)
    ''' </summary>
    Public Sub ChangeHSV(ByVal Hue As Integer, _
                ByVal Saturation As Single, _
                ByVal Value As Single)

        '宣告变量
        Dim HSVBmp As New Bitmap(Me.Image) '調整顏色的暫存影像檔
        ' Same read-copy, write-new scheme; the shifts work on the scale RGB2HSV produces, with H
        ' from 0 to 359 and S and V from 0 to 255.
        Dim DestinationBmp As New Bitmap( _
            HSVBmp.Width, HSVBmp.Height) '顔色調整後的影像檔
        Dim col As Color '影像上的某點處理後的值
        Dim hsvTemp As HSV
        Dim rgbTemp As RGB
        Dim x, y As Integer

        For y = 0 To DestinationBmp.Height - 1
            For x = 0 To DestinationBmp.Width - 1
                col = HSVBmp.GetPixel(x, y)
                rgbTemp.R = col.R
                rgbTemp.G = col.G
                rgbTemp.B = col.B

                hsvTemp = RGB2HSV(rgbTemp)
                ' The hue wraps around the circle, so 350 + 30 gives 20.
                hsvTemp.H = AdjustDegrees(hsvTemp.H + Hue)
                ' Saturation and Value are added on the 0–255 scale and rounded to whole numbers,
                ' so shifts smaller than 0.5 change nothing.
                hsvTemp.S = CType(hsvTemp.S + Saturation, Integer)
                hsvTemp.V = CType(hsvTemp.V + Value, Integer)
                ' Clamping keeps S and V within 0–255 and H within 0–359, which HSV2RGB needs to
                ' pick a sector and to convert to Byte.
                hsvTemp = AdjustHSV(hsvTemp)
                rgbTemp = HSV2RGB(hsvTemp)
                DestinationBmp.SetPixel(x, y, _
                   Color.FromArgb(255, rgbTemp.R, rgbTemp.G, rgbTemp.B))
            Next
        Next

        HSVBmp.Dispose()
        Me.Image = DestinationBmp
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Scales each channel to 0–1 and gamma-encodes it with ChgGamma, returning integers on a 0–255
    ''' scale; the luma/chroma conversions below all start from this encoding.
    ''' </summary>
    Private Function RGB2RGBgamma(ByVal RGB As RGB) As RGBgamma
        Dim rgbgammaTemp As RGBgamma

        rgbgammaTemp.Rgamma = ChgGamma(CType(RGB.R / 255, Single))
        rgbgammaTemp.Ggamma = ChgGamma(CType(RGB.G / 255, Single))
        rgbgammaTemp.Bgamma = ChgGamma(CType(RGB.B / 255, Single))

        RGB2RGBgamma = rgbgammaTemp
    End Function
    ''' <summary>
    ''' Piecewise curve: a straight line of slope 4.5 below 0.018 and a 0.45 power above it, both
    ''' rescaled to 0–255. E.g. 0.5 gives (1.099*0.732 - 0.099)*255 ≈ 180, and 1 gives 255.
    ''' </summary>
    Private Function ChgGamma(ByVal rgb As Single) As Integer
        Select Case rgb
            Case Is < 0.018
                ChgGamma = CType(4.5 * rgb * 255, Integer)
            Case Else
                ChgGamma = CType((1.099 * (rgb ^ 0.45) - 0.099) * 255, Integer)
        End Select
    End Function
    ''' <summary>
    ''' Inverse of RGB2RGBgamma. Each gamma value must lie within 0–255, because the ReverseGamma
    ''' result is converted to Byte, which throws outside that range.
    ''' </summary>
    Private Function RGBgamma2RGB(ByVal RGBgamma As RGBgamma) As RGB
        Dim rgbTemp As RGB

        rgbTemp.R = CType(ReverseGamma(CType(RGBgamma.Rgamma / 255, Single)), Byte)
        rgbTemp.G = CType(ReverseGamma(CType(RGBgamma.Ggamma / 255, Single)), Byte)
        rgbTemp.B = CType(ReverseGamma(CType(RGBgamma.Bgamma / 255, Single)), Byte)

        RGBgamma2RGB = rgbTemp
    End Function
    ''' <summary>
    ''' Undoes ChgGamma: 0.0812 is 4.5 * 0.018, the encoded value of the break point, so values
    ''' below it go back through the linear part; e.g. 180/255 ≈ 0.706 returns about 128.
    ''' </summary>
    Private Function ReverseGamma(ByVal rgb As Single) As Integer
        Select Case rgb
            Case Is < 0.0812
                ReverseGamma = CType(rgb / 4.5 * 255, Integer)
            Case Else
                ReverseGamma = CType(((rgb + 0.099) / 1.099) ^ (1 / 0.45) * 255, Integer)
        End Select
    End Function
    ''' <summary>
    ''' Every RGB2x and x2RGB wrapper in this group passes RGB through RGB2RGBgamma before the
    ''' matrix and back through RGBgamma2RGB after the inverse.
    ''' </summary>
    Private Function RGB2YCbCr(ByVal RGB As RGB) As YCbCr
        Return RGBgamma2YCbCr(RGB2RGBgamma(RGB))
    End Function
    ''' <summary>
    ''' Studio-range matrix: white (255,255,255) gives Y = 0.859*255 + 16 = 235 and Cb = Cr = 128,
    ''' because each chroma row sums to zero; black gives Y = 16.
    ''' </summary>
    Private Function RGBgamma2YCbCr(ByVal RGBgamma As RGBgamma) As YCbCr
        Dim ycbcrTemp As YCbCr

        ycbcrTemp.Y = CType(0.257 * RGBgamma.Rgamma + 0.504 * RGBgamma.Ggamma + 0.098 * RGBgamma.Bgamma + 16, Integer)
        ycbcrTemp.Cb = CType(-0.148 * RGBgamma.Rgamma - 0.291 * RGBgamma.Ggamma + 0.439 * RGBgamma.Bgamma + 128, Integer)
        ycbcrTemp.Cr = CType(0.439 * RGBgamma.Rgamma - 0.368 * RGBgamma.Ggamma - 0.071 * RGBgamma.Bgamma + 128, Integer)

        RGBgamma2YCbCr = ycbcrTemp
    End Function
    Private Function YCbCr2RGB(ByVal YCbCr As YCbCr) As RGB
        Return RGBgamma2RGB(YCbCr2RGBgamma(YCbCr))
    End Function
    ''' <summary>
    ''' Inverse matrix: Y 235 with neutral chroma gives 1.164*219 ≈ 255 on every channel. Some
    ''' combinations give values outside 0–255, which then fail the Byte conversion in RGBgamma2RGB.
    ''' </summary>
    Private Function YCbCr2RGBgamma(ByVal YCbCr As YCbCr) As RGBgamma
        Dim rgbgammaTemp As RGBgamma

        rgbgammaTemp.Rgamma = CType(1.164 * (YCbCr.Y - 16) + 1.596 * (YCbCr.Cr - 128), Integer)
        rgbgammaTemp.Ggamma = CType(1.164 * (YCbCr.Y - 16) - 0.813 * (YCbCr.Cr - 128) - 0.392 * (YCbCr.Cb - 128), Integer)
        rgbgammaTemp.Bgamma = CType(1.164 * (YCbCr.Y - 16) + 2.017 * (YCbCr.Cb - 128), Integer)

        YCbCr2RGBgamma = rgbgammaTemp
    End Function

    Private Function RGB2YC1C2(ByVal RGB As RGB) As YC1C2
        Return RGBgamma2YC1C2(RGB2RGBgamma(RGB))
    End Function
    ''' <summary>
    ''' Y is luma; C1 works out to B - Y and C2 to R - Y, since their coefficients are Y's with the
    ''' blue or red weight raised by 1. All three are then rescaled by fixed factors and the chroma
    ''' values offset, and YC1C22RGBgamma subtracts the same offsets.
    ''' </summary>
    Private Function RGBgamma2YC1C2(ByVal RGBgamma As RGBgamma) As YC1C2
        Dim ADC1C2Temp As YC1C2

        ADC1C2Temp.Y = CType(0.299 * RGBgamma.Rgamma + 0.587 * RGBgamma.Ggamma + 0.114 * RGBgamma.Bgamma, Single)
        ADC1C2Temp.C1 = CType(-0.299 * RGBgamma.Rgamma - 0.587 * RGBgamma.Ggamma + 0.886 * RGBgamma.Bgamma, Single)
        ADC1C2Temp.C2 = CType(0.701 * RGBgamma.Rgamma - 0.587 * RGBgamma.Ggamma - 0.114 * RGBgamma.Bgamma, Single)

        ADC1C2Temp.Y = CType(0.7132667617689016 * ADC1C2Temp.Y, Single)
        ADC1C2Temp.C1 = CType(0.43686274509803924 * ADC1C2Temp.C1 + 0.611764705882353, Single)
        ADC1C2Temp.C2 = CType(0.5319215686274509 * ADC1C2Temp.C2 + 0.5372549019607843, Single)

        RGBgamma2YC1C2 = ADC1C2Temp
    End Function
    Private Function YC1C22RGB(ByVal YC1C2 As YC1C2) As RGB
        Return RGBgamma2RGB(YC1C22RGBgamma(YC1C2))
    End Function
    ''' <summary>
    ''' mR is rebuilt from C1 (the blue difference) and mB from C2 (the red difference), so Rgamma
    ''' adds mB and Bgamma adds mR, and green is recovered from Y and both differences. The
    ''' intermediates are Integers, so each is rounded before the sums.
    ''' </summary>
    Private Function YC1C22RGBgamma(ByVal YC1C2 As YC1C2) As RGBgamma
        Dim rgbTemp As RGBgamma
        Dim my, mR, mB As Integer

        my = CType(1.3584 * YC1C2.Y, Integer)
        mR = CType(2.2179 * (YC1C2.C1 - 0.611764705882353), Integer)
        mB = CType(1.8215 * (YC1C2.C2 - 0.5372549019607843), Integer)

        rgbTemp.Rgamma = my + mB
        rgbTemp.Ggamma = CType(my - 0.194 * mR - 0.509 * mB, Integer)
        rgbTemp.Bgamma = my + mR

        YC1C22RGBgamma = rgbTemp
    End Function

    Private Function RGB2YUV(ByVal RGB As RGB) As YUV
        Return RGBgamma2YUV(RGB2RGBgamma(RGB))
    End Function
    ''' <summary>
    ''' U and V are weighted blue and red differences from luma. Each of their rows sums to zero, so
    ''' any gray gives U = V = 0.
    ''' </summary>
    Private Function RGBgamma2YUV(ByVal RGBgamma As RGBgamma) As YUV
        Dim yuvTemp As YUV

        yuvTemp.Y = CType(0.299 * RGBgamma.Rgamma + 0.587 * RGBgamma.Ggamma + 0.114 * RGBgamma.Bgamma, Integer)
        yuvTemp.U = CType(-0.147 * RGBgamma.Rgamma - 0.289 * RGBgamma.Ggamma + 0.436 * RGBgamma.Bgamma, Integer)
        yuvTemp.V = CType(0.615 * RGBgamma.Rgamma - 0.515 * RGBgamma.Ggamma - 0.1 * RGBgamma.Bgamma, Integer)

        RGBgamma2YUV = yuvTemp
    End Function
    Private Function YUV2RGB(ByVal YUV As YUV) As RGB
        Return RGBgamma2RGB(YUV2RGBgamma(YUV))
    End Function
    ''' <summary>
    ''' Inverse matrix; with U = V = 0 every channel equals Y.
    ''' </summary>
    Private Function YUV2RGBgamma(ByVal YUV As YUV) As RGBgamma
        Dim rgbgammaTemp As RGBgamma

        rgbgammaTemp.Rgamma = CType(YUV.Y + 1.14 * YUV.V, Integer)
        rgbgammaTemp.Ggamma = CType(YUV.Y - 0.394 * YUV.U - 0.581 * YUV.V, Integer)
        rgbgammaTemp.Bgamma = CType(YUV.Y + 2.032 * YUV.U, Integer)

        YUV2RGBgamma = rgbgammaTemp
    End Function
    Private Function RGB2YIQ(ByVal RGB As RGB) As YIQ
        Return RGBgamma2YIQ(RGB2RGBgamma(RGB))
    End Function
    Private Function RGBgamma2YIQ(ByVal RGBgamma As RGBgamma) As YIQ
        Dim yiqTemp As YIQ

        yiqTemp.Y = CType(0.299 * RGBgamma.Rgamma + 0.587 * RGBgamma.Ggamma + 0.114 * RGBgamma.Bgamma, Integer)
        yiqTemp.I = CType(0.596 * RGBgamma.Rgamma - 0.274 * RGBgamma.Ggamma - 0.322 * RGBgamma.Bgamma, Integer)
        yiqTemp.Q = CType(0.211 * RGBgamma.Rgamma - 0.522 * RGBgamma.Ggamma + 0.311 * RGBgamma.Bgamma, Integer)

        RGBgamma2YIQ = yiqTemp
    End Function
    Private Function YIQ2RGB(ByVal YIQ As YIQ) As RGB
        Return RGBgamma2RGB(YIQ2RGBgamma(YIQ))
    End Function
    ''' <summary>
    ''' Inverse matrix; results outside 0–255 are not clamped here.
    ''' </summary>
    Private Function YIQ2RGBgamma(ByVal YIQ As YIQ) As RGBgamma
        Dim rgbgammaTemp As RGBgamma

        rgbgammaTemp.Rgamma = CType(YIQ.Y + 0.956 * YIQ.I + 0.621 * YIQ.Q, Integer)
        rgbgammaTemp.Ggamma = CType(YIQ.Y - 0.273 * YIQ.I - 0.647 * YIQ.Q, Integer)
        rgbgammaTemp.Bgamma = CType(YIQ.Y - 1.107 * YIQ.I + 1.704 * YIQ.Q, Integer)

        YIQ2RGBgamma = rgbgammaTemp
    End Function

    Private Function RGB2Gray(ByVal RGB As RGB) As Gray
        Return RGBgamma2Gray(RGB2RGBgamma(RGB))
    End Function
    ''' <summary>
    ''' Single luma value from the gamma-encoded channels, using the same weights as the Y of YUV
    ''' and YIQ.
    ''' </summary>
    Private Function RGBgamma2Gray(ByVal RGBgamma As RGBgamma) As Gray
        Dim GrayTemp As Gray

        GrayTemp.c = _
            CType(0.299 * RGBgamma.Rgamma + 0.587 * RGBgamma.Ggamma + 0.114 * RGBgamma.Bgamma, Integer)

        Return GrayTemp
    End Function

    ''' <summary>
    ''' Linear matrix applied straight to the 0–1 channel values, with no gamma step; white gives X
    ''' ≈ 0.9505, Y = 1.0 and Z ≈ 1.0888.
    ''' </summary>
    Private Function RGB2XYZ(ByVal RGB As RGB) As XYZ
        Dim rr, gg, bb As Single
        Dim xyzTemp As XYZ

        rr = CType(RGB.R / 255, Single)
        gg = CType(RGB.G / 255, Single)
        bb = CType(RGB.B / 255, Single)
        xyzTemp.X = CType(0.412453 * rr + 0.35758 * gg + 0.180423 * bb, Single)
        xyzTemp.Y = CType(0.212671 * rr + 0.71516 * gg + 0.072169 * bb, Single)
        xyzTemp.Z = CType(0.019334 * rr + 0.119193 * gg + 0.950227 * bb, Single)
        Return xyzTemp
    End Function
    ''' <summary>
    ''' Inverse matrix back to 0–1, then to bytes with no clamping, so XYZ values that map outside
    ''' 0–255 throw on the Byte conversion.
    ''' </summary>
    Private Function XYZ2RGB(ByVal XYZ As XYZ) As RGB
        Dim rr, gg, bb As Single
        Dim rgbTemp As RGB

        rr = CType(3.240479 * XYZ.X - 1.53715 * XYZ.Y - 0.498535 * XYZ.Z, Single)
        gg = CType(-0.969256 * XYZ.X + 1.875991 * XYZ.Y + 0.041556 * XYZ.Z, Single)
        bb = CType(0.055648 * XYZ.X - 0.204043 * XYZ.Y + 1.057311 * XYZ.Z, Single)
        rgbTemp.R = CType(rr * 255, Byte)
        rgbTemp.G = CType(gg * 255, Byte)
        rgbTemp.B = CType(bb * 255, Byte)

        Return rgbTemp
    End Function

    ''' <summary>
    ''' L is the midpoint of the largest and smallest channel on a 0–1 scale. S divides their spread
    ''' by their sum, or by 2 minus their sum when L is above 0.5, and the largest channel places
    ''' the hue. E.g. (255,128,0) gives max 1, min 0, L 0.5, S 1 and H = 60*(1 - 0.498) ≈ 30.
    ''' </summary>
    Private Function RGB2HLS(ByVal RGB As RGB) As HLS
        Dim rr, gg, bb As Single
        Dim hlsTemp As HLS
        Dim dblMax, dblMin As Single
        Dim Deltar, Deltag, Deltab As Single

        rr = CType(RGB.R / 255, Single)
        gg = CType(RGB.G / 255, Single)
        bb = CType(RGB.B / 255, Single)
        Dim Temperary() As Single = New Single() {rr, gg, bb}
        Array.Sort(Temperary)

        dblMax = Temperary(Temperary.Length - 1)
        dblMin = Temperary(0)
        hlsTemp.L = (dblMax + dblMin) / 2

        ' Equal channels mean a gray: the spread is zero, so S and H are set to 0 rather than
        ' dividing by zero.
        If dblMax = dblMin Then
            hlsTemp.S = 0
            hlsTemp.H = 0
        Else
            If hlsTemp.L <= 0.5 Then
                hlsTemp.S = (dblMax - dblMin) / (dblMax + dblMin)
            Else
                hlsTemp.S = (dblMax - dblMin) / (2 - dblMax - dblMin)
            End If
            ' Each Delta is how far that channel sits below the maximum, as a fraction of the
            ' spread: 0 for the largest channel and 1 for the smallest.
            Deltar = (dblMax - rr) / (dblMax - dblMin)
            Deltag = (dblMax - gg) / (dblMax - dblMin)
            Deltab = (dblMax - bb) / (dblMax - dblMin)
            ' Ties go to the first matching case, in the order red, green, blue.
            Select Case dblMax
                Case rr
                    hlsTemp.H = CType(60 * (Deltab - Deltag), Integer)
                Case gg
                    hlsTemp.H = CType(60 * (2 + Deltar - Deltab), Integer)
                Case bb
                    hlsTemp.H = CType(60 * (4 + Deltag - Deltar), Integer)
            End Select
            ' The red case can go negative, e.g. magenta gives -60, so the hue is wrapped into
            ' 0–359 (here 300).
            hlsTemp.H = AdjustDegrees(hlsTemp.H)
        End If

        Return hlsTemp
    End Function
    ''' <summary>
    ''' Rebuilds the largest and smallest channel from L and S, then reads each channel off
    ''' GetRGBvalue at the hue shifted by +120 (red), 0 (green) and -120 (blue). E.g. H 30, L 0.5, S
    ''' 1 gives max 1 and min 0, red at 150 is 1, green at 30 is 0.5 and blue at 270 is 0, so the
    ''' result is (255,128,0).
    ''' </summary>
    Private Function HLS2RGB(ByVal HLS As HLS) As RGB
        Dim rr, gg, bb As Single
        Dim Deltah As Integer
        Dim dblMax, dblMin As Single
        Dim rgbTemp As RGB

        If HLS.L <= 0.5 Then
            dblMax = HLS.L * (1 + HLS.S)
        Else
            dblMax = HLS.L * (1 - HLS.S) + HLS.S
        End If
        ' L is the mean of the largest and smallest channel, so min = 2L - max.
        dblMin = 2 * HLS.L - dblMax

        If HLS.S = 0 Then 'H無意義
            rr = HLS.L
            gg = HLS.L
            bb = HLS.L
        Else
            Deltah = AdjustDegrees(HLS.H + 120)
            rr = GetRGBvalue(Deltah, dblMax, dblMin)
            Deltah = HLS.H
            gg = GetRGBvalue(Deltah, dblMax, dblMin)
            Deltah = AdjustDegrees(HLS.H - 120)
            bb = GetRGBvalue(Deltah, dblMax, dblMin)
            If bb < 0 Then
                Deltah = AdjustDegrees(HLS.H + 240)
                bb = GetRGBvalue(Deltah, dblMax, dblMin)
            End If
        End If
        rgbTemp.R = CType(rr * 255, Byte)
        rgbTemp.G = CType(gg * 255, Byte)
        rgbTemp.B = CType(bb * 255, Byte)

        HLS2RGB = rgbTemp
    End Function
    ''' <summary>
    ''' Trapezoid over the shifted hue: it rises from min to max over 0–59, holds max over 60–179,
    ''' falls back over 180–239 and holds min from 240 up. h is expected in 0–359, as the callers
    ''' wrap it.
    ''' </summary>
    Private Function GetRGBvalue(ByVal h As Integer, ByVal max As Single, ByVal min As Single) As Single
        Select Case h
            Case Is < 60
                GetRGBvalue = CType(min + (max - min) * h / 60, Single)
            Case Is < 180
                GetRGBvalue = max
            Case Is < 240
                GetRGBvalue = CType(min + (max - min) * (240 - h) / 60, Single)
            Case Else
                GetRGBvalue = min
        End Select
    End Function


    ''' <summary>
    ''' Works on the 0–255 scale: V is the largest channel and S is the spread times 255 over V. A
    ''' zero spread, which includes black where V is 0, leaves S and H at 0, so nothing divides by
    ''' zero.
    ''' </summary>
    Private Function RGB2HSV(ByVal RGB As RGB) As HSV
        Dim max, min As Integer
        Dim capacity As Double
        Dim hsvTemp As HSV
        Dim rh, gh, bh As Integer
        Dim Temperary() As Single = New Single() {RGB.R, RGB.G, RGB.B}

        Array.Sort(Temperary)
        max = CType(Temperary(Temperary.Length - 1), Integer)
        min = CType(Temperary(0), Integer)
        capacity = max - min
        hsvTemp.V = max
        If capacity = 0 Then
            hsvTemp.S = 0
        Else
            hsvTemp.S = CType(capacity * 255 / max, Integer)
        End If
        If hsvTemp.S = 0 Then
            hsvTemp.H = 0
        Else
            ' The max terms cancel in the differences below, so each case reduces to the usual hue
            ' formula, e.g. with red largest H = 60*(G - B)/spread, each product rounded
            ' separately. For (255,128,0): rh 195, gh 225, bh 255, so H = 255 - 225 = 30.
            rh = max - CType(RGB.R * 60 / capacity, Integer)
            gh = max - CType(RGB.G * 60 / capacity, Integer)
            bh = max - CType(RGB.B * 60 / capacity, Integer)
            ' Ties go to red, then green. A red-largest pixel with more blue than green gives a
            ' negative hue, which AdjustDegrees wraps.
            Select Case max
                Case RGB.R
                    hsvTemp.H = bh - gh
                Case RGB.G
                    hsvTemp.H = 120 + rh - bh
                Case RGB.B
                    hsvTemp.H = 240 + gh - rh
            End Select
            hsvTemp.H = AdjustDegrees(hsvTemp.H)
        End If

        Return hsvTemp
    End Function
    ''' <summary>
    ''' Inverse of RGB2HSV on the same scales; an S of 0 returns the gray V at once.
    ''' </summary>
    Private Function HSV2RGB(ByVal HSV As HSV) As RGB
        Dim rgbTemp As RGB

        If HSV.S = 0 Then
            rgbTemp.R = CType(HSV.V, Byte)
            rgbTemp.G = CType(HSV.V, Byte)
            rgbTemp.B = CType(HSV.V, Byte)
            Return rgbTemp
        End If

        ' Multiplying by 6 lets h \ 360 pick the 60-degree sector (0–5) and h Mod 360 give the
        ' position t inside it on a 0–359 scale. H must be within 0–359, as AdjustHSV ensures; any
        ' other value matches no case and returns black.
        Dim h As Integer = HSV.H * 6
        Dim t As Double = h Mod 360
        ' m is the smallest channel, n falls from V to m across the sector and p rises from m to
        ' V. E.g. H 30, S 255, V 255 gives h 180 and t 180, so sector 0 yields R 255, G = p =
        ' 127.5 rounded to 128 and B = m = 0.
        Dim m As Integer = CType(HSV.V * (255 - HSV.S) / 255, Integer)
        Dim n As Integer = CType(HSV.V * (255 - HSV.S * t / 360) / 255, Integer)
        Dim p As Integer = CType(HSV.V * (255 - HSV.S * (360 - t) / 360) / 255, Integer)

        Select Case h \ 360
            Case 0
                rgbTemp.R = CType(HSV.V, Byte)
                rgbTemp.G = CType(p, Byte)
                rgbTemp.B = CType(m, Byte)
            Case 1
                rgbTemp.R = CType(n, Byte)
                rgbTemp.G = CType(HSV.V, Byte)
                rgbTemp.B = CType(m, Byte)
            Case 2
                rgbTemp.R = CType(m, Byte)
                rgbTemp.G = CType(HSV.V, Byte)
                rgbTemp.B = CType(p, Byte)
            Case 3
                rgbTemp.R = CType(m, Byte)
                rgbTemp.G = CType(n, Byte)
                rgbTemp.B = CType(HSV.V, Byte)
            Case 4
                rgbTemp.R = CType(p, Byte)
                rgbTemp.G = CType(m, Byte)
                rgbTemp.B = CType(HSV.V, Byte)
            Case 5
                rgbTemp.R = CType(HSV.V, Byte)
                rgbTemp.G = CType(m, Byte)
                rgbTemp.B = CType(n, Byte)
        End Select

        HSV2RGB = rgbTemp
    End Function

    ''' <summary>
    ''' Each CMY component is the complement of its channel on a 0–1 scale, e.g. R 51 gives C 0.8.
    ''' </summary>
    Private Function RGB2CMY(ByVal RGB As RGB) As CMY
        Dim red, green, blue As Single
        Dim cmyTemp As CMY

        red = CType(RGB.R / 255, Single)
        green = CType(RGB.G / 255, Single)
        blue = CType(RGB.B / 255, Single)
        cmyTemp.C = 1 - red
        cmyTemp.M = 1 - green
        cmyTemp.Y = 1 - blue

        RGB2CMY = cmyTemp
    End Function
    ''' <summary>
    ''' C, M and Y must lie within 0–1: the Byte conversions come before the clamping and would
    ''' throw on values outside 0–255, which is why ChangeCMY runs AdjustCMY first.
    ''' </summary>
    Private Function CMY2RGB(ByVal CMY As CMY) As RGB
        Dim red, green, blue As Single
        Dim rgbTemp As RGB

        red = 1 - CMY.C
        green = 1 - CMY.M
        blue = 1 - CMY.Y
        rgbTemp.R = CType(red * 255, Byte)
        rgbTemp.G = CType(green * 255, Byte)
        rgbTemp.B = CType(blue * 255, Byte)
        rgbTemp.R = CType(AdjustValue(rgbTemp.R, 0, 255), Byte)
        rgbTemp.G = CType(AdjustValue(rgbTemp.G, 0, 255), Byte)
        rgbTemp.B = CType(AdjustValue(rgbTemp.B, 0, 255), Byte)

        CMY2RGB = rgbTemp
    End Function

    ''' <summary>
    ''' K is the smallest complement, that is 1 minus the largest channel, and C, M, Y are the other
    ''' complements rescaled by 1 - K; e.g. (255,128,0) gives K 0, C 0, M ≈ 0.498 and Y 1. For pure
    ''' black K is 1 and each division is 0/0, giving NaN.
    ''' </summary>
    Private Function RGB2CMYK(ByVal RGB As RGB) As CMYK
        Dim red, green, blue As Single
        Dim cmykTemp As CMYK

        red = CType(RGB.R / 255, Single)
        green = CType(RGB.G / 255, Single)
        blue = CType(RGB.B / 255, Single)
        Dim k_TempArray() As Single = New Single() {1 - red, 1 - green, 1 - blue}
        Array.Sort(k_TempArray)

        cmykTemp.K = k_TempArray(0)
        cmykTemp.C = CType((1.0 - red - cmykTemp.K) / (1 - cmykTemp.K), Single)
        cmykTemp.M = CType((1.0 - green - cmykTemp.K) / (1 - cmykTemp.K), Single)
        cmykTemp.Y = CType((1.0 - blue - cmykTemp.K) / (1 - cmykTemp.K), Single)

        RGB2CMYK = cmykTemp
    End Function
    ''' <summary>
    ''' Each channel is 1 minus C*(1-K)+K; sorting that sum against 1 and taking the smaller caps it
    ''' at 1, so no channel drops below 0. The values from the RGB2CMYK example return (255,128,0).
    ''' </summary>
    Private Function CMYK2RGB(ByVal CMYK As CMYK) As RGB
        Dim red, green, blue As Single
        Dim rgbTemp As RGB
        Dim k_TempArray_c() As Single = New Single() {1, CMYK.C * (1 - CMYK.K) + CMYK.K}
        Dim k_TempArray_m() As Single = New Single() {1, CMYK.M * (1 - CMYK.K) + CMYK.K}
        Dim k_TempArray_y() As Single = New Single() {1, CMYK.Y * (1 - CMYK.K) + CMYK.K}

        Array.Sort(k_TempArray_c)
        Array.Sort(k_TempArray_m)
        Array.Sort(k_TempArray_y)

        red = CType(1 - k_TempArray_c(0), Single)
        green = CType(1 - k_TempArray_m(0), Single)
        blue = CType(1 - k_TempArray_y(0), Single)
        rgbTemp.R = CType(red * 255, Byte)
        rgbTemp.G = CType(green * 255, Byte)
        rgbTemp.B = CType(blue * 255, Byte)
        CMYK2RGB = rgbTemp
    End Function

    ''' <summary>
    ''' Wraps any angle into 0–359 by adding or subtracting 360 until it fits: -90 gives 270, and
    ''' 725 gives 365 and then 5. The loop runs once for every 360 of distance.
    ''' </summary>
    Private Function AdjustDegrees(ByVal value As Integer) As Integer
        While True
            Select Case value
                Case Is < 0
                    value += 360
                Case Is >= 360
                    value -= 360
                Case Else
                    Return value
            End Select
        End While
    End Function
    ''' <summary>
    ''' Clamps value into minValue..maxValue. The upper bound is checked last, so if minValue
    ''' exceeded maxValue the result would be maxValue.
    ''' </summary>
    Private Function AdjustValue(ByVal value As Single, ByVal minValue As Single, _
        ByVal maxValue As Single) As Single
        If value < minValue Then
            value = minValue
        End If
        If value > maxValue Then
            value = maxValue
        End If
        Return value
    End Function
    ''' <summary>
    ''' True only for exact pure white or pure black, so near-black such as (0,0,1) does not match;
    ''' the result stays False when neither test passes.
    ''' </summary>
    Private Function isBlackWhite(ByVal RGB As RGB) As Boolean
        If isWhite(RGB) Or isBlack(RGB) Then
            isBlackWhite = True
        End If
    End Function
    Private Function isWhite(ByVal RGB As RGB) As Boolean
        Dim result As Boolean = True

        If RGB.R < 255 Then result = False
        If RGB.G < 255 Then result = False
        If RGB.B < 255 Then result = False
        isWhite = result
    End Function
    Private Function isBlack(ByVal RGB As RGB) As Boolean
        Dim result As Boolean = True

        If RGB.R > 0 Then result = False
        If RGB.G > 0 Then result = False
        If RGB.B > 0 Then result = False
        isBlack = result
    End Function
    Private Function AdjustRGB(ByVal RGB As RGB) As RGB
        RGB.R = CType(AdjustValue(RGB.R, 0, 255), Byte)
        RGB.G = CType(AdjustValue(RGB.G, 0, 255), Byte)
        RGB.B = CType(AdjustValue(RGB.B, 0, 255), Byte)

        Return RGB
    End Function
    Private Function AdjustCMY(ByVal CMY As CMY) As CMY
        CMY.C = AdjustValue(CMY.C, 0, 1)
        CMY.M = AdjustValue(CMY.M, 0, 1)
        CMY.Y = AdjustValue(CMY.Y, 0, 1)

        Return CMY
    End Function
    ''' <summary>
    ''' Clamps rather than wraps the hue, so a caller that wants wrap-around, as ChangeHSV does,
    ''' must call AdjustDegrees first.
    ''' </summary>
    Private Function AdjustHSV(ByVal HSV As HSV) As HSV
        HSV.H = CType(AdjustValue(HSV.H, 0, 359), Integer)
        HSV.S = CType(AdjustValue(HSV.S, 0, 255), Integer)
        HSV.V = CType(AdjustValue(HSV.V, 0, 255), Integer)

        Return HSV
    End Function

    Public Structure RGB
        Dim R As Byte
        Dim G As Byte
        Dim B As Byte
    End Structure
    ''' <summary>
    ''' Gamma-encoded channels on the 0–255 scale ChgGamma produces; the Integer fields also hold
    ''' inverse-matrix results that fall outside that range.
    ''' </summary>
    Public Structure RGBgamma
        Dim Rgamma As Integer
        Dim Ggamma As Integer
        Dim Bgamma As Integer
    End Structure
    Public Structure XYZ
        Dim X As Single
        Dim Y As Single
        Dim Z As Single
    End Structure
    Public Structure YUV
        Dim Y As Integer
        Dim U As Integer
        Dim V As Integer
    End Structure
    Public Structure Lab
        Dim L As Integer
        Dim a As Integer
        Dim b As Integer
    End Structure
    Public Structure Luv
        Dim L As Integer
        Dim u As Integer
        Dim v As Integer
    End Structure
    Public Structure YCbCr
        Dim Y As Integer
        Dim Cb As Integer
        Dim Cr As Integer
    End Structure
    ''' <summary>
    ''' Holds the rescaled values from RGBgamma2YC1C2, with the chroma parts carrying their fixed
    ''' offsets.
    ''' </summary>
    Public Structure YC1C2
        Dim Y As Single
        Dim C1 As Single
        Dim C2 As Single
    End Structure
    ''' <summary>
    ''' Components on a 0–1 scale, where 1 means none of the matching RGB channel.
    ''' </summary>
    Public Structure CMY
        Dim C As Single
        Dim M As Single
        Dim Y As Single
    End Structure
    Public Structure CMYK
        Dim C As Single
        Dim M As Single
        Dim Y As Single
        Dim K As Single
    End Structure
    ''' <summary>
    ''' H in degrees 0–359 and S and V on a 0–255 scale, as RGB2HSV produces and HSV2RGB expects.
    ''' </summary>
    Public Structure HSV
        Dim H As Integer
        Dim S As Integer
        Dim V As Integer
    End Structure
    ''' <summary>
    ''' H in degrees 0–359, while L and S are fractions from 0 to 1, unlike the 0–255 scale of HSV.
    ''' </summary>
    Public Structure HLS
        Dim H As Integer
        Dim L As Single
        Dim S As Single
    End Structure
    Public Structure YIQ
        Dim Y As Integer
        Dim I As Integer
        Dim Q As Integer
    End Structure
    Public Structure Gray
        Dim c As Integer
    End Structure

End Class
