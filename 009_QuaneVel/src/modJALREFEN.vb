Namespace QuaneVel
Module modJALREFEN
  ''' <summary>
  ''' Result is discarded; only constructing the object and reading Id has an effect.
  ''' </summary>
  Public Sub Check()
    With New PWUtil5.clsPWBaseCls
      Dim guid As String = .Id
    End With
  End Sub
End Module
End Namespace
