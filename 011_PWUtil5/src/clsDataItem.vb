' Immutable pair of display text and integer id, with an optional tag, used as a list or ComboBox
' item.
Option Explicit On
Option Strict On

Public Class clsDataItem

    Private m_Text As String
    Private m_Id As Integer
    Private m_Tag As Object

#Region "Overrides"

    ''' <summary>
    ''' ComboBox and other list controls display an item through ToString, so the entry shows m_Text
    ''' rather than the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Text
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property Id() As Integer
        Get
            Return m_Id
        End Get
    End Property

    Public ReadOnly Property Tag() As Object
        Get
            Return m_Tag
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New(text As String, id As Integer, Optional tag As Object = Nothing)

        m_Text = text
        m_Id = id
        m_Tag = tag

    End Sub

#End Region

End Class
