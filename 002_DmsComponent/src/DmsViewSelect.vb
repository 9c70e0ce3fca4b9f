''' <summary>
''' Hosts several full-size views and shows one at a time. Edit stores a DataSet and a view object
''' and clears the children, so it must run before ViewAdd, which hands those stored values to each
''' new view's edit method. ViewSelect shows the child whose Name matches and hides the rest,
''' falling back to the child added by BackGroundAdd. upDateData forwards to the matching child's
''' own upDateData through late binding.
''' </summary>
Public Class DmsViewSelect

    Public Sub New()
        MyBase.New()

        '  この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Private Dst As DataSet
    Private iView As Object
    Public Sub Edit(ByVal iView As Object, ByVal Dst As DataSet)
        Me.iView = iView
        Me.Dst = Dst
        ' Removes every child, background included, so views must be added again after each Edit.
        Controls.Clear()
    End Sub

    Public Sub ViewSelect(Optional ByVal CtrlName As String = Nothing)
        Dim Chk As Boolean = False
        Dim i As Integer
        ' Hides every non-matching child; if several children share the name, all of them are
        ' shown.
        For i = 0 To Controls.Count - 1
            If Controls(i).Name = CtrlName Then
                Controls(i).Visible = True
                Chk = True
            Else
                Controls(i).Visible = False
            End If
        Next
        If Chk = True Then Exit Sub
        ' Reached only when no name matched; the first child named BackGround is shown.
        For i = 0 To Controls.Count - 1
            If Controls(i).Name = "BackGround" Then
                Controls(i).Visible = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the child's own result, True when no child has the name, and False when the
    ''' late-bound call throws, e.g. because the child has no upDateData member.
    ''' </summary>
    Public Function upDateData(Optional ByVal CtrlName As String = Nothing) As Boolean
        Dim i As Integer
        Dim iObject As Object

        Try
            For i = 0 To Controls.Count - 1
                If Controls(i).Name = CtrlName Then
                    iObject = Controls(i)
                    upDateData = iObject.upDateData
                    Exit Function
                End If
            Next
            upDateData = True
        Catch ex As Exception
            upDateData = False
            Exit Function
        End Try
    End Function

    Public Sub BackGroundAdd(ByVal addObject As Object)
        Try
            With addObject
                ' Late-bound property sets; the fixed name is what ViewSelect falls back to. On
                ' any failure the message goes to the console and the object is not added.
                .Location = New System.Drawing.Point(0, 0)
                .Visible = True
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Name = "BackGround"
            End With

            Me.Controls.Add(addObject)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)
        End Try
    End Sub

    Public Sub ViewAdd(ByVal addObject As Object, ByVal objectName As String)
        Try
            With addObject
                .Location = New System.Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Name = objectName
                ' Passes the DataSet, the view object and this container; before Edit has run, Dst
                ' and iView are Nothing. The view starts hidden until ViewSelect names it.
                .edit(Me.Dst, Me.iView, Me)
                .Visible = False
            End With

            Me.Controls.Add(addObject)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)
        End Try
    End Sub

End Class
