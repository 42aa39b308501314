' Keeps an ordered list of objects with optional string keys that match without regard to case. It
' does this by keeping two VB Collections in step: m_Col holds the items themselves, and m_KeyCol
' holds a clsCollectionItem for each position, carrying the same item and its uppercased key.
' Every add and remove is applied to m_Col first and reaches m_KeyCol only if that step succeeded,
' so both keep the same length and order. m_KeyCol is what lets Key(index) and the duplicate
' checks read a key back by position. Positions are 1-based, as in Collection.
Option Explicit On

Public Class clsCollection

    Private m_Col As Collection
    Private m_KeyCol As Collection
    ''' <summary>
    ''' Handed out only through SyncRoot; no method of this class takes this lock itself, so callers
    ''' sharing an instance across threads must lock on it.
    ''' </summary>
    Private m_LockObject As New Object

    Public Function Add(item As Object, Optional key As String = Nothing, Optional before As Object = Nothing, Optional after As Object = Nothing) As Boolean

        Dim col As clsCollectionItem
        Dim i As Integer
        Dim retval As Boolean = True
        '>Wenn key nicht unique dann wird nicht hinzugefügt
        If key IsNot Nothing Then
            key = UCase(key)
            For i = 1 To m_KeyCol.Count
                Try
                    col = DirectCast(m_KeyCol.Item(i), clsCollectionItem)
                Catch ex As Exception
                    retval = False
                    Exit For
                End Try
                If col.Key = key Then
                    retval = False
                    Exit For
                End If
            Next
        End If
        If retval = True Then
            Try
                ' The same before/after values go to both collections so their positions stay
                ' aligned; if this add throws, for example on a bad before/after, neither
                ' collection changes and False is returned.
                m_Col.Add(item, key, before, after)
            Catch ex As Exception
                retval = False
            End Try
            If retval = True Then
                col = New clsCollectionItem(item, key)
                m_KeyCol.Add(col, key, before, after)
            End If
        End If
        Return retval
    End Function

    Public Function Remove(key As String) As Boolean
        Dim col As clsCollectionItem
        Dim i As Integer
        Dim retval As Boolean = False
        key = UCase(key)
        For i = 1 To m_KeyCol.Count
            col = DirectCast(m_KeyCol.Item(i), clsCollectionItem)
            If col.Key = key Then
                retval = True
                Exit For
            End If
        Next

        If retval = True Then
            Try
                m_Col.Remove(key)
            Catch ex As Exception
                retval = False
            End Try
            If retval = True Then
                m_KeyCol.Remove(key)
            End If
        End If
        Return retval
    End Function

    Public Function Remove(index As Integer) As Boolean
        Dim retval As Boolean = False

        ' The index is 1-based; 0 or anything past Count returns False without touching either
        ' collection.
        retval = (index > 0) And (index <= m_Col.Count)

        If retval = True Then
            Try
                m_Col.Remove(index)
            Catch ex As Exception
                retval = False
            End Try
            If retval = True Then
                m_KeyCol.Remove(index)
            End If
        End If
        Return retval
    End Function

    Public Function GetEnumerator() As IEnumerator
        Return m_Col.GetEnumerator
    End Function

    Public Function Item(index As Object, Optional defvalue As Object = Nothing) As Object
        ' Returns defvalue when a string key is not found, a number lies outside 1..Count, or the
        ' lookup throws; a string index is uppercased, so Item("abc") finds an entry added as
        ' "ABC".
        Dim retval As Object = defvalue
        Dim valid As Boolean = False
        Dim col As clsCollectionItem
        Dim i As Integer

        If TypeOf index Is String Then
            index = UCase(index)
            For i = 1 To m_KeyCol.Count
                col = DirectCast(m_KeyCol.Item(i), clsCollectionItem)
                If col.Key = index Then
                    valid = True
                    Exit For
                End If
            Next
        Else
            valid = (index > 0) And (index <= m_Col.Count)
        End If
        If valid Then
            Try
                retval = m_Col.Item(index)
            Catch ex As Exception

            End Try
        End If

        Return retval
    End Function

    Public Function Key(index As Integer) As String
        Dim retval As String = Nothing
        If (index > 0) And (index <= m_Col.Count) Then
            Return DirectCast(m_KeyCol.Item(index), clsCollectionItem).Key
        End If
        Return retval
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Col.Count
        End Get
    End Property

    Public Function Clone() As Object
        Dim retval As clsCollection
        Dim col As New Collection
        Dim key As New Collection
        Dim item As Object
        Dim i As Integer

        ' The new Collections hold the same item objects and the same clsCollectionItem records,
        ' re-keyed by position through Key(i), so the clone's list can change independently while
        ' the items themselves are shared.
        For Each item In m_Col
            i += 1
            col.Add(item, Me.Key(i))
        Next
        For Each item In m_KeyCol
            key.Add(item, DirectCast(item, clsCollectionItem).Key)
        Next
        retval = New clsCollection(col, key)
        Return retval
    End Function

    Public ReadOnly Property SyncRoot() As Object
        Get
            Return m_LockObject
        End Get
    End Property

    Public Sub New()
        m_Col = New Collection
        m_KeyCol = New Collection
    End Sub

    Friend Sub New(col As Collection, keycol As Collection)
        m_Col = col
        m_KeyCol = keycol
    End Sub

End Class

Friend Class clsCollectionItem
    Inherits clsBase

    Private m_Key As String
    Private m_Data As Object

    Public Sub New(data As Object, key As String)
        MyBase.New(False)
        m_Key = key
        m_Data = data
    End Sub

    Protected Overrides Function Dispose(disposing As Boolean) As Boolean
        Return MyBase.Dispose(disposing)
    End Function

    Friend ReadOnly Property Data() As Object
        Get
            Return m_Data
        End Get
    End Property

    Friend ReadOnly Property Key() As String
        Get
            Return m_Key
        End Get
    End Property

End Class
