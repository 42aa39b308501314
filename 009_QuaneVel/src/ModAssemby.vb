' Creates plugin objects by reflection from a .NET assembly. The assembly file and class come
' either from registry values under HKEY_LOCAL_MACHINE or from the user-interface ProgId that
' modUseCase supplies. LoadObjectByReg and LoadObjectControl split their source text with
' clsStringUtil.NextString and pass the pieces to LoadObject. LoadObject loads the file, or reuses
' the assembly of a given source object, and creates the class either by name or by scanning for a
' type with the requested interface. It then unwraps IQuaneVelFactory objects and rejects results
' whose interface assembly differs from the kernel's. Every failure ends in Nothing, most after a
' modMessage.ShowMessage call.
Option Strict Off
Option Explicit On
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports PWUtil5
Namespace QuaneVel
Public Module modAssemby

    ''' <summary>
    ''' Reads the values PATH and OBJECT and the default value through clsRegistry.GetRegValue, from
    ''' regbasepath and registrypath under LocalMachine; objecttype is the interface name the
    ''' created object must implement.
    ''' </summary>
    Public Function LoadObjectByReg(ByVal regbasepath As String, ByVal registrypath As String, ByVal objecttype As String) As Object

        Dim Path As String = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, registrypath, "PATH", "")
        Dim ProgId As String = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, registrypath, "OBJECT", "")
        Dim [Class] As String = clsStringUtil.NextString(ProgId, ".")
        Dim dllname As String = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, registrypath, "", "")
        ' dllname only ends up as context text in messages, so an unset default value falls back
        ' to the registry path.
        If (dllname = "") Then dllname = registrypath
        ' The NextString result goes in as objname and the OBJECT value as clsname.
        LoadObjectByReg = LoadObject(Path, [Class], ProgId, objecttype, dllname)
    End Function

    Public Function LoadObjectControl(ByVal src As Object, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As String) As Object

        Dim UIControl As Object
        Dim displayTyp As JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp
        Dim displayFlag As Boolean = False
        Dim tmp As String = modUseCase.GetUserInterfaceProgId(src, typ, typinfo, displayTyp, displayFlag)
        ' When no ProgId is configured for this interface type, the result is Nothing and no
        ' message is shown.
        If tmp = "" Then Return Nothing

        Dim Path As String = ""
        ' Without a '|', Path stays empty, so LoadObject looks for the class in the assembly that
        ' defines src's type.
        If InStr(tmp, "|") > 0 Then Path = clsStringUtil.NextString(tmp, "|")
        Dim [Class] As String = ""
        If InStr(tmp, ".") > 0 Then [Class] = clsStringUtil.NextString(tmp, ".")
        ' The created object must implement IQuaneVelControl; 'Window' only labels the messages.
        UIControl = LoadObject(Path, tmp, [Class], "IQuaneVelControl", "Window", src)

        LoadObjectControl = UIControl
    End Function


    ''' <summary>
    ''' objpath names the assembly file (empty means use srcobj's assembly) and objname the class
    ''' (empty means scan for a type implementing objecttype). clsname is the namespace prefix
    ''' (empty means the assembly's simple name), and msgstr opens every message text.
    ''' </summary>
    Public Function LoadObject(ByVal objpath As String,
                                    ByVal objname As String,
                                    ByVal clsname As String,
                                    ByVal objecttype As String,
                                    ByVal msgstr As String,
                                    Optional ByVal srcobj As Object = Nothing) As Object

        Dim myAssembly As System.Reflection.Assembly
        Dim myTypes As System.Type
        Dim myInterface As System.Type

        Dim myObj As Object = Nothing

        ' $(QuaneVelPath) in a stored path is replaced by the installation path.
        objpath = Replace(objpath, "$(QuaneVelPath)", QuaneVelSystemInformation.Path)

        ' Because this test requires objpath to be empty, it fires only when there is neither a
        ' path nor a source object; a non-empty path to a missing file is reported by the LoadFrom
        ' exception below.
        If objpath = "" And srcobj Is Nothing AndAlso Not clsFile.FileExist(objpath) Then
            modMessage.ShowMessage(ERR_OBJ_NOT_FOUND, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr & "|" & objpath)
            ' Leaving here returns Nothing, since the function result was never assigned.
            Exit Function

        End If
        ' Assemblies laden
        If objpath <> "" Then
            Try
                myAssembly = System.Reflection.Assembly.LoadFrom(objpath)
            Catch ex2 As Exception
                modMessage.ShowMessage(ERR_OBJ_LOAD, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr & "|" & objpath & "|" & ex2.Message)
                Exit Function
            End Try
        Else
            myAssembly = System.Reflection.Assembly.GetAssembly(srcobj.GetType())
        End If

        myObj = Nothing
        If objname = "" Then
            ' Nur den EINEN Singleinstance Enabled Designer sind die Objektklasse nicht bekannt.
            ' In diesem Fall Typinterface bilden und in Typen von Dll suchen
            ' Hierfür können auch mehrere Objecte im Namespace vorliegen: z.B. Profibus
            For Each myTypes In myAssembly.GetTypes()
                ' An exception from GetInterface or CreateInstance for one type is swallowed so
                ' the scan goes on with the next type; the first type that both implements
                ' objecttype and can be created wins.
                Try
                    myInterface = myTypes.GetInterface(objecttype)
                    If Not myInterface Is Nothing Then
                        myObj = myAssembly.CreateInstance(myTypes.FullName)
                    End If
                Catch ex As Exception
                End Try
                If Not myObj Is Nothing Then Exit For
            Next

            If myObj Is Nothing Then
                ' The failure is only reported; myObj stays Nothing, and that is what is returned.
                modMessage.ShowMessage(ERR_OBJ_LOAD, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr & "|" & myAssembly.FullName & "|NO SOLRIREL object available in DLL")
            End If
        Else
            Try
                ' Example: with clsname empty, an assembly named Foo and objname Bar, the type
                ' name becomes Foo.Bar.
                If clsname = "" Then clsname = myAssembly.GetName.Name
                myObj = myAssembly.CreateInstance(clsname & "." & objname)
                ' CreateInstance returns Nothing rather than throwing when the type name is not
                ' found, so that case is reported here and the function still returns Nothing.
                If myObj Is Nothing Then modMessage.ShowMessage(ERR_OBJ_LOAD, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr & "|" & objpath & "|Object <" & myAssembly.GetName.Name & "." & objname & "> not in DLL")
            Catch e As Exception

                Dim msg As String = e.Message

                ' Exceptions thrown by the constructor arrive wrapped, so the inner message
                ' carries the actual cause.
                If (Not e.InnerException Is Nothing) Then msg = msg & " (" & e.InnerException.Message & ")"
                modMessage.ShowMessage(ERR_OBJ_LOAD, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr & "|" & clsname & "." & objname & "|" & msg)
                Exit Function
            End Try
        End If

        ' A factory is replaced by the object it produces, and the interface checks below apply to
        ' that product.
        If TypeOf myObj Is JALREFEN.Interfaces.IQuaneVelFactory Then
            myObj = CType(myObj, JALREFEN.Interfaces.IQuaneVelFactory).FactoryLoadObject()
        End If

        If Not myObj Is Nothing Then
            myTypes = myObj.GetType
            ' The interface must come from the same assembly, by full name including version, as
            ' the kernel's IQuaneVelDescriptor; otherwise message 6 and Nothing.
            myInterface = myTypes.GetInterface(objecttype)
            If myInterface Is Nothing Then
                ' An object that lacks the requested interface is dropped without any message.
                myObj = Nothing
            ElseIf PWPO.GetType.GetInterface("IQuaneVelDescriptor").Assembly.FullName <> myInterface.Assembly.FullName Then
                modMessage.ShowMessage(ERR_OBJ_DOES_NOT_SUPPORT_JALREFEN, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, msgstr)
                myObj = Nothing
            End If
        End If

        LoadObject = myObj

    End Function
End Module
End Namespace
