Imports JALREFEN.Interfaces

Namespace QuaneVel.Print
''' <summary>
''' What the frame hands to the print assembly at start: the system information, the language and
''' the business kernel whose project is printed.
''' </summary>
Public Class clsShared
    Public Shared QuaneVelSystemInformation As IQuaneVelSystemInformation
    Public Shared MainLanguage As PWUtil5.clsLanguage
    Public Shared SOLRIREL As IQuaneVelKernel
End Class
End Namespace
