' Casts a new clsPWBaseCls to IQuaneVelDescriptor and reads its Id into a local.
Namespace QuaneVel
Module modJALREFEN
  Public Sub Check()
    With CType(New PWUtil5.clsPWBaseCls, JALREFEN.Interfaces.IQuaneVelDescriptor)
      Dim guid As String = .Id
    End With
  End Sub
End Module
End Namespace
