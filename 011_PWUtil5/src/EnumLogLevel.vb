''' <summary>
''' Log levels handed to PWDebug.ShowData as its type; LEVEL1 is the error level (PROT_ERROR).
''' </summary>
Public Enum EnumLogLevel
    LEVEL1 = PWDebug.PROT_ERROR
End Enum
