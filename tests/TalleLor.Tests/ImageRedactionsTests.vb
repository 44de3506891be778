Imports BitMiracle.LibTiff.Classic
Imports TalleLor

Public Class ImageRedactionsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temp file, which Dispose
    ''' deletes.
    ''' </summary>
    Private ReadOnly mFile As String = Path.Combine(Path.GetTempPath(), "redact-" & Guid.NewGuid().ToString("N") & ".tif")

    Public Sub New()
        ' An 8 by 2, 8-bit grayscale image with a known Software tag, so the tests can check that
        ' pixels and tags survive.
        Using tif As Tiff = Tiff.Open(mFile, "w")
            tif.SetField(TiffTag.IMAGEWIDTH, 8)
            tif.SetField(TiffTag.IMAGELENGTH, 2)
            tif.SetField(TiffTag.BITSPERSAMPLE, 8)
            tif.SetField(TiffTag.SAMPLESPERPIXEL, 1)
            tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK)
            tif.SetField(TiffTag.SOFTWARE, "scanner")
            tif.WriteScanline(New Byte() {0, 32, 64, 96, 128, 160, 192, 255}, 0)
            tif.WriteScanline(New Byte() {255, 192, 160, 128, 96, 64, 32, 0}, 1)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(mFile)
    End Sub

    ''' <summary>
    ''' The first page's pixels and software tag, and the rectangles in its XMP packet.
    ''' </summary>
    Private Function ReadBack(ByRef rectangles As String()) As String
        ' Reads both 8-byte rows, then parses the XMLPACKET bytes, which are the field's second
        ' value, as UTF-8 XML. It keeps the Rectangle elements in the annotations namespace as
        ' x,y,width,height,fill strings.
        Using tif As Tiff = Tiff.Open(mFile, "r")
            Dim pixels As New List(Of Byte)
            For row As Integer = 0 To 1
                Dim line(7) As Byte
                tif.ReadScanline(line, row)
                pixels.AddRange(line)
            Next
            Dim xmp As String = Text.Encoding.UTF8.GetString(tif.GetField(TiffTag.XMLPACKET)(1).GetBytes())
            Dim ann As XNamespace = "urn:tallelor:annotations"
            rectangles = XDocument.Parse(xmp).Descendants(ann + "Rectangle") _
                .Select(Function(r) r.@x & "," & r.@y & "," & r.@width & "," & r.@height & "," & r.@fill).ToArray()
            Return String.Join(" ", pixels) & "|" & tif.GetField(TiffTag.SOFTWARE)(0).ToString()
        End Using
    End Function

    <Fact>
    Public Sub RedactionsGoIntoTheFirstPagesXmpAndReplaceEarlierOnes()
        Dim rectangles As String() = Nothing
        Dim image As String = "0 32 64 96 128 160 192 255 255 192 160 128 96 64 32 0|scanner"

        ' Rectangles are stored only as XMP annotations filled #FF000000. The pixels and the
        ' Software tag stay unchanged.
        Call New ImageRedactions().EmbedRedactions(mFile, New List(Of Rectangle) From {New Rectangle(1, 0, 3, 1), New Rectangle(5, 1, 2, 1)})
        Assert.Equal(image, ReadBack(rectangles))
        Assert.Equal({"1,0,3,1,#FF000000", "5,1,2,1,#FF000000"}, rectangles)

        ' A second call replaces the earlier rectangles instead of adding to them.
        Call New ImageRedactions().EmbedRedactions(mFile, New List(Of Rectangle) From {New Rectangle(0, 0, 8, 2)})
        Assert.Equal(image, ReadBack(rectangles))
        Assert.Equal({"0,0,8,2,#FF000000"}, rectangles)
    End Sub

    <Fact>
    Public Sub NoRedactionsLeaveTheFileAsItWas()
        Dim before As Byte() = File.ReadAllBytes(mFile)

        ' An empty list leaves the file byte-for-byte unchanged.
        Call New ImageRedactions().EmbedRedactions(mFile, New List(Of Rectangle))

        Assert.Equal(before, File.ReadAllBytes(mFile))
    End Sub

End Class
