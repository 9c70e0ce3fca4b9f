''' <summary>
''' Shown by clsDataSet on its own thread while an encrypted file is written or read. Label1 holds
''' the message; PictureBox1 to PictureBox3 are the pictures it swaps.
''' </summary>
Public Class frmSecurityAccessMessage
  Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

  Public Sub New()
    MyBase.New()

    'この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

  End Sub

#End Region

End Class
