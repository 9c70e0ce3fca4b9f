<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecurityImport
  Inherits System.Windows.Forms.Form

  'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Windows フォーム デザイナーで必要です。
  Private components As System.ComponentModel.IContainer

  'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
  'Windows フォーム デザイナーを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSecurityImport))
    Me.btnCansel = New Janus.Windows.EditControls.UIButton
    Me.btnOk = New Janus.Windows.EditControls.UIButton
    Me.uiButton8 = New Janus.Windows.EditControls.UIButton
    Me.uiButton7 = New Janus.Windows.EditControls.UIButton
    Me.uiButton6 = New Janus.Windows.EditControls.UIButton
    Me.uiButton5 = New Janus.Windows.EditControls.UIButton
    Me.uiButton4 = New Janus.Windows.EditControls.UIButton
    Me.uiButton3 = New Janus.Windows.EditControls.UIButton
    Me.uiButton11 = New Janus.Windows.EditControls.UIButton
    Me.uiButton10 = New Janus.Windows.EditControls.UIButton
    Me.uiButton9 = New Janus.Windows.EditControls.UIButton
    Me.SuspendLayout()
    '
    'btnCansel
    '
    Me.btnCansel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.btnCansel.Location = New System.Drawing.Point(888, 520)
    Me.btnCansel.Name = "btnCansel"
    Me.btnCansel.Size = New System.Drawing.Size(72, 32)
    Me.btnCansel.TabIndex = 9
    Me.btnCansel.Text = "キャンセル"
    Me.btnCansel.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
    '
    'btnOk
    '
    Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.btnOk.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.btnOk.Location = New System.Drawing.Point(808, 520)
    Me.btnOk.Name = "btnOk"
    Me.btnOk.Size = New System.Drawing.Size(72, 32)
    Me.btnOk.TabIndex = 8
    Me.btnOk.Text = "OK"
    Me.btnOk.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
    '
    'uiButton8
    '
    Me.uiButton8.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton8.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton8.Image = CType(resources.GetObject("uiButton8.Image"), System.Drawing.Image)
    Me.uiButton8.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton8.ImageIndex = 1
    Me.uiButton8.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton8.Location = New System.Drawing.Point(552, 520)
    Me.uiButton8.Name = "uiButton8"
    Me.uiButton8.Size = New System.Drawing.Size(120, 32)
    Me.uiButton8.TabIndex = 56
    Me.uiButton8.Text = "２項目 > 件数"
    Me.uiButton8.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton7
    '
    Me.uiButton7.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton7.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton7.Image = CType(resources.GetObject("uiButton7.Image"), System.Drawing.Image)
    Me.uiButton7.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton7.ImageIndex = 1
    Me.uiButton7.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton7.Location = New System.Drawing.Point(424, 520)
    Me.uiButton7.Name = "uiButton7"
    Me.uiButton7.Size = New System.Drawing.Size(120, 32)
    Me.uiButton7.TabIndex = 55
    Me.uiButton7.Text = "２項目 > 数量"
    Me.uiButton7.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton6
    '
    Me.uiButton6.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton6.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton6.Image = CType(resources.GetObject("uiButton6.Image"), System.Drawing.Image)
    Me.uiButton6.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton6.ImageIndex = 1
    Me.uiButton6.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton6.Location = New System.Drawing.Point(296, 520)
    Me.uiButton6.Name = "uiButton6"
    Me.uiButton6.Size = New System.Drawing.Size(120, 32)
    Me.uiButton6.TabIndex = 54
    Me.uiButton6.Text = "２項目 > 単価"
    Me.uiButton6.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton5
    '
    Me.uiButton5.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton5.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton5.Image = CType(resources.GetObject("uiButton5.Image"), System.Drawing.Image)
    Me.uiButton5.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton5.ImageIndex = 1
    Me.uiButton5.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton5.Location = New System.Drawing.Point(168, 520)
    Me.uiButton5.Name = "uiButton5"
    Me.uiButton5.Size = New System.Drawing.Size(120, 32)
    Me.uiButton5.TabIndex = 53
    Me.uiButton5.Text = "２項目 > 金額"
    Me.uiButton5.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton4
    '
    Me.uiButton4.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton4.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton4.Image = CType(resources.GetObject("uiButton4.Image"), System.Drawing.Image)
    Me.uiButton4.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton4.ImageIndex = 1
    Me.uiButton4.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton4.Location = New System.Drawing.Point(40, 520)
    Me.uiButton4.Name = "uiButton4"
    Me.uiButton4.Size = New System.Drawing.Size(120, 32)
    Me.uiButton4.TabIndex = 52
    Me.uiButton4.Text = "２項目 > 数字"
    Me.uiButton4.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton3
    '
    Me.uiButton3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton3.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton3.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton3.ImageIndex = 1
    Me.uiButton3.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton3.Location = New System.Drawing.Point(952, 184)
    Me.uiButton3.Name = "uiButton3"
    Me.uiButton3.Size = New System.Drawing.Size(8, 32)
    Me.uiButton3.TabIndex = 51
    Me.uiButton3.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
    '
    'uiButton11
    '
    Me.uiButton11.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton11.Image = CType(resources.GetObject("uiButton11.Image"), System.Drawing.Image)
    Me.uiButton11.ImageIndex = 1
    Me.uiButton11.ImageSize = New System.Drawing.Size(32, 32)
    Me.uiButton11.Location = New System.Drawing.Point(456, 176)
    Me.uiButton11.Name = "uiButton11"
    Me.uiButton11.Size = New System.Drawing.Size(30, 32)
    Me.uiButton11.TabIndex = 57
    Me.uiButton11.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
    '
    'uiButton10
    '
    Me.uiButton10.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton10.BackgroundStyle = Janus.Windows.UI.BackgroundStyle.Office2003
    Me.uiButton10.Image = CType(resources.GetObject("uiButton10.Image"), System.Drawing.Image)
    Me.uiButton10.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
    Me.uiButton10.ImageIndex = 1
    Me.uiButton10.ImageSize = New System.Drawing.Size(24, 24)
    Me.uiButton10.Location = New System.Drawing.Point(16, 176)
    Me.uiButton10.Name = "uiButton10"
    Me.uiButton10.Size = New System.Drawing.Size(928, 32)
    Me.uiButton10.TabIndex = 58
    Me.uiButton10.Text = "      マイナス件数は除外する"
    Me.uiButton10.TextAlignment = Janus.Windows.UI.StringAlignment.Far
    '
    'uiButton9
    '
    Me.uiButton9.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.uiButton9.Image = CType(resources.GetObject("uiButton9.Image"), System.Drawing.Image)
    Me.uiButton9.ImageIndex = 1
    Me.uiButton9.ImageSize = New System.Drawing.Size(32, 32)
    Me.uiButton9.Location = New System.Drawing.Point(16, 176)
    Me.uiButton9.Name = "uiButton9"
    Me.uiButton9.Size = New System.Drawing.Size(30, 32)
    Me.uiButton9.TabIndex = 59
    Me.uiButton9.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
    '
    'frmSecurityImport
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(968, 573)
    Me.ControlBox = False
    Me.Controls.Add(Me.uiButton11)
    Me.Controls.Add(Me.uiButton8)
    Me.Controls.Add(Me.uiButton7)
    Me.Controls.Add(Me.uiButton6)
    Me.Controls.Add(Me.uiButton5)
    Me.Controls.Add(Me.uiButton4)
    Me.Controls.Add(Me.uiButton3)
    Me.Controls.Add(Me.btnCansel)
    Me.Controls.Add(Me.btnOk)
    Me.Controls.Add(Me.uiButton10)
    Me.Controls.Add(Me.uiButton9)
    Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
    Me.Name = "frmSecurityImport"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Frm_SecurityImport"
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents btnCansel As Janus.Windows.EditControls.UIButton
  Friend WithEvents btnOk As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton8 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton7 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton6 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton5 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton4 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton3 As Janus.Windows.EditControls.UIButton
  Friend WithEvents clmMark As Janus.Windows.GridEX.GridEXColumn
  Friend WithEvents ImageList As System.Windows.Forms.ImageList
  Friend WithEvents uiButton9 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton10 As Janus.Windows.EditControls.UIButton
  Friend WithEvents uiButton11 As Janus.Windows.EditControls.UIButton
End Class
