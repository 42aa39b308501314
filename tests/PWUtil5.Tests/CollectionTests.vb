''' <summary>
''' Checks clsCollection as a keyed list: lookups ignore case, a second entry under the same key is
''' refused, a missing key or an out-of-range index returns the given default, and removing an entry
''' keeps items and keys aligned.
''' </summary>
Public Class CollectionTests

    <Fact>
    Public Sub KeysIgnoreCaseAndASecondEntryUnderTheSameKeyIsRefused()
        Dim col As New clsCollection()

        Assert.True(col.Add("Acme", "acme"))
        ' "ACME" equals the key "acme" when case is ignored, so Add returns False and the count
        ' stays 1.
        Assert.False(col.Add("ACME Corp", "ACME"))

        Assert.Equal(1, col.Count)
        Assert.Equal("Acme", col.Item("AcMe"))
        Assert.Equal("none", col.Item("other", "none"))
        ' Index 2 is beyond the only entry, so the default comes back.
        Assert.Equal("none", col.Item(2, "none"))
    End Sub

    <Fact>
    Public Sub RemovingAnEntryKeepsItemsAndKeysInStep()
        Dim col As New clsCollection()
        col.Add("HART", "{1}")
        col.Add("Profibus", "{2}")
        col.Add("Fieldbus", "{3}")

        Assert.True(col.Remove("{2}"))
        ' Index 5 is out of range, so Remove returns False.
        Assert.False(col.Remove(5))

        ' Indexes start at 1: after "{2}" is removed, Fieldbus moves from 3 to 2, and its key
        ' moves with it.
        Assert.Equal("Fieldbus", col.Item(2))
        Assert.Equal("{3}", col.Key(2))
    End Sub

End Class
