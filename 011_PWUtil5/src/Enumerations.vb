''' <summary>
''' Declares three enumerations: internal action states, icon categories, and public action states
''' whose values rise in steps of five.
''' </summary>
Friend Enum enumActionState
    Waiting = 0
    Active = 1
    Exception = 2
End Enum

Public Enum enumDtmIconType
    CHANNEL = 0
    COMMUNICATION = 1
    DEVICE = 2
    GATEWAY = 3
End Enum

Public Enum enumPWActionState
    INITIALIZED = 0
    ACTIVE = 5
    DONESUCCESS = 10
    DONECANCEL = 15
    DONEERROR = 20
End Enum
