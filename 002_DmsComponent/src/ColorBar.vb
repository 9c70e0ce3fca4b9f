''' <summary>
''' Paints a gradient strip that grows lighter from left to right. Edit builds a bitmap the size of
''' the control and fills each pixel column with one level that rises in multiples of colorStep,
''' then assigns the bitmap to Image. rFlg, gFlg and bFlg choose which channels carry that level,
''' and the other channels stay 0, so all three flags give a grey ramp. Set colorStep and the flags
''' before calling Edit, because the picture is only rebuilt there.
''' </summary>
Public Class ColorBar

    Public Sub New()
        MyBase.New()

        '  この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()

        '  InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private _colorStep As Integer = 1
    Public Property colorStep() As Integer
        Get
            Return _colorStep
        End Get
        Set(ByVal Value As Integer)
            _colorStep = Value
        End Set
    End Property

    Private _rFlg As Boolean = True
    Public Property rFlg() As Boolean
        Get
            Return _rFlg
        End Get
        Set(ByVal Value As Boolean)
            _rFlg = Value
        End Set
    End Property

    Private _gFlg As Boolean = True
    Public Property gFlg() As Boolean
        Get
            Return _gFlg
        End Get
        Set(ByVal Value As Boolean)
            _gFlg = Value
        End Set
    End Property

    Private _bFlg As Boolean = True
    Public Property bFlg() As Boolean
        Get
            Return _bFlg
        End Get
        Set(ByVal Value As Boolean)
            _bFlg = Value
        End Set
    End Property

    Public Sub Edit()
        Dim thisBitMap As New Bitmap(Me.Width, Me.Height)
        Dim i As Integer
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim s As Integer
        Dim w As Single
        Dim j As Integer
        For i = 0 To Me.Width - 1
            ' The level is the column's share of the width times the step count, rounded, times
            ' colorStep; e.g. Width 256, colorStep 16: Round(16.5) is 16, column 128 gives 8*16 =
            ' 128, column 255 gives CInt(15.94) = 16, so 256, clipped to 255 below.
            s = CInt(i / Me.Width * Math.Round(256 / colorStep + 0.5)) * colorStep
            If s > 255 Then
                s = 255
            End If

            If rFlg = True Then
                r = s
            Else
                r = 0
            End If
            If gFlg = True Then
                g = s
            Else
                g = 0
            End If
            If bFlg = True Then
                b = s
            Else
                b = 0
            End If
            For j = 0 To CInt(w)
                Dim k As Integer
                For k = 0 To thisBitMap.Height - 1
                    thisBitMap.SetPixel(i, k, Color.FromArgb(255, r, g, b))
                Next
            Next
        Next
        Image = thisBitMap
    End Sub

End Class
