Namespace Controls

    ''' <summary>
    ''' Modes of the catalogue controls: the docked catalogue, the add-device and topology scan
    ''' dialogs and the catalogue administration.
    ''' </summary>
    Public Enum enumCtrlMode
        catalogue = 0
        addcatalogue = 1
        scan = 2
        catalogueadmin = 3
    End Enum

End Namespace
