''' <summary>
''' Checks that NextString returns the text before the first separator and shortens its argument
''' variable to the rest, down to an empty string, and that FillString fills each %s in turn from a
''' |-separated list, leaving unmatched placeholders empty.
''' </summary>
Public Class StringUtilTests

    <Fact>
    Public Sub NextStringReturnsTheFirstPieceAndLeavesTheRest()
        Dim progid As String = "PWCATALOGUE.ctrlDeviceCatalogue"

        Assert.Equal("PWCATALOGUE", clsStringUtil.NextString(progid, "."))
        Assert.Equal("ctrlDeviceCatalogue", progid)
        Assert.Equal("ctrlDeviceCatalogue", clsStringUtil.NextString(progid, "."))
        Assert.Equal("", progid)
    End Sub

    <Fact>
    Public Sub FillStringPutsThePiecesIntoThePlaceholdersInTurn()
        Assert.Equal("Device 3 of 7", clsStringUtil.FillString("Device %s of %s", "3|7"))
        Assert.Equal("a / ", clsStringUtil.FillString("%s / %s", "a"))
    End Sub

End Class
