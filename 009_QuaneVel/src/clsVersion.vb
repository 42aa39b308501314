' Holds a major.minor.revision version and tests other versions against it; the revision never
' takes part in the checks.
Namespace QuaneVel

Public Class clsVersion
    Private m_Major As Integer = 0
    Private m_Minor As Integer = 0
    Private m_Revision As Integer = 0

    ''' <summary>
    ''' Each NextString call consumes the text up to the next dot, and Val reads its leading number,
    ''' so "5.2.1" gives 5, 2 and 1, and non-numeric parts give 0.
    ''' </summary>
    Public Sub New(ByVal Version As String)
        m_Major = CInt(Val(PWUtil5.clsStringUtil.NextString(Version, ".")))
        m_Minor = CInt(Val(PWUtil5.clsStringUtil.NextString(Version, ".")))
        m_Revision = CInt(Val(Version))
    End Sub

    ''' <summary>
    ''' With this version at 5.2, "5.1" is supported but not supportable, "5.3" is only supportable,
    ''' "6.0" is neither, and 5.2 passes both.
    ''' </summary>
    Public Function IsSupported(ByVal Version As String) As Boolean
        Dim vers As clsVersion
        vers = New clsVersion(Version)
        Return vers.Major = Major And vers.Minor <= Minor
    End Function

    Public Function IsSupportable(ByVal Version As String) As Boolean
        Dim vers As clsVersion
        vers = New clsVersion(Version)
        Return vers.Major = Major And vers.Minor >= Minor
    End Function

    Public ReadOnly Property Major() As Integer
        Get
            Return m_Major
        End Get
    End Property

    Public ReadOnly Property Minor() As Integer
        Get
            Return m_Minor
        End Get
    End Property

    Public ReadOnly Property Revision() As Integer
        Get
            Return m_Revision
        End Get
    End Property

End Class
End Namespace
