' Builds display strings for a catalogue node's DTM version and device-type version. Each one
' appends its date after " / " only when a date is present.
Imports JALREFEN.Interfaces

Public Module QuaneVelCatalogueNodeExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function DTMVersionDisplayString(ByVal catnod As IQuaneVelCatalogueNode) As String
        Dim version As String = catnod.DTMVersion
        ' VB string comparison treats Nothing as equal to "", so a missing date is skipped as
        ' well. Version "1.2" with date text "x" gives "1.2 / x".
        If Not catnod.DTMVersionDate = "" Then
            version &= " / " & catnod.DTMVersionDate
        End If
        Return version
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DeviceTypeVersionDisplayString(ByVal catnod As IQuaneVelCatalogueNode) As String
        Dim version As String = catnod.DeviceTypeVersion
        If Not catnod.DeviceTypeVersionDate = "" Then
            version &= " / " & catnod.DeviceTypeVersionDate
        End If
        Return version
    End Function

End Module
