' Lets the user edit one copy setting held in dRow. On load, it fills the combo boxes with
' localized labels and shows the row's stored values. When OK is pressed, it maps the chosen
' labels back to numeric codes and writes every field into the same row. The caller must set dRow
' before the form loads.
Option Strict On
Public Class frmCopySetting


    Public Dst As DataSet
    ''' <summary>
    ''' Must have the columns copyType, targetFolda, targetControl and quantity; OK edits this row
    ''' in place rather than returning values.
    ''' </summary>
    Public dRow As DataRow

    Private Sub frmCopySetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblCopyType.Text = clsLanguageInfo.CopyType()
        lblTargetFolda.Text = clsLanguageInfo.targetFolda()
        lblFoldaControl.Text = clsLanguageInfo.FoldaControl()
        btnFoldaSelect.Text = clsLanguageInfo.FoldaSelect()

        cmbCopyType.Items.Clear()
        cmbCopyType.Items.Add(clsLanguageInfo.getCopyType(1))
        cmbCopyType.Items.Add(clsLanguageInfo.getCopyType(2))
        cmbCopyType.Items.Add(clsLanguageInfo.getCopyType(3))
        cmbCopyType.Items.Add(clsLanguageInfo.getCopyType(4))
        ' The stored code, 1 to 4, picks the localized label, and setting Text to that label
        ' selects the matching item.
        cmbCopyType.Text = clsLanguageInfo.getCopyType(CType(dRow("copyType"), Integer))

        txtTargetFolda.Text = CType(dRow("targetFolda"), String)

        cmbTargetControl.Items.Clear()
        cmbTargetControl.Items.Add(clsLanguageInfo.getTargetControl(1))
        cmbTargetControl.Items.Add(clsLanguageInfo.getTargetControl(2))
        cmbTargetControl.Text = clsLanguageInfo.getTargetControl(CType(dRow("targetControl"), Integer))

        txtQuantity.Value = CType(dRow("quantity"), Integer)

        ' Run after the stored values are loaded so the quantity box matches the saved copy type
        ' from the start.
        SetQuantity()
    End Sub

    ''' <summary>
    ''' Compares the combo text with each localized label. Types 2 and 3 show the quantity box: type
    ''' 2 steps by 128 with "MB", and type 3 steps by 10 with "Items". Types 1 and 4 hide the box.
    ''' </summary>
    Private Sub SetQuantity()
        Select Case cmbCopyType.Text
            Case clsLanguageInfo.getCopyType(1)
                txtQuantity.Visible = False
                Label3.Visible = False
            Case clsLanguageInfo.getCopyType(2)
                txtQuantity.Visible = True
                Label3.Visible = True
                Label3.Text = "MB"
                txtQuantity.Increment = 128
            Case clsLanguageInfo.getCopyType(3)
                txtQuantity.Visible = True
                Label3.Visible = True
                Label3.Text = "Items"
                txtQuantity.Increment = 10
            Case clsLanguageInfo.getCopyType(4)
                txtQuantity.Visible = False
                Label3.Visible = False
        End Select
    End Sub

    Private Sub cmbCopyType_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCopyType.SelectedItemChanged
        SetQuantity()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' If the text matches no label, the row keeps its previous code.
        Select Case cmbCopyType.Text
            Case clsLanguageInfo.getCopyType(1)
                dRow("copyType") = 1
            Case clsLanguageInfo.getCopyType(2)
                dRow("copyType") = 2
            Case clsLanguageInfo.getCopyType(3)
                dRow("copyType") = 3
            Case clsLanguageInfo.getCopyType(4)
                dRow("copyType") = 4
        End Select

        Select Case cmbTargetControl.Text
            Case clsLanguageInfo.getTargetControl(1)
                dRow("targetControl") = 1
            Case clsLanguageInfo.getTargetControl(2)
                dRow("targetControl") = 2
        End Select

        dRow("targetFolda") = txtTargetFolda.Text
        ' Written even when the box is hidden, so the loaded quantity is kept.
        dRow("quantity") = txtQuantity.Value
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without writing, leaving the row unchanged.
        Me.Close()
    End Sub

    Private Sub btnFoldaSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFoldaSelect.Click
        ' Only OK replaces the path; cancelling keeps the current text.
        Dim result As DialogResult = Me.FolderBrowserDialog1.ShowDialog()
        If result = DialogResult.OK Then
            txtTargetFolda.Text = Me.FolderBrowserDialog1.SelectedPath
        End If
    End Sub
End Class
