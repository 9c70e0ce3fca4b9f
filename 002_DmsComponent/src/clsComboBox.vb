' Fills Janus UIComboBox controls with unique, non-empty text entries. Values come either from one
' column of a set of DataRows or from a single string. Text already in the list is never added
' again.
Imports Janus.Windows.EditControls

Public Class clsComboBox

    Sub New()

    End Sub

    Public Sub ItemIni(ByVal dRow() As DataRow, ByVal Node As String, ByVal cmbBox As UIComboBox)

        cmbBox.Items.Clear()
        cmbBox.Text = Nothing
        Me.ItemAdd_dRow(dRow, Node, cmbBox)

    End Sub

    ''' <summary>
    ''' Empty or Nothing Node exits, because VB treats "" = Nothing as true. Rows whose value is
    ''' DBNull or empty are skipped. Items are added as the loop runs, so a repeat later in the same
    ''' array is caught too. For example, rows "A", "B", "A" give two items.
    ''' </summary>
    Public Sub ItemAdd_dRow(ByVal dRow() As DataRow, ByVal Node As String, ByVal cmbBox As UIComboBox)

        If Node = Nothing Then Exit Sub

        For i As Integer = 0 To dRow.Length - 1
            Dim Chk As Boolean = True
            If cmbBox.Items.Count > 0 Then
                Dim j As Integer = 0
                For j = 0 To cmbBox.Items.Count - 1
                    If Not Me.OrIsDBNull(dRow(i)(Node)) Then
                        If CStr(dRow(i)(Node)) = cmbBox.Items(j).Text Then
                            Chk = False
                            Exit For
                        End If
                    Else
                        Chk = False
                        Exit For
                    End If
                Next
            End If
            If Chk = True AndAlso Not Me.OrIsDBNull(dRow(i)(Node)) Then
                cmbBox.Items.Add(dRow(i)(Node))
            End If
        Next

    End Sub


    Public Sub ItemAdd(ByVal Node As String, ByVal cmbBox As UIComboBox)

        If Node = Nothing Then Exit Sub

        If cmbBox.Items.Count > 0 Then
            For i As Integer = 0 To cmbBox.Items.Count - 1
                If Node = cmbBox.Items(i).Text Then
                    Exit Sub
                End If
            Next
        End If
        cmbBox.Items.Add(Node)

    End Sub

    ''' <summary>
    ''' True for DBNull and for values whose string form is empty, which includes Nothing.
    ''' </summary>
    Private Function OrIsDBNull(ByVal wObj As Object) As Boolean
        If IsDBNull(wObj) = True Then
            Return True
        ElseIf CStr(wObj) = Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
