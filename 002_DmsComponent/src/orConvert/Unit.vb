' Converts lengths between units; each unit field gives its size with mm as 1.
Namespace orConvert
Public Class Unit

  Public Shared m As Object = 1000
  Public Shared cm As Object = 10
  Public Shared mm As Object = 1
  Public Shared inch As Object = 25.4
  Public Shared inch10 As Object = 254
  Public Shared point As Object = 0.3515

  '单位变换
  Public Sub New()
  End Sub
  Public Shared Function Length(ByVal tempLength As Single, _
      ByVal motoUnit As Single, _
              ByVal sakiUnit As Single) As Single

    ' For example, 2 inch to cm: 2 * 25.4 / 10 = 5.08.
    Length = tempLength * motoUnit / sakiUnit

  End Function
End Class
End Namespace
