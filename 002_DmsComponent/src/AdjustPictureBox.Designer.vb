Partial Class AdjustPictureBox
    Inherits PictureBox

    Private components As System.ComponentModel.IContainer

    ' PictureBox 覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' 為 Windows 窗體設計工具的必要項
    ' 可以不斷地使用 Windows 窗體設計工具修改它。
    ' 不要使用程式碼編輯器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'AdjustPictureBox
        '
        components = New System.ComponentModel.Container

    End Sub

End Class
