''' <summary>
''' BaseClass Cls
''' </summary>
''' <remarks>
''' Basis-Klasse für alle sonstigen, allgemeinen Objekte. Das Objekt
''' Implementiert die 2 Interfaces IQuaneVelDescriptor und IQuaneVelInfomation
''' mit den Defaultwerten der Company.
''' </remarks>
Public Class clsPWBaseCls
    Inherits clsPWBase

    ''' <summary>
    ''' Initialisiert ein neues Objekt
    ''' </summary>
    ''' <overloads>Standard Konstruktor</overloads>
    Public Sub New()
        ' Lets the base be created directly; with this form the id is generated on the first read
        ' of Id.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initialisiert ein neues Objekt
    ''' </summary>
    ''' <overloads>Konstruktor mit Übergabe der Id</overloads>
    Public Sub New(ByVal id As String)
        MyBase.New(id)
    End Sub
End Class
