' Describes a debug component through the IQuaneVelDescriptor and IQuaneVelInfomation interfaces.
' Every property returns a fixed value except Name, which is either passed to the constructor or
' taken from the assembly that called the parameterless constructor. Both icons are Nothing and
' the description is empty.
Option Explicit On
Option Strict On

Imports System.Reflection

Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations

Public Class clsDebug
    Implements IQuaneVelDescriptor
    Implements IQuaneVelInfomation

#Region "Consts"

    Private Const CCLASSID_DEBUG As String = "{014E0071-2B69-4970-AB2E-34726133179A}"

#End Region

#Region "Membervariables"

    Private m_Name As String

#End Region

#Region "Constructors"

    Public Sub New(name As String)
        m_Name = name
    End Sub

    Public Sub New()
        Dim ass As Assembly

        ' GetCallingAssembly gives the assembly whose code invoked this constructor, not the one
        ' holding clsDebug. An assembly full name starts with the simple name, followed by a comma
        ' and the version, culture and key token parts; m_Name is then reduced with NextString at
        ' that comma.
        ass = Assembly.GetCallingAssembly
        m_Name = ass.FullName
        m_Name = clsStringUtil.NextString(m_Name, ",")
    End Sub

#End Region

#Region "Implements IQuaneVelDescriptor"

    ''' <summary>
    ''' A constant class id shared by every instance, whatever name it was built with.
    ''' </summary>
    Public ReadOnly Property Id() As String Implements IQuaneVelDescriptor.Id
        Get
            Return CCLASSID_DEBUG
        End Get
    End Property

    Public ReadOnly Property ObjectTyp() As QuaneVelEnumObjectTyp Implements IQuaneVelDescriptor.ObjectTyp
        Get
            Return QuaneVelEnumObjectTyp.ID_PWDO
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements IQuaneVelDescriptor.Version
        Get
            Return "JALREFEN"
        End Get
    End Property

#End Region

#Region "Implements IQuaneVelInformation"

    Public ReadOnly Property Company() As String Implements IQuaneVelInfomation.Company
        Get
            Return "Sample Vendor Group"
        End Get
    End Property

    Public ReadOnly Property CompanyIcon() As System.Drawing.Icon Implements IQuaneVelInfomation.CompanyIcon
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IQuaneVelInfomation.Description
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Icon() As Icon Implements IQuaneVelInfomation.Icon
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IQuaneVelInfomation.Name
        Get
            Return m_Name
        End Get
    End Property

#End Region

End Class
