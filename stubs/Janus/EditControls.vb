' Stand-in for the Janus Windows Forms suite (Janus.Windows.EditControls), which no registry serves
' here: UIButton and UIComboBox built on the standard Button and ComboBox.
Namespace EditControls
    Public Enum ComboStyle
        Combo
        DropDownList
    End Enum

    ''' <summary>
    ''' A button showing its Text and its Image drawn at ImageSize. ImageIndex is only kept: with no
    ''' image list here it must not drop an Image set before it.
    ''' </summary>
    Public Class UIButton
        Inherits Button

        Private _Image As Image
        Private _ImageSize As Size = New Size(16, 16)
        Private _TextAlignment As UI.StringAlignment = UI.StringAlignment.Center

        Public Property VisualStyle As UI.VisualStyle
        Public Property BackgroundStyle As UI.BackgroundStyle
        Public Shadows Property ImageIndex As Integer = -1

        Public Shadows Property Image() As Image
            Get
                Return _Image
            End Get
            Set(ByVal Value As Image)
                _Image = Value
                ShowImage()
            End Set
        End Property

        Public Property ImageSize() As Size
            Get
                Return _ImageSize
            End Get
            Set(ByVal Value As Size)
                _ImageSize = Value
                ShowImage()
            End Set
        End Property

        Public Property ImageAlignment() As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                ImageAlign = Value
            End Set
        End Property

        Public Property TextAlignment() As UI.StringAlignment
            Get
                Return _TextAlignment
            End Get
            Set(ByVal Value As UI.StringAlignment)
                _TextAlignment = Value
                Select Case Value
                    Case UI.StringAlignment.Near
                        TextAlign = ContentAlignment.MiddleLeft
                    Case UI.StringAlignment.Far
                        TextAlign = ContentAlignment.MiddleRight
                    Case Else
                        TextAlign = ContentAlignment.MiddleCenter
                End Select
            End Set
        End Property

        Private Sub ShowImage()
            If _Image Is Nothing Then
                MyBase.Image = Nothing
            Else
                MyBase.Image = New Bitmap(_Image, _ImageSize)
            End If
        End Sub
    End Class

    Public Class UIComboBoxItem
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class UIComboBoxItemCollection
        Private ReadOnly Owner As ComboBox

        Friend Sub New(ByVal Owner As ComboBox)
            Me.Owner = Owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As UIComboBoxItem
            Get
                Return CType(Owner.Items(Index), UIComboBoxItem)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Owner.Items.Count
            End Get
        End Property

        Public Function Add(ByVal Value As Object) As Integer
            Return Owner.Items.Add(New UIComboBoxItem With {.Text = Convert.ToString(Value)})
        End Function

        Public Sub Clear()
            Owner.Items.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Text selects the item with that text (no item when none has it) and reads the selected
    ''' item's text.
    ''' </summary>
    Public Class UIComboBox
        Inherits ComboBox

        Private ReadOnly _Items As UIComboBoxItemCollection
        Public Property VisualStyle As UI.VisualStyle
        Public Event SelectedItemChanged As EventHandler

        Public Sub New()
            _Items = New UIComboBoxItemCollection(Me)
        End Sub

        Public Shadows ReadOnly Property Items() As UIComboBoxItemCollection
            Get
                Return _Items
            End Get
        End Property

        Public Property ComboStyle() As ComboStyle
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList, ComboStyle.DropDownList, ComboStyle.Combo)
            End Get
            Set(ByVal Value As ComboStyle)
                DropDownStyle = If(Value = ComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                If SelectedItem Is Nothing Then Return ""
                Return CType(SelectedItem, UIComboBoxItem).Text
            End Get
            Set(ByVal Value As String)
                Dim Index As Integer = -1
                For i As Integer = 0 To _Items.Count - 1
                    If _Items(i).Text = Value Then
                        Index = i
                        Exit For
                    End If
                Next
                SelectedIndex = Index
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedItemChanged(Me, e)
        End Sub
    End Class
End Namespace
