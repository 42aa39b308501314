''' <summary>
''' IDs of QuaneVel
''' </summary>
''' <remarks></remarks>
Public Module GlobalConsts

    ''' <summary>
    ''' ID for the QuaneVel interface class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CCLASSID_PWPO As String = "{9AC09BB2-9741-4b43-92DB-DF99D928A18E}"

    ''' <summary>
    ''' Descriptor ID of the QuaneVel configurator.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CDESCRIPTOR_ID_PWDO_FDT As String = "{D9E8F758-745C-4729-B2A4-27BB838FA48D}"

    ''' <summary>
    ''' These GUID strings act as fixed identifiers, and any code or stored data that holds the old
    ''' text would no longer match a changed value.
    ''' </summary>
    Public Const CADDIN_ID_PWDC As String = "{5F25B385-9066-4CEA-869C-7ED38A22EF80}"

    ''' <summary>
    ''' Class IDs of the main, device catalogue, project and about windows, one per window kind, so
    ''' no two of them may share a value.
    ''' </summary>
    Public Const CCLASSID_WND_MAIN As String = "{D68A3662-A219-4166-856C-E582C163819E}"
    Public Const CCLASSID_WND_DEVICECATALOGUE As String = "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
    Public Const CCLASSID_WND_PROJECT As String = "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
    Public Const CCLASSID_WND_ABOUT As String = "{D42A1F8F-2DD8-4259-A8DF-CECA50B7F371}"

    'File extension in QuaneVel 4.0
    Public Const CEXT_PW40 As String = "PW4"

    'File extension in QuaneVel 5.0 (current version)
    Public Const CEXT_CURRENT As String = "PW5"

    'Template file extension in QuaneVel 4.0
    Public Const CEXT_TPL_PW4 As String = "TPW"

    'Template file extension in QuaneVel 5.0 (current version)
    Public Const CEXT_TPL_CURRENT As String = "TP5"

    ''' <summary>
    ''' Folder of the running program, ending with a separator.
    ''' </summary>
    Public Function GetApplicationPath() As String
        Return clsFile.AddDirSep(AppDomain.CurrentDomain.BaseDirectory)
    End Function

End Module
