' Computes a CRC-32 over the characters of a string, using a 256-entry lookup table built once on
' first use. GetCrc32 starts from startvalue, feeds each character's Asc code through the table
' and finally inverts all bits of the result.
Option Strict Off
Option Explicit On 
Namespace QuaneVel
Module modCRC32

    Private Crc32Table(255) As Long
    Private m_Initialized As Boolean
    Private Sub InitCrc32()
        If m_Initialized = True Then Exit Sub
        On Error Resume Next

        Dim i, j, crc, temp As Integer
        ' -306674912 is &HEDB88320 held as a signed Integer, the reflected CRC-32 polynomial.
        Const Poly As Integer = -306674912
        For i = 0 To 255 Step 1
            crc = i
            For j = 0 To 7 Step 1
                ' Clearing bit 0, dividing by 2 and then clearing bit 31 together give a logical
                ' right shift by one on a signed Integer.
                temp = crc And &HFFFFFFFE
                temp \= 2
                temp = temp And &H7FFFFFFF
                If (crc And 1) Then
                    crc = temp Xor Poly
                Else
                    crc = temp
                End If
            Next j
            Crc32Table(i) = crc
        Next i
        m_Initialized = True
    End Sub


    Private Function AddCrc32(ByVal Item As String, ByVal Crc32 As Integer) As Integer
        On Error Resume Next

        Dim i As Integer
        Dim Byte1 As Byte
        Dim Temp As Integer
        Dim Temp1 As Integer
        Dim Temp2 As Integer
        For i = 1 To Len(Item)
            Byte1 = Asc(Mid(Item, i, 1))
            ' This uses the same technique as InitCrc32: the high three bytes are shifted right by
            ' 8 without sign extension. The low byte XOR the character then picks the table entry.
            Temp = Crc32 And &HFFFFFF00
            Temp \= 256
            Temp = Temp And &HFFFFFF
            Temp1 = Crc32 And &HFF
            Temp1 = Temp1 Xor Byte1
            Temp2 = Crc32Table(Temp1)
            Crc32 = Temp Xor Temp2
        Next
        AddCrc32 = Crc32
    End Function

    Private Function GetCrc32Long(ByVal Crc32 As Integer) As Integer
        On Error Resume Next

        'this ist not an error
        GetCrc32Long = (Crc32 Xor -1)
    End Function

    Public Function GetCrc32(ByVal crcText As String, Optional ByVal startvalue As Integer = -1) As Integer
        On Error Resume Next

        Dim Crc32 As Integer

        InitCrc32()

        'reset value
        Crc32 = startvalue
        Crc32 = AddCrc32(crcText, Crc32)
        GetCrc32 = GetCrc32Long(Crc32)
    End Function
End Module
End Namespace
