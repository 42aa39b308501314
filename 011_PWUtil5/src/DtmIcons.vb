Imports System.Reflection

Public NotInheritable Class DtmIcons

    Private Shared m_DtmIcons As Dictionary(Of enumDtmIconType, Icon) = Nothing

#Region "Konstruktor"
    ''' <summary>
    ''' This runs once, before the first use. If it fails, every later use of DtmIcons throws
    ''' TypeInitializationException.
    ''' </summary>
    Shared Sub New()
        Dim ass As Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        m_DtmIcons = New Dictionary(Of enumDtmIconType, Icon)

        'Alle Icons laden.
        For Each patst As enumDtmIconType In [Enum].GetValues(GetType(enumDtmIconType))
            ' Every enum member needs an embedded resource named "PWUtil5.<member>.ico". A missing
            ' one gives a Nothing stream, so the Icon constructor throws.
            Using stm As System.IO.Stream = ass.GetManifestResourceStream("PWUtil5" & "." & patst.ToString & ".ico")
                m_DtmIcons.Add(patst, New System.Drawing.Icon(stm))
            End Using
        Next

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Gibt den passenden Icontyp für einen bestimmten Lebenszykluswert zurück.
    ''' </summary>
    ''' <param name="icontype">die Eingestellte Kategorie.</param>
    ''' <returns>Das zur Kategorie passende Icon.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIcon(ByVal icontype As enumDtmIconType) As Icon
        ' Throws KeyNotFoundException for integers cast to the enum that are not members.
        Return m_DtmIcons.Item(icontype)
    End Function
#End Region
End Class
