<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopySetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UiTab1 As Janus.Windows.UI.Tab.UITab
    Friend WithEvents UiTabPage1 As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbCopyType As Janus.Windows.EditControls.UIComboBox
    Friend WithEvents cmbTargetControl As Janus.Windows.EditControls.UIComboBox
    Friend WithEvents txtQuantity As Janus.Windows.GridEX.EditControls.IntegerUpDown
    Friend WithEvents btnOK As Janus.Windows.EditControls.UIButton
    Friend WithEvents btnCancel As Janus.Windows.EditControls.UIButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtTargetFolda As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents lblTargetFolda As System.Windows.Forms.Label
    Friend WithEvents lblFoldaControl As System.Windows.Forms.Label
    Friend WithEvents lblCopyType As System.Windows.Forms.Label
    Friend WithEvents btnFoldaSelect As Janus.Windows.EditControls.UIButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCopySetting))
        Me.UiTab1 = New Janus.Windows.UI.Tab.UITab
        Me.UiTabPage1 = New Janus.Windows.UI.Tab.UITabPage
        Me.btnFoldaSelect = New Janus.Windows.EditControls.UIButton
        Me.txtTargetFolda = New Janus.Windows.GridEX.EditControls.EditBox
        Me.lblTargetFolda = New System.Windows.Forms.Label
        Me.btnOK = New Janus.Windows.EditControls.UIButton
        Me.btnCancel = New Janus.Windows.EditControls.UIButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtQuantity = New Janus.Windows.GridEX.EditControls.IntegerUpDown
        Me.cmbTargetControl = New Janus.Windows.EditControls.UIComboBox
        Me.cmbCopyType = New Janus.Windows.EditControls.UIComboBox
        Me.lblFoldaControl = New System.Windows.Forms.Label
        Me.lblCopyType = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.UiTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTab1.SuspendLayout()
        Me.UiTabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UiTab1
        '
        Me.UiTab1.Controls.Add(Me.UiTabPage1)
        Me.UiTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiTab1.Location = New System.Drawing.Point(0, 0)
        Me.UiTab1.Name = "UiTab1"
        Me.UiTab1.ShowTabs = False
        Me.UiTab1.Size = New System.Drawing.Size(440, 98)
        Me.UiTab1.TabIndex = 0
        Me.UiTab1.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.UiTabPage1})
        Me.UiTab1.VisualStyle = Janus.Windows.UI.Tab.TabVisualStyle.Office2003
        '
        'UiTabPage1
        '
        Me.UiTabPage1.Controls.Add(Me.btnFoldaSelect)
        Me.UiTabPage1.Controls.Add(Me.txtTargetFolda)
        Me.UiTabPage1.Controls.Add(Me.lblTargetFolda)
        Me.UiTabPage1.Controls.Add(Me.btnOK)
        Me.UiTabPage1.Controls.Add(Me.btnCancel)
        Me.UiTabPage1.Controls.Add(Me.Label3)
        Me.UiTabPage1.Controls.Add(Me.txtQuantity)
        Me.UiTabPage1.Controls.Add(Me.cmbTargetControl)
        Me.UiTabPage1.Controls.Add(Me.cmbCopyType)
        Me.UiTabPage1.Controls.Add(Me.lblFoldaControl)
        Me.UiTabPage1.Controls.Add(Me.lblCopyType)
        Me.UiTabPage1.Location = New System.Drawing.Point(1, 1)
        Me.UiTabPage1.Name = "UiTabPage1"
        Me.UiTabPage1.Size = New System.Drawing.Size(438, 96)
        Me.UiTabPage1.TabIndex = 0
        Me.UiTabPage1.Text = "New Tab"
        '
        'btnFoldaSelect
        '
        Me.btnFoldaSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFoldaSelect.Location = New System.Drawing.Point(352, 40)
        Me.btnFoldaSelect.Name = "btnFoldaSelect"
        Me.btnFoldaSelect.Size = New System.Drawing.Size(76, 20)
        Me.btnFoldaSelect.TabIndex = 10
        Me.btnFoldaSelect.Text = "Folda Select"
        Me.btnFoldaSelect.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'txtTargetFolda
        '
        Me.txtTargetFolda.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtTargetFolda.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtTargetFolda.Location = New System.Drawing.Point(100, 40)
        Me.txtTargetFolda.Name = "txtTargetFolda"
        Me.txtTargetFolda.Size = New System.Drawing.Size(244, 19)
        Me.txtTargetFolda.TabIndex = 9
        Me.txtTargetFolda.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtTargetFolda.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'lblTargetFolda
        '
        Me.lblTargetFolda.AutoSize = True
        Me.lblTargetFolda.BackColor = System.Drawing.Color.Transparent
        Me.lblTargetFolda.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetFolda.Location = New System.Drawing.Point(8, 44)
        Me.lblTargetFolda.Name = "lblTargetFolda"
        Me.lblTargetFolda.Size = New System.Drawing.Size(76, 16)
        Me.lblTargetFolda.TabIndex = 8
        Me.lblTargetFolda.Text = "Target Folda"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(268, 68)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 20)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 68)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 20)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(356, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Items"
        '
        'txtQuantity
        '
        Me.txtQuantity.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtQuantity.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtQuantity.Location = New System.Drawing.Point(268, 12)
        Me.txtQuantity.Maximum = 32768
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(76, 19)
        Me.txtQuantity.TabIndex = 4
        Me.txtQuantity.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.txtQuantity.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'cmbTargetControl
        '
        Me.cmbTargetControl.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cmbTargetControl.Location = New System.Drawing.Point(100, 68)
        Me.cmbTargetControl.Name = "cmbTargetControl"
        Me.cmbTargetControl.Size = New System.Drawing.Size(160, 20)
        Me.cmbTargetControl.TabIndex = 3
        Me.cmbTargetControl.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'cmbCopyType
        '
        Me.cmbCopyType.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cmbCopyType.Location = New System.Drawing.Point(100, 12)
        Me.cmbCopyType.Name = "cmbCopyType"
        Me.cmbCopyType.Size = New System.Drawing.Size(160, 20)
        Me.cmbCopyType.TabIndex = 2
        Me.cmbCopyType.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'lblFoldaControl
        '
        Me.lblFoldaControl.AutoSize = True
        Me.lblFoldaControl.BackColor = System.Drawing.Color.Transparent
        Me.lblFoldaControl.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFoldaControl.Location = New System.Drawing.Point(8, 72)
        Me.lblFoldaControl.Name = "lblFoldaControl"
        Me.lblFoldaControl.Size = New System.Drawing.Size(80, 16)
        Me.lblFoldaControl.TabIndex = 1
        Me.lblFoldaControl.Text = "Folda Control"
        '
        'lblCopyType
        '
        Me.lblCopyType.AutoSize = True
        Me.lblCopyType.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyType.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCopyType.Location = New System.Drawing.Point(8, 16)
        Me.lblCopyType.Name = "lblCopyType"
        Me.lblCopyType.Size = New System.Drawing.Size(65, 16)
        Me.lblCopyType.TabIndex = 0
        Me.lblCopyType.Text = "Copy Type"
        '
        'frmCopySetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(440, 98)
        Me.Controls.Add(Me.UiTab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopySetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CopySetting"
        CType(Me.UiTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTab1.ResumeLayout(False)
        Me.UiTabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
