''' <summary>
''' Gathers the string constants shared across the catalogue code: the window-position file name,
''' settings store paths, FDT element names, class identifiers, stored setting and column value
''' names, and hash-delimited UI markers. CSETTINGS embeds the same GUID as CCLASSID_ADDIN. The
''' AddDevice, CatAdmin and Catalog paths repeat that full root literally rather than building on
''' CSETTINGS, so a change to the root must be made in each. The FDT version paths are joined at
''' compile time, giving "fdt:VersionInformation/version" and "fdt:VersionInformation/date". Column
''' names are kept as a separate prefix and suffixes rather than full names.
''' </summary>
Friend Module modGlobalConsts

#Region "General consts..."

    Public Const CWINDOWDEFAULT As String = "QUANEVELWNDPOS.DEF" 'File name for saved window position...
    '##################################################################################
    ' Configuration store locations...
    '##################################################################################
    Public Const CSETTINGS As String = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}"
    Public Const CADDDEVICEETTINGS As String = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\AddDevice"
    Public Const CCATADMINSETTINGS As String = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\CatAdmin"
    Public Const CCATALOGSETTINGS As String = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\Catalog"

    Public Const CFDT_VERSIONINFO As String = "fdt:VersionInformation"
    Public Const CFDT_DEVICETYPE As String = "fdt:DtmDeviceType"
    Public Const CFDT_VERSIONINFO_VERSION As String = CFDT_VERSIONINFO & "/version"
    Public Const CFDT_VERSIONINFO_DATE As String = CFDT_VERSIONINFO & "/date"

#End Region

    Public Const CCLASSID_DEBUG As String = "{2AC3D974-B4C8-4206-BAF8-631B553864C8}"
    Public Const CCLASSID_ADDIN As String = "{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}"
    Public Const CCLASSID_CATALOGUE_CONTROL As String = "{BE1C0D03-51CB-4727-8CE7-3ABE197A13A2}"
    Public Const CCLASSID_ADD_DEVICE As String = "{2B9452B1-1C0B-4836-8E30-DA78F9175F59}"
    Public Const CCLASSID_CATALOGUE_ADMIN As String = "{4EFCDD6B-1DF9-4EE6-8040-BD733F7CA97A}"
    Public Const CCLASSID_ADD_DEVICE_TOPOLOGYSCAN As String = "{1BD0A45A-5983-4c56-B1A8-74795FA37088}"


    Public Const CCONTROLSIZE = "ControlSize"
    Public Const CTREEVIEWVIS = "TreeViewVisible"
    Public Const CTREEVIEWWIDTH = "TreeViewWidth"
    Public Const CSHOWHIDDEN = "ShowHiddenDevices"
    Public Const CONLYCOMPATIBLE = "OnlyCompatible"
    Public Const CCOLUMNPREFIX = "Column"
    Public Const CCOLUMNWIDTHSUFFIX = "Width"
    Public Const CCOLUMNVISSUFFIX = "Visible"
    Public Const CCOLUMNINDEXSUFFIX = "Index"

    Public Const CUIADDDEVICE As String = "####ADDDEVICE####"
    Public Const CUICATALOGUEADMIN As String = "####CATALOGUEADMIN####"
    Public Const CUIADDDEVICETOPOLOGYSCAN As String = "####ADDDEVICETOPOLOGYSCAN####"

End Module
