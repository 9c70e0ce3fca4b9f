Partial Class DmsViewSelect
    Inherits System.Windows.Forms.UserControl

#Region " Windows フォーム デザイナで生成されたコード "

    'UserControl はコンポーネント クラスをオーバーライドします Dispose はコンポーネントリストをクリーンアップする場合に使用します。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'DmsViewSelect
        '
        Me.Name = "DmsViewSelect"
        Me.Size = New System.Drawing.Size(520, 352)

    End Sub

#End Region

End Class
