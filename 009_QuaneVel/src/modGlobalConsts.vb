' Gathers constants shared across the program: registry key paths, relative data folder paths,
' settings section and value names, add-in setting names with their integer flag values, class
' identifiers, save-prompt result codes, wizard entry prefixes, a scan timeout and command-line
' keywords. Because they are Const, one can be composed from another at compile time, as the print
' section is built from the general settings section.
Namespace QuaneVel
Public Module modGlobalConsts
    'Application
    Public Const CSINGLEINSTANCEMUTEXID As String = "{C031DAA7-D778-4758-8D54-D285B6A06DC8}"
    ''' <summary>
    ''' REG_QUANEVEL_CORE is the parent key of REG_QUANEVEL, and every registry path here ends in a
    ''' backslash, so a subkey name can be appended directly.
    ''' </summary>
    Public Const REG_QUANEVEL_CORE As String = "Software\QuaneVel\"

    'Base Registry Path for own Keys
    Public Const REG_QUANEVEL As String = "Software\QuaneVel\QuaneVel 6.0\"

    ''' <summary>
    ''' Holds the same value as REG_QUANEVEL.
    ''' </summary>
    Public Const CREGPATH As String = "Software\QuaneVel\QuaneVel 6.0\"

    ''' <summary>
    ''' QUANEVEL_DATAPATH is QUANEVEL_ROOTPATH plus a version folder; both are relative and end in a
    ''' backslash, so a base folder has to be put in front of them.
    ''' </summary>
    Public Const QUANEVEL_ROOTPATH As String = "QuaneVel Consortium e.V\"
    Public Const QUANEVEL_DATAPATH As String = "QuaneVel Consortium e.V\QuaneVel 6.0\"
    'Sections
    Public Const CWINDOWDEFAULT As String = "QUANEVELWNDPOS.DEF"
    Public Const CPREVFILES As String = "PREVIOUSFILES"
    Public Const CFILE As String = "FILE"
    Public Const CSETTINGS As String = "Settings"
    ''' <summary>
    ''' Evaluates to Settings\Print, a subsection nested below CSETTINGS.
    ''' </summary>
    Public Const CPRINTSETTINGS As String = CSETTINGS & "\Print"
    Public Const CREGERRORINDICATOR As String = "ErrorIndicator"
    Public Const CREGDEVICESELECTOR As String = "DeviceSelector"
    Public Const CREGCATALOGUEADMIN As String = "CatalogueAdministration"
    Public Const CREGPWPO As String = "PWPO"

    Public Const CDEFAULTPWNAME As String = "PW Object"

    Public Const CPWADDIN As String = "PWADDIN"

    Public Const CPWADDIN_SETTINGS As String = "PWADDIN_SETTINGS"
    Public Const CPWADDIN_MANUFACTURER As String = "Manufacturer"
    Public Const CPWADDIN_STATE As String = "State"
    Public Const CPWADDIN_PROTECTED As String = "Protected"
    Public Const CPWADDIN_CONTROLS As String = "Controls"
    Public Const CPWADDIN_DOCKABLE As String = "Dockable"
    Public Const CPWADDIN_POSITION As String = "Position"
    Public Const CPWADDIN_RESIZABLE As String = "Resizable"
    Public Const CPWADDIN_KEY As String = "Key"
    Public Const CPWADDIN_VERSION As String = "QuaneVelVersion"

    ''' <summary>
    ''' Three-state integer flag: 1 enables, 0 disables, and -1 disables with a lock, so a negative
    ''' value marks the locked case.
    ''' </summary>
    Public Const CPWADDIN_ENABLE As Integer = 1
    Public Const CPWADDIN_DISABLE As Integer = 0
    Public Const CPWADDIN_DISABLE_LOCK As Integer = -1

    ''' <summary>
    ''' Yes/no values for add-in settings, sharing 1 and 0 with the enable flags above.
    ''' </summary>
    Public Const CPWADDIN_YES As Integer = 1
    Public Const CPWADDIN_NO As Integer = 0

    Public Const LANGDESFILE As String = "PWLNG"

    Public Const STDHELPFILE As String = "PWHLPGER.CHM"
    'Standard Object CLSID's
    Public Const CCLASSID_BASE_CONTROL As String = "{C4719659-4DE9-4892-A1A4-ADDC145C84A0}"
    Public Const CCLASSID_FILELOG As String = "{534F8A86-459D-4d24-BD9D-C498288590A1}"
    Public Const CCLASSID_DEBUG As String = "{014E0071-2B69-4970-AB2E-34726133179A}"
    Public Const CCLASSID_PWCAT As String = "{3BB26ABA-F49F-4264-B610-39E402402986}"
    Public Const CCLASSID_PROFILE_COL As String = "{EBC6F0D3-65AD-491F-8802-6C7B88BBE010}"

    ''' <summary>
    ''' Save-prompt result codes start at 1, so 0 matches none of them.
    ''' </summary>
    Public Const ID_SAVE_CANCEL As Short = 1
    Public Const ID_SAVE_YES As Short = 2
    Public Const ID_SAVE_NO As Short = 3

    ''' <summary>
    ''' Every prefix is exactly five characters, with shorter words padded by a space before the
    ''' colon, so a fixed five-character cut separates any prefix from the text after it.
    ''' </summary>
    Public Const CWIZ_PREFIX_FILE As String = "File:"
    Public Const CWIZ_PREFIX_PROJECTOPEN As String = "Open:"
    Public Const CWIZ_PREFIX_PROJECTNEW As String = "New :"
    Public Const CWIZ_PREFIX_ADDIN As String = "Addi:"
    Public Const CWIZ_PREFIX_TEMPLATE As String = "Tpl :"
    Public Const CWIZ_PREFIX_ENTRYPOINT As String = "Epa :"

    ''' <summary>
    ''' Evaluates to 120000, the two minutes expressed in milliseconds.
    ''' </summary>
    Public Const CDIAGNOSIS_SCAN_MAX_TIMEOUT_DEFAULT As Integer = 2 * 60 * 1000 ' 2 min

    Public Const CSEPARATOR_CAPTION As String = "-"

    'command line
    Public Const CCMDLINE_EP As String = "EP"
    Public Const CCMDLINE_ADDIN As String = "ADDIN"
    Public Const CCMDLINE_EXCLUSIVEADDIN As String = "EXCLUSIVEADDIN"
    Public Const CCMDLINE_MANU As String = "MANU"
    Public Const CCMDLINE_TEMPLATE As String = "TEMPLATE"
    Public Const CCMDLINE_PROJECT As String = "PROJECT"
    Public Const CCMDLINE_SANDBOX As String = "SANDBOX"
    Public Const CCMDLINE_SHUTDOWN As String = "SHUTDOWN"
    Public Const CCMDLINE_PROT As String = "PROT"
    Public Const CCMDLINE_DEFAULTVIEW As String = "DEFAULTVIEW"
    Public Const CCMDLINE_UITYPE As String = "UITYPE"
    Public Const CCMDLINE_CONFIGSTRING As String = "CONFIGSTRING"
    Public Const CCMDLINE_EPAPROFILE As String = "EPAPROFILE"
    Public Const CCMDLINE_WINDOWTYPE As String = "WINDOWTYPE"
    Public Const CCMDLINE_SEAMLESS As String = "SEAMLESSMAINWINDOW"

End Module
End Namespace
