Namespace DiskBench
''' <summary>
''' File comparison and reading in FileUtilities, and the byte strings of NumberUtilities.
''' </summary>
Public Class FileUtilitiesTests

    <Fact>
    Public Sub LongerFileIsNoDuplicateAndADifferenceLeavesBothFilesFree()
        Dim strFolder As String = NewFolder()
        Dim strLong As String = Path.Combine(strFolder, "long.bin")
        Dim strShort As String = Path.Combine(strFolder, "short.bin")
        File.WriteAllBytes(strLong, New Byte(9) {})
        File.WriteAllBytes(strShort, New Byte(4) {})
        Assert.False(New FileUtilities().AreFilesExactDuplicates(strLong, strShort))

        File.WriteAllBytes(strShort, New Byte() {0, 0, 0, 0, 0, 0, 0, 0, 0, 1})
        Assert.False(New FileUtilities().AreFilesExactDuplicates(strLong, strShort))
        File.Open(strLong, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()

        File.WriteAllBytes(strShort, New Byte(9) {})
        Assert.True(New FileUtilities().AreFilesExactDuplicates(strLong, strShort))
    End Sub

    <Fact>
    Public Sub FileStringInAnEncodingHoldsOnlyTheFile()
        Dim strFile As String = Path.Combine(NewFolder(), "text.txt")
        File.WriteAllText(strFile, "abc")
        Assert.Equal("abc", New FileUtilities().GetFileString(strFile, Text.Encoding.ASCII))
    End Sub

    <Fact>
    Public Sub ByteStringWithTheHighBitSetGivesANegativeNumber()
        ' Mono's default encoding is UTF-8, where "ÿ" is the two bytes C3 BF.
        Assert.Equal(&HC3BF4142, ElraVan.Common.NumberUtilities.ByteStringToLong("ÿAB"))
    End Sub

End Class
End Namespace
