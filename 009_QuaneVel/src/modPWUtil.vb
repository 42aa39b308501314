' Creates a clsTimeMeasure and takes its string form into a local.
Imports PWUtil5

Namespace QuaneVel
Module modPWUtil
  Public Sub Check()
    Dim ct As New clsTimeMeasure
    Dim str As String
    str = ct.ToString()
  End Sub
End Module
End Namespace
