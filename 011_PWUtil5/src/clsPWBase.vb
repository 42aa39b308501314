Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
''' <summary>
''' PWBaseObjekt
''' </summary>
''' <remarks>
''' Das PWBaseObjekt Implementiert 2 Interfaces:
''' <para>IQuaneVelDescriptor und IQuaneVelInfomation</para>
''' </remarks>
''' <example>
''' <para><b>CreateIID und Ableitung auf Class:</b></para>
''' <c>
''' Imports PWTools
''' Public Class clsMyClas
'''     Inherits clsPWBase
''' End Class
''' </c>
''' </example>
Public MustInherit Class clsPWBase
    Inherits clsBase
    Implements JALREFEN.Interfaces.IQuaneVelDescriptor
    Implements JALREFEN.Interfaces.IQuaneVelInfomation
    ''' <summary>
    ''' Stays empty until a caller passes an id or the Id property is first read.
    ''' </summary>
    Private m_Id as String

    ''' <summary>
    ''' Initialisiert ein neues Objekt und erzeugt eine CLSID
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initialisiert ein neues Objekt und verwendet die übergebene ID
    ''' </summary>
    ''' <param name="id">ID</param>
    Public Sub New(byval id As String)
        m_Id = id
    End Sub

    ''' <summary>
    ''' Id des Objektes
    ''' </summary>
    ''' <remarks>Generiert eine neue ID</remarks>
    Protected Overridable ReadOnly Property IQuaneVelDescriptor_id As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
        Get
            ' Generated on first read and then kept, so the object reports the same id every time;
            ' Nothing compares equal to "" in VB, so a Nothing id is replaced as well.
            If (m_Id = "") Then m_Id = clsGuid.GetGuid(False)
            Return m_Id
        End Get
    End Property

    ''' <summary>
    ''' Objekttyp (QuaneVelEnumObjectTyp)
    ''' </summary>
    Protected Overridable ReadOnly Property IQuaneVelDescriptor_ObjectTyp As QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
        Get
            ' Nothing converts to the enum's zero value.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Versionsnummer
    ''' </summary>
    Private ReadOnly Property Version As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
        Get
            Dim assembly as Reflection.Assembly
            assembly = Reflection.Assembly.GetCallingAssembly()
            ' GetCallingAssembly reports the assembly of the code that invokes this getter, so the
            ' result depends on who reads it.
            Return assembly.GetName.Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Company
    ''' </summary>
    Private ReadOnly Property Company As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Company
        Get
            ' These informational values are the same for every derived class; the members are
            ' private, reachable only through the interfaces, and cannot be overridden.
            Return "Sample Software Association"
        End Get
    End Property

    ''' <summary>
    ''' IQuaneVelInfomation. Not used at the moment return "nothing"
    ''' </summary>
    Private ReadOnly Property CompanyIcon As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.CompanyIcon
        Get
            ' Callers of the interface must handle a missing icon; the Icon property below behaves
            ' the same way.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' IQuaneVelInfomation
    ''' </summary>
    Private ReadOnly Property Description As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Description
        Get
            Return "QuaneVel 3.0 General object"
        End Get
    End Property

    ''' <summary>
    ''' not used
    ''' </summary>
    Private ReadOnly Property Icon As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.Icon
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' gibt den Namen des Object zurück
    ''' </summary>
    Private ReadOnly Property Name As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Name
        Get
            Return "PW Object"
        End Get
    End Property
End Class
