Imports PWUtil5.modConstants
Imports PWUtil5.clsWinHelpApi
Imports PWUtil5.PWGeneral
Imports PWUtil5

Imports JALREFEN
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces

Imports PWUtil5.modGlobalVariables


Namespace QuaneVel
Friend Class frmAbout
    Inherits frmPWBaseForm


    Private m_Language As PWUtil5.clsControlLanguageHelper

    Public Sub New(ByVal src As JALREFEN.Interfaces.IQuaneVelDescriptor)

        MyBase.New("{D42A1F8F-2DD8-4259-A8DF-CECA50B7F371}", src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "")
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.imgLogo.Image = clsResources.QuaneVelIcon.ToBitmap
        Me.imgCompany.Image = clsResources.QuaneVelIcon.ToBitmap

        ' The helper is created only after InitializeComponent, so the form's controls already
        ' exist when Update applies the main language to them.
        Me.m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        Me.m_Language.Update()

    End Sub

    Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOk.Click
        Me.Close()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Try

            PWDebug.TraceIn()
            Dim sIcoDat As String

            Dim QuaneVel_version As QuaneVelVersion = Nothing

            Dim cstring As String
            Dim VersionGrenz8 As String

            Dim savedFont As System.Drawing.Font

            Dim myPispath As String
            ' Registry key under HKEY_LOCAL_MACHINE whose PATH value is read below for lblCPath1.
            myPispath = QuaneVelSystemInformation.LocalMachineRegistryPath

            ' Beim Load, immer die Hauptversion laden.
            LoadVersion(QuaneVel_version, "")

            ' Each SelectionStart = TextLength appends at the end. The company name is written
            ' bold and followed by two line breaks, then the saved font is restored so the contact
            ' text appears in the regular style.
            With Me.rtfCompany
                savedFont = .SelectionFont
                .SelectionFont = New System.Drawing.Font(.SelectionFont, FontStyle.Bold)
                .SelectionStart = .TextLength
                .SelectedText = QuaneVel_version.company & vbCrLf & vbCrLf

                .SelectionFont = savedFont

                .SelectionStart = .TextLength
                .SelectedText = QuaneVel_version.contact
            End With

            ' The company name is the key in the VENDORICONS section. An empty result means no
            ' icon is configured, and the resource icon set in the constructor stays.
            sIcoDat = clsInifile.GetSettingIni _
                      (QuaneVelSystemInformation.Path & "\ICONS\ICONS.INI", "VENDORICONS", QuaneVel_version.company, "")

            Dim img As Image = Nothing
            If sIcoDat <> "" Then
                ' Load errors are swallowed, so a missing or unreadable icon file also leaves the
                ' default icon in place.
                Try
                    img = Image.FromFile(QuaneVelSystemInformation.Path & "\ICONS\" & sIcoDat)
                Catch
                End Try
            End If

            If img IsNot Nothing Then
                Me.imgCompany.Image = img
            End If

            ' Kurzversion bestimmen: VersionGrenz8
            VersionGrenz8 = "6.1.0.15"
            Dim arVersionTeile() As String
            arVersionTeile = "6.1.0.15".Split(CChar("."))
            If (arVersionTeile.Length >= 2) Then
                ' Kurzfassung: <Major>.<Minor>
                VersionGrenz8 = arVersionTeile(0) & "." & arVersionTeile(1)
            End If
            Me.lblProgram.Text = "QuaneVel " + VersionGrenz8 + " " + QuaneVel_version.version + " " + QuaneVel_version.typ + " " + QuaneVel_version.patch

            ' Places the version number directly to the right of its caption label.
            Me.lblVersionNum.Left = Me.lblVersion.Left + Me.lblVersion.Width
            Me.lblVersionNum.Text = "6.1.0.15 .NET " & Environment.Version.ToString

            Me.lblDordevelQuadalio.Text = Chr(169) & " 2001-2020 Example Device Software Association"

            ' GetBoundText measures with Me.Font, so the form takes the path labels' font to make
            ' the measured widths match what the labels draw.
            Me.Font = Me.lblCPath2.Font

            ' Lange Pfadnamen gekürzt darstellen
            With Me.lblCPath0
                .Text = GetBoundText(System.Windows.Forms.Application.StartupPath, .Width)
                ToolTip1.SetToolTip(Me.lblCPath0, System.Windows.Forms.Application.StartupPath)
            End With

            ' Pfad aus der Registry lesen.
            cstring = CType(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, myPispath, "", "PATH", System.Windows.Forms.Application.StartupPath), String)
            With Me.lblCPath1
                .Text = GetBoundText(cstring, .Width)
                ToolTip1.SetToolTip(Me.lblCPath1, cstring)
            End With

            cstring = QuaneVelSystemInformation.XMLSchemaPath
            With Me.lblCPath2
                .Text = GetBoundText(cstring, .Width)
                ToolTip1.SetToolTip(Me.lblCPath2, cstring)
            End With

            ' TraceOut runs only on success. On an exception, PWDebug shows it instead.
            PWDebug.TraceOut(Nothing)

        Catch ex As Exception

            PWDebug.ShowException(ex)

        End Try

        ' The base OnLoad runs even if filling the labels failed.
        MyBase.OnLoad(e)

    End Sub

    ''' <summary>
    ''' Schneidet die Mitte eines Textes ab, wenn die gemessene Textbreite nicht in den Textbreitenanteil des Textfeldes passen will.
    ''' </summary>
    ''' <param name="text">Zu kürzender Text, normalerweise: Datei- oder Verzeichnispfad</param>
    ''' <param name="maxsize">Breite je Textfeld</param>
    ''' <returns>gekürzter Text, z.B. c:\dirname\..\filename.txt</returns>
    ''' <remarks>Rückgabewert  zeigt an, wie viel Text abgeschnitten wurde.</remarks>
    Private Function GetBoundText(ByVal text As String, ByVal maxsize As Integer) As String

        Dim ws1 As Graphics
        Dim boundedText As String
        Dim temp_size As System.Drawing.SizeF

        ' This Graphics is used only for measuring and is disposed at the end.
        ws1 = Me.CreateGraphics

        boundedText = text

        ' The condition tests the unchanged original text, so the loop ends only through Exit Do.
        ' Texts of 8 characters or fewer are returned as they are, without being measured.
        Do While text.Length > 8 ' mind.Laufwerk, :, \ und punkt punkt geht nicht
            ' Messung nur aufrufen, wenn text gekürzt.
            If boundedText.Length = text.Length Then
                ' 1. Messung für Text immer aufrufen.
                temp_size = ws1.MeasureString(boundedText, Me.Font)
            Else
                ' After the first cut, the width is measured with " ... " inserted at the middle,
                ' the form it will be returned in.
                temp_size = ws1.MeasureString(boundedText.Substring(0, CInt(boundedText.Length / 2)) & " ... " & boundedText.Substring(CInt(boundedText.Length / 2)), Me.Font)
            End If

            ' 6 pixels of the label width are kept free as a margin. If the untouched text fits,
            ' it is returned unchanged. A shortened text gets " ... " only while it is still
            ' longer than 8 characters.
            If temp_size.Width <= (maxsize - 6) Then
                If (boundedText.Length > 8) And (boundedText.Length < text.Length) Then
                    boundedText = boundedText.Substring(0, CInt(boundedText.Length / 2)) & " ... " & boundedText.Substring(CInt(boundedText.Length / 2))
                End If
                Exit Do
            Else
                ' Removes the two characters around the middle. For example, with length 20 it
                ' keeps characters 0 to 8 and characters from 11 on, which leaves 18.
                boundedText = boundedText.Substring(0, CInt(boundedText.Length / 2 - 1)) + boundedText.Substring(CInt(boundedText.Length / 2 + 1))
            End If
        Loop
        GetBoundText = boundedText
        ws1.Dispose()
        ws1 = Nothing
    End Function

End Class
End Namespace
