Namespace QuaneVel
''' <summary>
''' State of the error indicator in the status bar, as the index of its image in imgStatusbar
''' (errorInactive.ico, errorActive.ico).
''' </summary>
Friend Enum QuaneVelFehlerStatus
    Quittiert = 1
    Offen = 2
End Enum
End Namespace
