''' <summary>
''' Keeps a single project-wide error handler reference, which stays Nothing until something assigns
''' it.
''' </summary>
Module modGlobalVariables

    Public SOLRIRELError As JALREFEN.Interfaces.IQuaneVelErrorHandler

End Module
