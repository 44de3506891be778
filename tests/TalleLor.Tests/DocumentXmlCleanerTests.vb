Imports TalleLor

Public Class DocumentXmlCleanerTests

    ''' <summary>
    ''' Builds a field the way the reader does, letting ConvertDataType turn the type letter into
    ''' the field's DataType.
    ''' </summary>
    Private Shared Function Field(ByVal name As String, ByVal type As String, ParamArray values() As String) As DirtyDocumentField
        Dim result As New DirtyDocumentField With {.FieldName = name}
        result.DataType = result.ConvertDataType(type)
        result.Values.AddRange(values)
        Return result
    End Function

    <Fact>
    Public Sub FieldsFillTheMappedOrSameNamedProperty()
        ' Source names map onto differently named properties (System_ExternalId to ExternalId,
        ' NumPages to Pages, RecFee to a decimal) or onto the same name (Return1). RecordingDate
        ' is kept as text. Book with the unknown type x and Comments leave their properties
        ' Nothing and log no error.
        Dim doc As DirtyDocument = DocumentXmlCleaner.Clean(New List(Of DirtyDocumentField) From {
            Field("System_ExternalId", "s", "2010-000123"), Field("NumPages", "n", "4"), Field("RecordingDate", "d", "2010-01-05 09:30:00.000"),
            Field("ReturnAddress4", "s", "Austin, TX 78701"), Field("Return1", "s", "Title Co"), Field("RecFee", "n", "12.50"),
            Field("Comments", "s", "first", "second"), Field("Book", "x", "12")})

        Assert.Equal("2010-000123", doc.ExternalId)
        Assert.Equal(4, doc.Pages)
        Assert.Equal("2010-01-05 09:30:00.000", doc.RecordDateTime)
        Assert.Equal("Austin, TX 78701", doc.ReturnAdd4)
        Assert.Equal("Title Co", doc.Return1)
        Assert.Equal(12.5D, doc.RecFee)
        Assert.Null(doc.Book)
        Assert.Null(doc.Notes)
        Assert.Null(doc.ErrorLog)
    End Sub

    <Fact>
    Public Sub ListFieldsGiveOneEntryPerValueInOrder()
        Dim doc As DirtyDocument = DocumentXmlCleaner.Clean(New List(Of DirtyDocumentField) From {
            Field("GrantorName", "s", "SMITH JOHN", "SMITH JANE"), Field("GranteeName", "s", "DOE RICHARD"),
            Field("Legal", "s", "LOT 1 OAK HILLS", "NW4"), Field("Sec", "s", "", "5"), Field("ParcelNumber", "s", "R1", "R2"),
            Field("RelatedDocNumber", "s", "2009-000001"), Field("RelatedBookPage", "s", "12" & Chr(254) & "34")})

        ' Grantors get PartyType 1 and grantees 2, and SortOrder restarts at 1 in each list.
        Assert.Equal({"SMITH JOHN 1 1", "SMITH JANE 1 2"}, doc.Grantors.Select(Function(p) p.PartyName & " " & p.PartyType & " " & p.SortOrder))
        Assert.Equal({"DOE RICHARD 2 1"}, doc.Grantees.Select(Function(p) p.PartyName & " " & p.PartyType & " " & p.SortOrder))
        ' Sec's empty first value lines it up with the first legal, so its 5 joins the second.
        Assert.Equal({"LOT 1 OAK HILLS|", "NW4|5"}, doc.Legal.Select(Function(l) l.Legal & "|" & l.Sec))
        Assert.Equal({"R1", "R2"}, doc.ParcelNumber.Select(Function(a) a.AssessorNumber))
        ' Related numbers come before book-page entries, and Chr(254) splits book 12 from page 34.
        Assert.Equal({"2009-000001||", "|12|34"}, doc.RelatedDoc.Select(Function(r) r.RelatedDocNumber & "|" & r.RelatedBook & "|" & r.RelatedPage))
    End Sub

    <Fact>
    Public Sub ValuesThatWillNotConvertAreLeftOutAndLogged()
        ' A value that fails to convert leaves its property at the default: "ten" as a decimal,
        ' 2.5 for the whole-number ScanPages, and a bad date. Messages join in field order with ";
        ' ". A lone Lot still creates one legal.
        Dim doc As DirtyDocument = DocumentXmlCleaner.Clean(New List(Of DirtyDocumentField) From {
            Field("TotalFees", "n", "ten"), Field("ScanPages", "n", "2.5"), Field("CeremonyDate", "d", "2012-06-01"),
            Field("GroomDOB", "d", "not a date"), Field("Lot", "s", "7"), Field("LegalSort", "n", "x")})

        Assert.Equal(0D, doc.TotalFees)
        Assert.Equal(0, doc.ScanPages)
        Assert.Equal(New Date?(New Date(2012, 6, 1)), doc.CeremonyDate)
        Assert.Null(doc.GroomDOB)
        Assert.Equal("7", doc.Legal.Single().Lot)
        Assert.Equal("invalid TotalFees: ten; invalid ScanPages: 2.5; invalid GroomDOB: not a date; invalid LegalSort: x", doc.ErrorLog)
    End Sub

End Class
