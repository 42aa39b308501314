Imports System.Drawing.Printing
Imports System.Xml
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel.Print
''' <summary>
''' Print window of the frame. The source is the business kernel (the whole project) or one project
''' node; the print streams of the nodes make up the document, which is shown as a preview and can
''' be printed or saved to a file.
''' </summary>
Public Class ctrlPWPrint
    Inherits PWUtil5.ctrlPWBase

    ''' <summary>
    ''' The whole document as plain text lines: OnInitialized, AddNode and AddXml fill it, PrintPage
    ''' draws it page by page, and SaveToFile writes it unchanged.
    ''' </summary>
    Private m_Lines As New List(Of String)
    ''' <summary>
    ''' Index of the first line not yet drawn; PrintPage advances it across pages, and BeginPrint
    ''' sets it back to 0 so each preview or print pass starts at the top.
    ''' </summary>
    Private m_NextLine As Integer = 0
    Private WithEvents m_Document As New PrintDocument
    Private m_Preview As PrintPreviewControl
    Private WithEvents m_Strip As ToolStrip
    Private WithEvents btPrint As ToolStripButton
    Private WithEvents btSave As ToolStripButton

    Public Sub New()
        MyBase.New()
        m_Preview = New PrintPreviewControl
        m_Preview.Dock = DockStyle.Fill
        m_Preview.AutoZoom = True
        m_Strip = New ToolStrip
        m_Strip.Dock = DockStyle.Top
        btPrint = New ToolStripButton(GetString("btPrint", "&Drucken..."))
        btSave = New ToolStripButton(GetString("btSave", "&Speichern unter..."))
        m_Strip.Items.Add(btPrint)
        m_Strip.Items.Add(btSave)
        Controls.Add(m_Preview)
        Controls.Add(m_Strip)
        SetStandardSize(New Size(640, 720))
    End Sub

    Protected Overrides Function OnInitialized() As Boolean
        Dim nodes As New List(Of IQuaneVelProjectNode)
        Dim printtyp As QuaneVelEnumUserinterfaceType = QuaneVelEnumUserinterfaceType.PW_FRM_PRINT
        ' Without a "|" the whole UiTypInfo goes to every node as it is, with the default print
        ' type PW_FRM_PRINT.
        Dim printinfo As String = UiTypInfo
        Dim title As String = ""

        ' A device print carries its own print type before "|" (see modUseCase.DevicePrint).
        If printinfo IsNot Nothing AndAlso InStr(printinfo, "|") > 0 Then
            ' The part before "|" must be an integer, since CInt throws on any other text.
            printtyp = CType(CInt(clsStringUtil.NextString(printinfo, "|")), QuaneVelEnumUserinterfaceType)
        End If

        ' A single project node prints only that node, titled by its tag name; otherwise the
        ' kernel passed as source, or else the shared one, prints every node of its project in
        ' SortedCollection order, and with no kernel at all initialisation fails by returning
        ' False.
        If TypeOf Source Is IQuaneVelProjectNode Then
            nodes.Add(CType(Source, IQuaneVelProjectNode))
            title = CType(Source, IQuaneVelProjectNode).Tagname
        Else
            Dim kernel As IQuaneVelKernel = TryCast(Source, IQuaneVelKernel)
            If kernel Is Nothing Then kernel = clsShared.SOLRIREL
            If kernel Is Nothing Then Return False
            title = kernel.Project.Name
            nodes.AddRange(kernel.Project.SortedCollection)
        End If

        ' Header of three lines: title, time of creation and a blank line. The title line is also
        ' used as the window caption.
        m_Lines.Clear()
        m_Lines.Add(GetString("Title", "QuaneVel Projekt") & ": " & title)
        m_Lines.Add(DateTime.Now.ToString)
        m_Lines.Add("")
        For Each node As IQuaneVelProjectNode In nodes
            AddNode(node, printtyp, printinfo)
        Next
        ' The document name is the print job's name and also the file name proposed by btSave.
        m_Document.DocumentName = title
        Wnd.BeginSetCaption(clsGuid.GetGuid(False), m_Lines(0), Nothing, Nothing)
        ' The preview lays the pages out for the default printer; without one (Mono without a
        ' print system) the document can still be saved to a file.
        If PrinterSettings.InstalledPrinters.Count > 0 Then m_Preview.Document = m_Document
        Return True
    End Function

    ''' <summary>
    ''' Each node adds a heading line of tag name, caption, device name and address, then its print
    ''' stream, then a blank line. A null IAsyncResult or an empty stream leaves only the heading
    ''' and the blank line.
    ''' </summary>
    Private Sub AddNode(ByVal node As IQuaneVelProjectNode, ByVal printtyp As QuaneVelEnumUserinterfaceType, ByVal printinfo As String)
        m_Lines.Add(node.Tagname & "    " & node.Caption & "    " & node.DeviceName & "    " & node.Address)
        Dim stream As String = ""
        Dim ar As IAsyncResult = node.BeginGetPrintStream(clsGuid.GetGuid(False), printtyp, printinfo, Nothing, Nothing)
        If ar IsNot Nothing Then stream = node.EndGetPrintStream(ar)
        If Not String.IsNullOrEmpty(stream) Then
            Dim doc As New XmlDocument
            Dim isxml As Boolean = True
            ' A stream that parses as XML is laid out element by element; anything else is taken
            ' as plain text.
            Try
                doc.LoadXml(stream)
            Catch ex As XmlException
                isxml = False
            End Try
            If isxml Then
                AddXml(doc.DocumentElement, 1)
            Else
                ' Removing CR first lets CRLF and LF breaks split the same way, so "a\r\nb" gives
                ' "    a" and "    b", indented like depth-1 elements.
                For Each l As String In stream.Replace(vbCr, "").Split(CChar(vbLf))
                    m_Lines.Add("    " & l)
                Next
            End If
        End If
        m_Lines.Add("")
    End Sub

    ''' <summary>
    ''' One line per element: its name, its attributes and its text, indented by depth.
    ''' </summary>
    Private Sub AddXml(ByVal elem As XmlElement, ByVal depth As Integer)
        ' Depth 1 gives four spaces, so <Device id="7">Flow</Device> becomes "    Device  id=7:
        ' Flow".
        Dim l As String = New String(" "c, depth * 4) & elem.Name
        For Each a As XmlAttribute In elem.Attributes
            l &= "  " & a.Name & "=" & a.Value
        Next
        Dim text As String = ""
        For Each n As XmlNode In elem.ChildNodes
            ' Only direct text and CDATA children count; text inside child elements appears on
            ' those children's own lines.
            If n.NodeType = XmlNodeType.Text OrElse n.NodeType = XmlNodeType.CDATA Then text &= n.Value
        Next
        If text <> "" Then l &= ": " & text.Trim
        m_Lines.Add(l)
        ' Child elements follow their parent in document order, one level deeper.
        For Each n As XmlNode In elem.ChildNodes
            If TypeOf n Is XmlElement Then AddXml(CType(n, XmlElement), depth + 1)
        Next
    End Sub

    Private Sub m_Document_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles m_Document.BeginPrint
        ' The preview and a real print each run the document from the start, so without this reset
        ' the second run would begin after the last line.
        m_NextLine = 0
    End Sub

    Private Sub m_Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles m_Document.PrintPage
        Using f As New Font("Courier New", 9)
            Dim y As Single = e.MarginBounds.Top
            Dim h As Single = f.GetHeight(e.Graphics)
            ' Lines go down from the top margin until the next one would cross the bottom margin.
            While m_NextLine < m_Lines.Count AndAlso y + h <= e.MarginBounds.Bottom
                e.Graphics.DrawString(m_Lines(m_NextLine), f, Brushes.Black, e.MarginBounds.Left, y)
                y += h
                m_NextLine += 1
            End While
        End Using
        ' Setting HasMorePages makes the document raise PrintPage again, continuing from
        ' m_NextLine.
        e.HasMorePages = m_NextLine < m_Lines.Count
    End Sub

    Private Sub btPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrint.Click
        Using dlg As New PrintDialog
            dlg.Document = m_Document
            If dlg.ShowDialog(Me) = DialogResult.OK Then m_Document.Print()
        End Using
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Using dlg As New SaveFileDialog
            dlg.Filter = "Text (*.txt)|*.txt"
            ' The title becomes the proposed file name, e.g. "Plant A.txt".
            dlg.FileName = m_Document.DocumentName & ".txt"
            If dlg.ShowDialog(Me) = DialogResult.OK Then SaveToFile(dlg.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the document as plain text.
    ''' </summary>
    Public Sub SaveToFile(ByVal filename As String)
        ' The file holds exactly the lines the preview shows.
        System.IO.File.WriteAllLines(filename, m_Lines.ToArray, System.Text.Encoding.UTF8)
    End Sub

    Private Function GetString(ByVal name As String, ByVal defvalue As String) As String
        ' With no language set, the German defaults passed by each caller are used.
        If clsShared.MainLanguage Is Nothing Then Return defvalue
        Return clsShared.MainLanguage.GetString("ctrlPWPrint", name, defvalue)
    End Function

End Class
End Namespace
