' Keeps a shared lookup from each diagnosis-state enum value to an icon and to a display text. The
' shared constructor loads every icon once from embedded resources, before the class is first
' used. The texts are built only when SetLanguage runs, so SetLanguage must be called before
' GetText. GetIcon and GetText are plain dictionary lookups on these two tables.
Imports System.Reflection

Public NotInheritable Class DiagnosisInfo

    Private Shared m_StateIcons As Dictionary(Of JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState, Icon) = Nothing
    Private Shared m_StateDesc As Dictionary(Of JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState, String) = Nothing

#Region "Konstruktor"
    Shared Sub New()
        Dim ass As Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        m_StateIcons = New Dictionary(Of JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState, Icon)

        'Alle Icons laden.
        For Each patst As JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState In [Enum].GetValues(GetType(JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState))
            ' The resource name is "PWUtil5." plus the enum member name plus ".ico", so each enum
            ' member needs a matching embedded icon. If one is missing, icon creation fails here
            ' and the class cannot be initialized.
            Using stm As System.IO.Stream = ass.GetManifestResourceStream("PWUtil5" & "." & patst.ToString & ".ico")
                m_StateIcons.Add(patst, New System.Drawing.Icon(stm))
            End Using
        Next

    End Sub
#End Region

#Region "Methods"
    Public Shared Sub SetLanguage(ByVal language As clsLanguage)
        ' A fresh dictionary replaces any earlier one, so calling this again switches language
        ' without duplicate-key errors.
        m_StateDesc = New Dictionary(Of JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState, String)

        For Each pathst As JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState In [Enum].GetValues(GetType(JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState))
            ' The enum member name is passed both as the key within the "DiagnosisState" section
            ' and as the third argument.
            m_StateDesc.Add(pathst, language.GetString("DiagnosisState", pathst.ToString, pathst.ToString))
        Next
    End Sub

    ''' <summary>
    ''' Gibt den passenden Icontyp für einen bestimmten Lebenszykluswert zurück.
    ''' </summary>
    ''' <param name="state">der Lebenszykluswert.</param>
    ''' <returns>Der Icontyp.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIcon(ByVal state As JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState) As Icon
        ' Throws KeyNotFoundException for a value that is not a defined member, such as an integer
        ' cast to the enum.
        Return m_StateIcons.Item(state)
    End Function

    Public Shared Function GetText(ByVal state As JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState) As String
        ' m_StateDesc stays Nothing until SetLanguage has run, so calling this earlier throws.
        Return m_StateDesc.Item(state)
    End Function
#End Region
End Class
