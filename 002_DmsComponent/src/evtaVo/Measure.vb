' Return a string's MeasureString width scaled by 0.87 and its height scaled by 0.82, in the
' page's current unit, so a measured 100 by 40 becomes 87 by 32.8.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace evtaVo
  
  Public Class Measure
    
    Public Shared Function StringWidth(ByVal e As PrintPageEventArgs, ByVal printString As String, ByVal printFont As Drawing.Font) As Single    
      Dim g As Graphics = e.Graphics
      StringWidth = g.MeasureString(printString, printFont).Width * 0.87
    End Function
    
    Public Shared Function StringHeight(ByVal e As PrintPageEventArgs, ByVal printString As String, ByVal printFont As Drawing.Font) As Single
      Dim g As Graphics = e.Graphics
      StringHeight = g.MeasureString(printString, printFont).Height * 0.82
    End Function
    
  End Class
  
End Namespace
