Namespace QuaneVel
Module modMagicLibrary

    ''
    ''' <summary>
    ''' Force linking in assemblies from libraries.
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' The linker will strip out references to libraries
    ''' if the library is not used (for example needed by
    ''' the Property Grid).
    ''' 
    ''' Put a call to Check from some code say the first
    ''' screen that is loaded at runtime.
    ''' 
    ''' For each set of components you intend to use ensure
    ''' reference exists below.  
    ''' </remarks>
    Public Sub Check()

        ' Creating a CommandImage references the DotNetMagic assembly from code, as the remarks
        ' above require; ToString only uses the instance.
        Dim commandimage As New Crownwood.DotNetMagic.Common.CommandImage()
        commandimage.ToString()

    End Sub
End Module
End Namespace
