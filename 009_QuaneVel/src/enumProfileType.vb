' Enumerates three profile kinds, numbered 0 to 2, with EmptyProfile as 0.
Namespace QuaneVel
Public Enum enumProfileType
    EmptyProfile
    TabbedMDI
    ClassicMDI
End Enum
End Namespace
