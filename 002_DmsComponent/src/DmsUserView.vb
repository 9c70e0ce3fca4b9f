Imports System.ComponentModel

''' <summary>
''' A control that turns two configurable keys, Tab and Escape by default, into forward and backward
''' focus moves among its child controls. Before each move it raises MoveFocusNext or MoveFocusPrev,
''' and a handler can set Cancel to True to stop the default move. A shared Main starts a one-second
''' System.Timers.Timer whose handler sets the shared MouseButton flag, then waits on the console
''' for Enter.
''' </summary>
Public Class DmsUserView

    Public Sub New()
        MyBase.New()

        '  この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region "KeyShort Edit"

    ''' <summary>
    ''' Shared by every instance; its only assignment is to True, in OnTimedEvent.
    ''' </summary>
    Private Shared MouseButton As Boolean


    <Description("フォーカスの移動に使うキーの設定。（次移動）")> _
    <DefaultValue(Keys.Tab)> _
    Public Property MoveFocusNextKey() As Keys
        Get
            Return m_MoveFocusNextKey
        End Get
        Set(ByVal Value As Keys)
            m_MoveFocusNextKey = Value
        End Set
    End Property
    Private m_MoveFocusNextKey As Keys = Keys.Tab
    Event MoveFocusNext(ByVal ctlForm As Control, ByRef Cancel As Boolean)

    Event MoveFocusPrev(ByVal ctlForm As Control, ByRef Cancel As Boolean)
    <Description("フォーカスの移動に使うキーの設定。（前移動）")> _
    <DefaultValue(Keys.Escape)> _
    Public Property MoveFocusPrevKey() As Keys
        Get
            Return Me.m_MoveFocusPrevKey
        End Get
        Set(ByVal Value As Keys)
            Me.m_MoveFocusPrevKey = Value
        End Set
    End Property
    Private m_MoveFocusPrevKey As Keys = Keys.Escape

    ''' <summary>
    ''' e.KeyCode carries no modifier bits, so Shift+Tab also matches the Tab key; if both key
    ''' properties hold the same key, only the first Case runs. The base call at the end runs for
    ''' every key, so KeyDown subscribers still see keys that moved focus.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' CancelがFalseで呼ばれると
        ' デフォルト処理が実行されます。
        Dim Cancel As Boolean = False

        Select Case e.KeyCode
            Case Me.m_MoveFocusNextKey
                ' 次移動イベント発生
                RaiseEvent MoveFocusNext(Me.ActiveControl, Cancel)

                ' キャンセルされていなかったら
                ' 標準処理でフォーカスを移動
                If Cancel = False Then
                    ' Arguments: forward, tab-stop controls only, nested children included, no
                    ' wrap, so past the last control focus stays where it is.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, False)
                End If
            Case Me.m_MoveFocusPrevKey
                ' 前移動イベント発生
                RaiseEvent MoveFocusPrev(Me.ActiveControl, Cancel)

                ' キャンセルされていなかったら
                ' 標準処理でフォーカスを移動
                If Cancel = False Then
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, False)
                End If
        End Select

        MyBase.OnKeyDown(e)
    End Sub

#End Region

#Region "Mouse Timer"
    Public Shared Sub Main()
        Dim aTimer As New System.Timers.Timer()
        AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
        ' Set the Interval to 1 second (1000 milliseconds).
        aTimer.Interval = 1000
        aTimer.Enabled = True

        Console.WriteLine("Press the Enter key to exit the program.")
        Console.ReadLine()

        ' Keep the timer alive until the end of Main.
        GC.KeepAlive(aTimer)
    End Sub

    ' Specify what you want to happen when the Elapsed event is 
    ' raised.
    Private Shared Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Runs on a thread-pool thread, because no SynchronizingObject is set on the timer, so it
        ' touches only the shared field.
        MouseButton = True
    End Sub


#End Region


End Class
