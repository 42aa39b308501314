Imports PWUtil5

''' <summary>
''' The add-in's information window (Extras > Add-ins > Info): name, version and file of the
''' add-in assembly.
''' </summary>
Public Class ctrlInfo
    Inherits ctrlPWBase

    ''' <summary>
    ''' Fixed class id returned by IQuaneVelDescriptor_Id.
    ''' </summary>
    Private Const CCLASSID_INFO_CONTROL As String = "{9B7E4D21-C35A-4F08-8E6B-A14D2C97F5E3}"

    Private m_Text As Label
    ''' <summary>
    ''' Caption until OnInitialized looks up the translated text, and the default of that lookup.
    ''' </summary>
    Private m_NameStr As String = "Info"

    Public Sub New()
        MyBase.New()
        m_Text = New Label
        m_Text.Dock = DockStyle.Fill
        m_Text.Padding = New Padding(8)
        Me.Controls.Add(m_Text)
        SetStandardSize(New Size(420, 140))
    End Sub

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_Id() As String
        Get
            Return CCLASSID_INFO_CONTROL
        End Get
    End Property

    Public Overrides ReadOnly Property IQuaneVelInfomation_Name() As String
        Get
            Return m_NameStr
        End Get
    End Property

    Protected Overrides Function OnInitialized() As Boolean
        If Not MyBase.OnInitialized() Then Return False
        Dim source As clsAddin = CType(Me.Source, clsAddin)
        ' GetType(clsAddin).Assembly is the assembly that contains clsAddin, whichever code calls
        ' this; its Location is empty when it was loaded from a byte array.
        Dim asm As Reflection.Assembly = GetType(clsAddin).Assembly
        m_NameStr = source.MainLanguage.GetString("PWPROJECT", "Info", m_NameStr)
        ' Text: translated description, a blank line, assembly name and version, assembly path,
        ' then the add-in's Id read through IQuaneVelDescriptor; the cast throws if the add-in
        ' does not implement it.
        m_Text.Text = source.MainLanguage.GetString("PWPROJECT", "Description", "Projektbaum des Projektfensters und Fehler Monitor") & vbCrLf & vbCrLf &
                      asm.GetName.Name & " " & asm.GetName.Version.ToString & vbCrLf &
                      asm.Location & vbCrLf &
                      CType(source, JALREFEN.Interfaces.IQuaneVelDescriptor).Id
        Return True
    End Function

End Class
