' Maps numeric message IDs to user texts and shows them in a message box. GetMessage first asks
' MainLanguage for a translation under the "Errors" section, keyed by the ID as decimal text. If
' that comes back empty, it falls back to a built-in German default. The ID overload of
' ShowMessage resolves the text, fills in placeholders, formats it and hands it to the text
' overload. The text overload shows it through PWPOUiKernel. MainLanguage and PWPOUiKernel must
' already be set, which MainPW does early in startup.
Imports JALREFEN
Imports PWUtil5
Namespace QuaneVel
Module modMessage
  ''' <summary>
  ''' Each ID is the key, as decimal text such as "1", in the "Errors" section and the matching Case
  ''' in GetMessage. PrintLangFile only scans IDs 1 to 2000, so new IDs outside that range are never
  ''' visited there.
  ''' </summary>
  Public Const MSG_INIT_DEVICECATALOG As Short = 1
  Public Const MSG_NO_CHILDS_AVAILABLE As Short = 2
  Public Const ERR_OBJ_NOT_FOUND As Short = 3
  Public Const ERR_OBJ_LOAD As Short = 4
  Public Const MSG_NO_PARAMETER As Short = 5
  Public Const ERR_OBJ_DOES_NOT_SUPPORT_JALREFEN As Short = 6
  Public Const MSG_ADDIN_DISABLE As Short = 7
  Public Const MSG_UNLOAD_ADDIN_NOT_POSSIBLE As Short = 8
  Public Const MSG_REMOVE_MODULE As Short = 9
  Public Const MSG_DELETE_NOT_POSSIBLE_CONNECT As Short = 10
  Public Const MSG_ERRORTRACE_ADDIN_NOT_FOUND As Short = 11
  Public Const MSG_XMLSCHEMA_NOT_FOUND As Short = 12
  Public Const MSG_REMOVE_PLANTNODE As Short = 13
  Public Const MSG_RESTORE_PROJECT_STATE As Short = 14
  Public Const MSG_REMOVE_PLANTICON As Short = 15
  Public Const MSG_OPTION_AVAILABLE_AFTER_RESTART As Short = 16
  Public Const MSG_CANNOT_START_PROFILE_LOAD As Short = 17
  Public Const MSG_CANNOT_START_LAYOUT_LOAD As Short = 18
  Public Const MSG_CANNOT_START_CONNECT_DTMS As Short = 19
  Public Const MSG_CANT_LOAD_MDI_LAYOUT As Short = 20
  Public Const MSG_CANT_LOAD_DOCKING_LAYOUT As Short = 21
  Public Const MSG_CONNECT_DTMS_FAILED As Short = 22
  Public Const MSG_LAYOUT_LOAD_FAILED As Short = 23
  Public Const MSG_PROFILE_LOAD_DEACTIVATED As Short = 24
  Public Const MSG_CANCEL_ACTION As Short = 25
  Public Const MSG_DOWNLOAD_MODULE As Short = 26
  Public Const MSG_DIAGNOSIS_SCAN_ACTIVE As Short = 27
  Public Const MSG_CANT_LOAD_TOOL_STRIPS_LAYOUT As Short = 28
  Public Const MSG_EXCHANGEPROJECTNODE_FAILED As Short = 29
  Public Const MSG_NOHELP_INSTALLED As Short = 30
  Public Const MSG_REMOVE_MODULES As Short = 31
  Public Const MSG_DOWNLOAD_PROJECT As Short = 32
  Public Const MSG_DOWNLOAD_LIST As Short = 33

  '---------------------------------------------------------------------------------------------------------
  ' This Collection is used to hold all Messages, that have already been presented to the User
  ' and for which the User has set the Flag do not Ask again.
  Public NoWarningCol As Collection = New Collection

  '---------------------------------------------------------------------------------------------------------
  ' Print file for language generation
  Public Sub PrintLangFile()
    ' Short is enough because the loop never goes past 2000.
    Dim i As Short
    For i = 1 To 2000
      Dim strMsg As String = GetMessage(i)
      If strMsg <> "" Then
        ' Str gives a leading space for positive numbers, so LTrim is needed to build the key:
        ' Str(7) is " 7", and the key becomes "7". The default text is passed as the fallback
        ' argument and the returned string is discarded.
        MainLanguage.GetString("Errors", LTrim(Str(i)), strMsg)
      End If
    Next
  End Sub

  ' This function returns the Default Language Text for every MessageID
  Public Function GetMessage(ByRef id As Short) As String
    ' An empty default marks "no translation", so a translated text always wins over the built-in
    ' one.
    Dim strMsg As String = MainLanguage.GetString("Errors", LTrim(Str(id)), "")
    If strMsg = "" Then
      ' An ID with no Case here, such as 0 or 34, leaves strMsg empty. ShowMessage then
      ' substitutes its generic error text.
      Select Case id
        Case MSG_NOHELP_INSTALLED
          strMsg = "Auf Ihrem System ist keine Hilfe installiert. Bitte installieren Sie die Vollversion von QuaneVel."
        Case MSG_EXCHANGEPROJECTNODE_FAILED
          ' The "\n" and "%s" stay as literal text here. ShowMessage runs FillString and
          ' FormatString on the result before display.
          strMsg = "Beim Austauschen der Geräte ist ein Fehler aufgetreten.\nFehler: %s."
        Case MSG_DOWNLOAD_MODULE
          strMsg = "Wollen Sie die Daten wirklich auf das Gerät <%s> übertragen?"
        Case MSG_DOWNLOAD_PROJECT
          strMsg = "Wollen Sie die Daten des gesamten Projekts auf die angeschlossenen Geräte übertragen?"
        Case MSG_DOWNLOAD_LIST
          strMsg = "Wollen Sie die Daten der ausgwählten Projektknoten auf die angeschlossenen Geräte übertragen?"
        Case MSG_REMOVE_PLANTNODE
          strMsg = "Wollen Sie den Knoten <%s> wirklich entfernen?"
        Case MSG_REMOVE_PLANTICON
          strMsg = "Wollen Sie den, dem Knoten <%s> zugeordneten Icon, wirklich entfernen?"
        Case MSG_XMLSCHEMA_NOT_FOUND
          strMsg = "Schema <%s> not found!"
        Case MSG_DELETE_NOT_POSSIBLE_CONNECT
          strMsg = "Es ist nicht möglich Geräte vom Projekt zu entfernen, während eine Geräteverbindung offen ist."
        Case MSG_INIT_DEVICECATALOG
          strMsg = "Wollen Sie die QuaneVel Gerätedatenbank neu erstellen?"
        Case MSG_NO_CHILDS_AVAILABLE
          ' Doubled quotes inside a VB string literal produce one quote character in the text.
          strMsg = "Mit dem Gerät ""%s"" können keine zusätzlichen Geräte verbunden werden!"
        Case ERR_OBJ_NOT_FOUND
          strMsg = "QuaneVel konnte das %s Object <%s> nicht finden!"
        Case ERR_OBJ_LOAD
          strMsg = "QuaneVel konnte das %s Object <%s> nicht laden!\n\nFehler: %s"
        Case ERR_OBJ_DOES_NOT_SUPPORT_JALREFEN
          strMsg = "Das Object <%s> unterstützt die QuaneVel Interface Schnittstelle JALREFEN nicht!"
        Case MSG_NO_PARAMETER
          strMsg = "Das Gerät %s hat keine einstellbaren Parameter."
        Case MSG_ADDIN_DISABLE
          strMsg = "Das Addin <%s> konnte nicht geladen werden. Es wird deaktiviert!"
        Case MSG_UNLOAD_ADDIN_NOT_POSSIBLE
          strMsg = "Das Addin konnte nicht entladen werden!"
        Case MSG_REMOVE_MODULE
          strMsg = "Wollen Sie das Modul ""%s"" wirklich entfernen?"
        Case MSG_REMOVE_MODULES
          strMsg = "Wollen Sie die ausgewählten Knoten wirklich entfernen?"
        Case MSG_ERRORTRACE_ADDIN_NOT_FOUND
          strMsg = "Das Fehler Monitor Addin konnte nicht gefunden werden. Bitte prüfen Sie, ob das Addin geladen ist."
        Case MSG_RESTORE_PROJECT_STATE
          strMsg = "Wollen Sie den letzten Zustand des Projektes wiederherstellen?"
        Case MSG_OPTION_AVAILABLE_AFTER_RESTART
          strMsg = "Die Änderung der Einstellung ""%s"" wird erst beim nächsten Programmstart aktiv."
        Case MSG_CANNOT_START_PROFILE_LOAD
          strMsg = "Profil-laden konnte nicht gestartet werden"
        Case MSG_CANNOT_START_LAYOUT_LOAD
          strMsg = "Projektzustand konnte nicht wiederhergestellt werden. Möglicherweise Profil ist korrupt oder wird nicht unterstützt."
        Case MSG_CANNOT_START_CONNECT_DTMS
          strMsg = "DTMs konnten nicht verbunden werden. Möglicherweise Profil ist korrupt oder wird nicht unterstützt."
        Case MSG_CANT_LOAD_MDI_LAYOUT
          strMsg = "Der letzter MDI-Fenster-Ansicht konnte nicht wiederhergestellt werden. Ansicht-Datei ist alt oder korrupt."
        Case MSG_CANT_LOAD_DOCKING_LAYOUT
          strMsg = "Der letzter Ansicht der dockbare Fenster konnte nicht wiederhergestellt werden. Ansicht-Datei ist alt oder korrupt."
        Case MSG_CANT_LOAD_TOOL_STRIPS_LAYOUT
          strMsg = "Das letzte Layout der Symbolleisten konnte nicht wieder hergestellt werden. Die Datei ist defekt."
        Case MSG_CONNECT_DTMS_FAILED
          strMsg = "Bei automatischer Verbindungsaufbau konnte die Verbindung zu einige DTMs nicht auf-/abgebaut werden."
        Case MSG_LAYOUT_LOAD_FAILED
          strMsg = "Beim Wiederherstellen des Projektzustandes konnten einige Dialoge nicht geöffnet werden."
        Case MSG_PROFILE_LOAD_DEACTIVATED
          strMsg = "Profil nicht geladen: alle Profil-Optionen sind deaktiviert."
        Case MSG_CANCEL_ACTION
          strMsg = "Wollen Sie die Aktion ""%s"" wirklich abbrechen? Der Abbruch kann zu Fehlern im Programm oder defekten Projekten führen."
        Case MSG_DIAGNOSIS_SCAN_ACTIVE
          strMsg = "Der vorherige Diagnose-Scan ist noch aktiv! Bitte später erneut versuchen."
      End Select
    End If
    ' Assigning to the function name sets the return value.
    GetMessage = strMsg
  End Function

  ''' <summary>
  ''' id is declared Integer but GetMessage takes a Short, so the value is narrowed on the call. An
  ''' id above 32767 cannot convert and throws OverflowException.
  ''' </summary>
  Public Function ShowMessage(id As Integer, Optional buttons As JALREFEN.Enumerations.QuaneVelEnumMessageTypes = Enumerations.QuaneVelEnumMessageTypes.ID_MSG_OKONLY, Optional helpid As Long = 0, Optional fstr As String = "") As Enumerations.QuaneVelEnumMessageReturn
    Dim strMsg As String = GetMessage(id)
    ' Unknown IDs still produce a visible message. For id 99 with no translation, the text is
    ' "Programmfehler! Fehlernummer 99", where the space comes from Str.
    If strMsg = "" Then
      strMsg = MainLanguage.GetString("Errors", "Default", "Programmfehler! Fehlernummer")
      strMsg = strMsg & Str(id)
    End If
    ' fstr supplies the values for the %s placeholders and defaults to empty. This step also runs
    ' on the fallback text.
    strMsg = clsStringUtil.FillString(strMsg, fstr)

    strMsg = clsStringUtil.FormatString(strMsg)
    ' The String argument selects the text overload, not a recursive call to this one.
    Return ShowMessage(strMsg, buttons, helpid)
  End Function

  Public Function ShowMessage(text As String, Optional buttons As JALREFEN.Enumerations.QuaneVelEnumMessageTypes = Enumerations.QuaneVelEnumMessageTypes.ID_MSG_OKONLY, Optional ByVal helpid As Long = 0) As Enumerations.QuaneVelEnumMessageReturn
    ' Cancel is what the caller gets if BeginShowMessageBox returns no async handle.
    Dim res As Enumerations.QuaneVelEnumMessageReturn = Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL
    ' The dialog title comes from the language data, with "QuaneVel" as default.
    Dim title As String = MainLanguage.GetString("frmMessage", "frmMessage", "QuaneVel")
    ' The Begin/End pair is used back to back, so the End call delivers the user's choice to this
    ' caller. PWPOUiKernel is cleared in PrepareTerminate, so messages cannot be shown after
    ' teardown.
    Dim response As IAsyncResult = modGlobalVariables.PWPOUiKernel.BeginShowMessageBox(clsGuid.GetGuid(False), Nothing, text, title, buttons, Nothing, Nothing)
    If Not (response Is Nothing) Then
      res = modGlobalVariables.PWPOUiKernel.EndShowMessageBox(response)
    End If
    Return res
  End Function
End Module
End Namespace
