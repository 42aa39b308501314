' Enumerates three profile dialog modes, numbered 0 to 2 in declaration order.
Namespace QuaneVel
Public Enum ProfileDialogType
    prfdAddModify
    prfdLoad
    prfdRenameDelete
End Enum
End Namespace
