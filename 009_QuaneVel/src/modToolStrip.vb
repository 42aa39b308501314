' Builds toolstrip keys and orders profile toolstrips. GetOrderedProfileStripsForRow keeps the
' strips that match the given alignment and row and returns them sorted by position.
Namespace QuaneVel
Module modToolStrip

    Public Function BuildUniqueName(ByVal id As String, _
                                                ByVal typ As JALREFEN.Enumerations.QuaneVelEnumMenuTyp, _
                                                ByVal typinfo As String) As String
        ' The enum is joined as its integer value; for example, id "Main", typ 2 and typinfo "x"
        ' give "Main2x".
        Return id & CInt(typ) & typinfo
    End Function

    Public Function GetOrderedProfileStripsForRow(ByVal alignment As System.Windows.Forms.TabAlignment, _
                                                  ByVal row As Integer, _
                                                  ByVal profileStrips() As clsProfileToolStrip, _
                                                  ByRef foundStrips() As clsProfileToolStrip) As Boolean

        Dim sortedstrips As New SortedList()

        For Each toolstrip As clsProfileToolStrip In profileStrips
            If toolstrip.Alignment = alignment And _
               toolstrip.Row = row Then
                ' Strips that share a position are moved to the next free key, so none are
                ' dropped. For example, positions 2, 2, 3 in that input order get keys 2, 3, 4,
                ' and the result keeps that order.
                Dim i As Integer = toolstrip.Position
                Do While True
                    If sortedstrips.ContainsKey(i) Then
                        i = i + 1
                    Else
                        sortedstrips.Add(i, toolstrip)
                        Exit Do
                    End If
                Loop
            End If
        Next

        'Declare the return array and populate it
        ReDim foundStrips(sortedstrips.Count - 1)
        ' When nothing matched, the ReDim above makes a zero-length array, so the caller gets an
        ' empty array and False, not Nothing.
        sortedstrips.Values.CopyTo(foundStrips, 0)

        'Function Succeeds if we found any toolstrips
        Return foundStrips.Length > 0

    End Function
End Module
End Namespace
