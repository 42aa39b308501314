''' <summary>
''' Contract requiring a parameterless Update method and a read-only string ID.
''' </summary>
Public Interface IPWLanguage
    Sub Update()
    ReadOnly Property ID() As String
End Interface
