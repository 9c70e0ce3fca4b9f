' Stand-in for the Janus Windows Forms suite (Janus.Windows.GridEX), which no registry serves here:
' the edit boxes built on the standard NumericUpDown and TextBox.
Namespace GridEX
    Public Enum TextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum VisualStyle
        Standard
        Office2003
    End Enum

    ''' <summary>Declared by the designers only; it holds nothing here.</summary>
    Public Class GridEXColumn
    End Class
End Namespace

Namespace GridEX.EditControls
    Public Class IntegerUpDown
        Inherits NumericUpDown

        Public Property VisualStyle As VisualStyle

        Public Shadows Property Value() As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(ByVal Value As Integer)
                MyBase.Value = Value
            End Set
        End Property

        ''' <summary>Kept only: Mono draws no digits in a right-aligned NumericUpDown.</summary>
        Public Property TextAlignment As TextAlignment
    End Class

    Public Class EditBox
        Inherits TextBox

        Private _TextAlignment As TextAlignment
        Public Property VisualStyle As VisualStyle
        Public Property AutoScrollMargin As Size
        Public Property AutoScrollMinSize As Size

        Public Property TextAlignment() As TextAlignment
            Get
                Return _TextAlignment
            End Get
            Set(ByVal Value As TextAlignment)
                _TextAlignment = Value
                Select Case Value
                    Case TextAlignment.Near
                        TextAlign = HorizontalAlignment.Left
                    Case TextAlignment.Far
                        TextAlign = HorizontalAlignment.Right
                    Case Else
                        TextAlign = HorizontalAlignment.Center
                End Select
            End Set
        End Property
    End Class
End Namespace
