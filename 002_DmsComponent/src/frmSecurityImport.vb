''' <summary>
''' Windows form whose constructor runs InitializeComponent. It keeps private year, month,
''' department name, server name, record number and key-table ID values, plus a colour constant.
''' </summary>
Public Class frmSecurityImport
    Inherits System.Windows.Forms.Form

  Private mYear As Integer
  Private mMonth As Integer
  Private mHeadName As String              '部署名
  Private mServerName As String

  Private mRecCode As Long                 'レコード番号
  Private mDataKey As Long                 '基幹テーブルID

  Private Const ColorNomal As Integer = 16777151 '背景エラー色
#Region " Windows フォーム デザイナで生成されたコード "

  Public Sub New()
    MyBase.New()

    'この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    'InitializeComponent() 呼び出しの後で初期化を追加します。

  End Sub

#End Region

End Class
