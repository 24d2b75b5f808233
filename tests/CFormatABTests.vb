' Unit tests of CFormatAB's round trip through memory streams. Image builds a patterned buffer
' whose stored checksum is off by a chosen amount. Reload and Saved pass that buffer through Load
' and Save, and the tests compare the resulting bytes.
Imports FlexKeyMatrixEditor

Public Class CFormatABTests
    ' A 3072-byte image with every byte set and its additive checksum in the last four bytes.
    Private Shared Function Image(ByVal crcOffset As UInteger) As Byte()
        Dim bytes(CFormatAB.conFileSize - 1) As Byte
        Dim sum As UInteger
        ' Stops four bytes short, so the checksum covers everything but its own slot; byte i is
        ' (i*7+3) And &HFF, e.g. byte 37 is 262 And 255 = 6.
        For i = 0 To bytes.Length - 5
            bytes(i) = CByte((i * 7 + 3) And &HFF)
            sum += bytes(i)
        Next
        ' BitConverter writes the sum in the machine's byte order (little-endian on x86/x64); a
        ' nonzero crcOffset leaves a wrong stored checksum.
        BitConverter.GetBytes(sum + crcOffset).CopyTo(bytes, bytes.Length - 4)
        Return bytes
    End Function

    Private Shared Function Reload(ByVal bytes As Byte()) As CFormatAB
        Dim f As New CFormatAB
        f.Load(New System.IO.MemoryStream(bytes))
        Return f
    End Function

    Private Shared Function Saved(ByVal f As CFormatAB) As Byte()
        Dim ms As New System.IO.MemoryStream
        f.Save(ms)
        Return ms.ToArray()
    End Function

    <Fact>
    Public Sub LoadThenSaveGivesBackTheSameImage()
        Dim bytes = Image(0)
        Assert.Equal(bytes, Saved(Reload(bytes)))
    End Sub

    <Fact>
    Public Sub SaveWritesTheAdditiveChecksumOverAStaleOne()
        Dim bytes = Image(5)
        Dim f = Reload(bytes)
        ' CRC is the value read from the file and CalculatedCRC the fresh sum, so an offset of 5
        ' shows as exactly 5.
        Assert.Equal(f.CRC - 5UI, f.CalculatedCRC)
        Assert.Equal(Image(0), Saved(f))
    End Sub

    <Fact>
    Public Sub CompareToIgnoresTheChecksumAndFindsAChangedByte()
        Dim a = Reload(Image(0))
        ' Image(9) differs from Image(0) only in its checksum bytes, which CompareTo must not
        ' count.
        Assert.Equal(0, a.CompareTo(Reload(Image(9))))

        Dim b = Reload(Image(0))
        b.Unused(CFormatAB.conUnusedByteNum - 1) += CByte(1)
        ' The last unused byte is changed, so CompareTo is expected to return 1.
        Assert.Equal(1, a.CompareTo(b))
    End Sub
End Class
