' Moves program parameters between memory, the registry and a profile XML string. The registry
' loops (load, restore, save) cover ProgramParameterList only. The XML functions also include the
' toolbar list. While SandboxMode is set (from the SANDBOX command-line switch), nothing is
' written to the registry.
Imports PWUtil5
Namespace QuaneVel
Module modOptionsBase
  ''' <summary>
  ''' Returns all parameters as xml string, which can be persisted in the profile
  ''' </summary>
  ''' <returns>complete string as xml format</returns>
  Public Function GetXmlProgramParameter() As String
    Dim str As String = ""

    ' The XML is built by string concatenation. Main parameters come first, then toolbar entries,
    ' each fragment on its own line.
    str = str & "<?xml version=""1.0""?>" & vbCrLf
    str = str & "<QuaneVel xmlns=""x-schema:QuaneVelProgramParameterSchema.xml"">" & vbCrLf
    str = str & "<Parameters>" & vbCrLf
    For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterList
      str = str & kvpair.Value.GetXmlFragment() & vbCrLf
    Next

    For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterToolbarList
      str = str & kvpair.Value.GetXmlFragment() & vbCrLf
    Next

    str = str & "</Parameters>" & vbCrLf
    str = str & "</QuaneVel>" & vbCrLf

    Return str
  End Function

  Public Sub LoadProgOptions()
    For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterList
      kvpair.Value.ReadFromRegistry()
    Next
  End Sub

  Public Sub RestoreLastParameterValues()
    For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterList
      kvpair.Value.RestoreParameter()
    Next
  End Sub

  Public Sub SaveOptions(projectname As String)
    ' In sandbox mode, neither the last project path nor the options are stored.
    If modGlobalVariables.SandboxMode = False Then
      clsRegistry.SaveSettingExt(modGlobalVariables.QuaneVelSystemInformation.LocalMachineRegistryPath, "Settings", "LastProject", projectname)
      SaveProgOptions()
    End If
  End Sub

  Public Sub SaveProgOptions()
    ' This check repeats the one in SaveOptions so that direct callers are also kept from writing
    ' in sandbox mode.
    If modGlobalVariables.SandboxMode = False Then
      For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterList
        kvpair.Value.SaveToRegistry()
      Next
    End If
  End Sub

  Public Function SetXmlProgramParameter(xmlstr As String) As Boolean
    Dim res As Boolean = False
    Try
      PWDebug.TraceIn()

      Dim updateLanguage As Boolean = False

      Dim cxml As New clsXml

      cxml.XmlStream = xmlstr

      For Each kvpair As KeyValuePair(Of String, clsProgramParameter) In modGlobalVariables.ProgramParameterList

        ' The path is built from each parameter's element and attribute names, giving
        ' "x:QuaneVel/x:Parameters/x:" followed by element, "/" and attribute.
        Dim strVal As String = cxml.GetInformation("x:QuaneVel/x:Parameters/x:" & kvpair.Value.XmlElementName & "/" & kvpair.Value.XmlAttributeName)
        ' Nothing means the value is absent from the XML, and the parameter keeps its current
        ' value. An empty string resets it to default.
        If strVal IsNot Nothing Then
          If strVal <> "" Then
            kvpair.Value.ValueFromString = strVal
          Else
            kvpair.Value.ResetToDefault()
          End If

          'Restart Language
          If TypeOf kvpair.Value Is clsProgramParameterLanguage Then updateLanguage = True
        End If
      Next

      ' Toolbar elements are read only when toolbars are registered. Names not in the list are
      ' skipped, so the XML cannot add new toolbars.
      If modGlobalVariables.ProgramParameterToolbarList.Count > 0 Then
        Dim xmlelem As Xml.XmlElement = cxml.GetFirstElement("x:QuaneVel/x:Parameters/x:ShowToolbar")
        While xmlelem IsNot Nothing
          Dim strName As String = cxml.GetInformation("name", xmlelem)
          If strName <> "" AndAlso modGlobalVariables.ProgramParameterToolbarList.ContainsKey(strName) Then
            Dim strVal As String = cxml.GetInformation("showToolbar", xmlelem)
            If strVal IsNot Nothing Then
              Dim toolbaroption As clsProgramParameter = modGlobalVariables.ProgramParameterToolbarList.Item(strName)
              If strVal <> "" Then
                toolbaroption.ValueFromString = strVal
              Else
                toolbaroption.ResetToDefault()
              End If
            End If

          End If

          xmlelem = cxml.GetNextElement(xmlelem)
        End While

      End If

      ' The language is updated once, after all values are applied. The flag is set whenever the
      ' language element is present, even if its value is unchanged.
      If updateLanguage Then CType(modGlobalVariables.ProgramParameterLanguage, clsProgramParameterLanguage).UpdateLanguage()

      res = True

      PWDebug.TraceOut()

    Catch exp As Exception
      ' On an exception the result stays False, but parameters already assigned before the failure
      ' keep their new values.
      PWDebug.ShowException(exp)
    End Try

    Return res
  End Function

End Module
End Namespace
