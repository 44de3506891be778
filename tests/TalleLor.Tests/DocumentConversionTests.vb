''' <summary>
''' The documents step with its parties, legals and assessor numbers, and the steps that build on it:
''' related documents, marriage license applications and images.
''' </summary>
Public Class DocumentConversionTests

    ''' <summary>
    ''' Content type of the documents these steps read. The same type with ".MA" appended marks
    ''' marriage license applications. The documents step passes over those (D204 below), and the
    ''' marriage step takes them (ML-0501 and ML-0502).
    ''' </summary>
    Private Const IDOC As String = "application/idoc"

    <Fact>
    Public Sub DocumentsConvertWithPartiesLegalsAndAssessorNumbers()
        ' Each run supplies the form, a source and a destination database, a working folder and
        ' the log text, and is disposed when the test ends.
        Using run As New ConversionRun
            ' The seeded user becomes CreatorID 1 on both documents, and the seeded DEED
            ' instrument is reused as InstrumentID 1. The affidavit type has no instrument yet, so
            ' the run adds one whose expected code is AFFIDA1: the type's first six characters
            ' followed by 1.
            run.Execute("destination", "INSERT INTO Users (UserName) VALUES ('clerk')")
            run.Execute("destination", "INSERT INTO Instruments (Code, Name) VALUES ('DEED', 'Warranty Deed')")
            ' Field takes a name, a type letter (s text, n number, d date) and one value per list
            ' entry. Here the Chr(254) in Book splits it into book 12 and page 34, and TotalFees
            ' 25.50 becomes the receipt amount 25.5. The receipt number R-1 becomes the receipt's
            ' ExternalID, and ReturnAddress4 is split into city, state and zip.
            run.AddDocument(101, IDOC, "DOCUMENTDATA",
                            run.Field("System_ExternalId", "s", "2010-000101"), run.Field("System_DocumentType", "s", "DEED"),
                            run.Field("System_IDoc_AttachmentId", "s", "A101"), run.Field("IdocSysProp_ReceiptNumber", "s", "R-1"),
                            run.Field("TotalFees", "n", "25.50"), run.Field("NumPages", "n", "3"), run.Field("RecordingDate", "d", "2010-01-05 09:30:00"),
                            run.Field("Book", "s", "12" & Chr(254) & "34"),
                            run.Field("GrantorName", "s", "SMITH JOHN", "SMITH JANE"), run.Field("GranteeName", "s", "DOE RICHARD"),
                            run.Field("Legal", "s", "LOT 1 BLK 2 OAK HILLS", "NW4"), run.Field("Lot", "s", "1", ""), run.Field("Block", "s", "2", ""),
                            run.Field("Sec", "s", "", "5"), run.Field("Twp", "s", "", "12N"), run.Field("Rge", "s", "", "3W"),
                            run.Field("ParcelNumber", "s", "R0001", "R0002"),
                            run.Field("ReturnAddress1", "s", "TITLE CO"), run.Field("ReturnAddress2", "s", "100 MAIN ST"), run.Field("ReturnAddress4", "s", "Austin, TX 78701"))
            ' A document from the second data table, with its fee in RecFee instead of TotalFees
            ' and no page count, so its Pages is 0. Its spelled-out state comes out as TX, and the
            ' nine-digit zip is kept whole.
            run.AddDocument(102, IDOC, "DOCUMENTDATA2",
                            run.Field("System_ExternalId", "s", "2010-000102"), run.Field("System_DocumentType", "s", "AFFIDAVIT OF HEIRSHIP"),
                            run.Field("System_IDoc_AttachmentId", "s", "A102"), run.Field("RecFee", "n", "10"), run.Field("RecordingDate", "d", "2010-01-06 10:00:00"),
                            run.Field("GrantorName", "s", "ROE ANN"), run.Field("ReturnAddress1", "s", "ANN ROE"), run.Field("ReturnAddress4", "s", "Dallas, Texas 75201-1234"))

            ' Only the steps whose boxes are passed run. Parties, legals and assessor numbers are
            ' read from the same documents within this one run.
            run.Convert(run.Form.chkDocs, run.Form.chkParties, run.Form.chkLegals, run.Form.chkAssessorNumbers)

            ' DocIDs follow source order from 1. The return-to name and first address line come
            ' from ReturnAddress1 and ReturnAddress2. Each document gets its own receipt, so
            ' ReceiptID matches DocID here.
            Assert.Equal({"1|2010-000101|3|TITLE CO|100 MAIN ST|Austin|TX|78701|1|1", "2|2010-000102|0|ANN ROE||Dallas|TX|75201-1234|1|2"},
                         run.Rows("destination", "SELECT DocID, DocNumber, Pages, ReturnTo, ReturnAdd1, ReturnCity, ReturnState, ReturnZip, CreatorID, ReceiptID FROM Documents ORDER BY DocID"))
            ' A document without a Book value gets an empty book and page on its instrument link.
            Assert.Equal({"1|1|12|34", "2|2||"}, run.Rows("destination", "SELECT DocID, InstrumentID, Book, Page FROM DocInstruments ORDER BY DocID"))
            Assert.Equal({"DEED|Warranty Deed", "AFFIDA1|AFFIDAVIT OF HEIRSHIP"}, run.Rows("destination", "SELECT Code, Name FROM Instruments ORDER BY InstrumentID"))
            ' Each converted document gets these three event entries, in this order.
            Assert.Equal({"Document Converted", "Created", "Modified"}, run.Rows("destination", "SELECT Title FROM EventLog WHERE ItemID = 1 ORDER BY EventID"))
            ' Receipt numbers are generated with a CO prefix and a six-digit counter, and
            ' ReceivedFrom repeats the return-to name. The second document has no source receipt
            ' number, so its ExternalID is empty.
            Assert.Equal({"CO000001|R-1|TITLE CO|25.5", "CO000002||ANN ROE|10"}, run.Rows("destination", "SELECT ReceiptNumber, ExternalID, ReceivedFrom, Amount FROM Receipts ORDER BY ReceiptID"))
            Assert.Equal({"1|1|1|25.5", "2|2|2|10"}, run.Rows("destination", "SELECT ReceiptItemID, ReceiptID, DocID, ChargeTotal FROM ReceiptItems ORDER BY ReceiptItemID"))
            ' Every receipt item is balanced by two transactions of the same amount, a negative
            ' Charge and a positive Cash, so each document nets to zero.
            Assert.Equal({"1|1|-25.5|Charge", "1|1|25.5|Cash", "2|2|-10|Charge", "2|2|10|Cash"},
                         run.Rows("destination", "SELECT ReceiptItemID, DocID, Amount, PaymentType FROM Transactions ORDER BY TransactionID"))
            ' ConversionKey ties each new DocID to the source document id and attachment id. The
            ' images step reads this table to find the files.
            Assert.Equal({"1|101|A101", "2|102|A102"}, run.Rows("destination", "SELECT DocID, DocumentID, AttachmentID FROM ConversionKey ORDER BY DocID"))
            ' PartyType is 1 for grantors and 2 for grantees, and SortOrder counts from 1 within
            ' each type, in value order.
            Assert.Equal({"1|SMITH JOHN|1|1", "1|SMITH JANE|1|2", "1|DOE RICHARD|2|1", "2|ROE ANN|1|1"},
                         run.Rows("destination", "SELECT DocID, PartyName, PartyType, SortOrder FROM Parties ORDER BY PartyID"))
            ' Lot, Block, Sec, Twp and Rge values attach to the legal at the same position. The
            ' empty strings therefore leave the first legal's section fields blank and the second
            ' legal's lot and block blank.
            Assert.Equal({"1|LOT 1 BLK 2 OAK HILLS|1|2|||", "1|NW4|||5|12N|3W"}, run.Rows("destination", "SELECT DocID, Legal, Lot, Block, Sec, Twp, Rge FROM Legals ORDER BY LegalID"))
            ' Each ParcelNumber value becomes its own row on the same document.
            Assert.Equal({"1|R0001", "1|R0002"}, run.Rows("destination", "SELECT DocID, AssessorNumber FROM AssessorNumbers ORDER BY AssessorNumberID"))
        End Using
    End Sub

    <Fact>
    Public Sub StartIdAndQuantityLimitTheDocumentsTaken()
        Using run As New ConversionRun
            For id As Integer = 201 To 203
                ' Documents 201 to 203 are plain, while 204 carries the marriage content type.
                run.AddDocument(id, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D" & id), run.Field("System_DocumentType", "s", "DEED"))
            Next
            run.AddDocument(204, IDOC & ".MA", "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D204"), run.Field("System_DocumentType", "s", "DEED"))

            ' A start id of 202 with a quantity of 1 takes only D202, even though 203 follows it.
            run.Form.txtStartID.Text = "202"
            run.Form.txtQty.Text = "1"
            run.Convert(run.Form.chkDocs)
            Assert.Equal({"D202"}, run.Rows("destination", "SELECT DocNumber FROM Documents ORDER BY DocID"))

            ' A second run starting at 203 with quantity "all" adds D203 next to the earlier row.
            ' Document 204 is still left out because of its content type.
            run.Form.txtStartID.Text = "203"
            run.Form.txtQty.Text = "all"
            run.Convert(run.Form.chkDocs)
            Assert.Equal({"D202", "D203"}, run.Rows("destination", "SELECT DocNumber FROM Documents ORDER BY DocID"))
        End Using
    End Sub

    <Fact>
    Public Sub ADocumentWhoseRecordCannotBeWrittenGetsNothingElse()
        Using run As New ConversionRun
            ' The unique index makes the second document's insert fail, since both documents carry
            ' the number D251.
            run.Execute("destination", "CREATE UNIQUE INDEX uqDocNumber ON Documents (DocNumber)")
            run.AddDocument(251, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D251"), run.Field("System_DocumentType", "s", "DEED"), run.Field("GrantorName", "s", "FIRST"))
            run.AddDocument(252, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D251"), run.Field("System_DocumentType", "s", "DEED"), run.Field("GrantorName", "s", "SECOND"))

            run.Convert(run.Form.chkDocs, run.Form.chkParties)

            ' Log lines about a document begin with its number and a > sign.
            Assert.Contains("D251> could not write doc record.", run.Log)
            ' Only the first document has an instrument link, a key row, a party and its three
            ' events. The failed one adds none of these.
            Assert.Equal({"1|1"}, run.Rows("destination", "SELECT DocID, InstrumentID FROM DocInstruments"))
            Assert.Equal({"1|251"}, run.Rows("destination", "SELECT DocID, DocumentID FROM ConversionKey"))
            Assert.Equal({"1|FIRST"}, run.Rows("destination", "SELECT DocID, PartyName FROM Parties"))
            Assert.Equal(3, run.Rows("destination", "SELECT EventID FROM EventLog").Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnCityStateAndZipComeFromTheLastReturnLineThatHoldsThem()
        Using run As New ConversionRun
            ' The city line here has a lower-case state, which is stored upper-case. With no
            ' fourth line, ReturnAdd2 stays empty.
            run.AddDocument(301, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D301"), run.Field("System_DocumentType", "s", "DEED"),
                            run.Field("Return1", "s", "LAW OFFICE"), run.Field("Return2", "s", "PO BOX 9"), run.Field("Return3", "s", "Denver, co 80202"))
            ' The city line comes before a further line and still supplies city, state and zip.
            ' ATTN LOANS lands in ReturnAdd2, and ReturnAdd1 stays empty because Return2 is
            ' absent.
            run.AddDocument(302, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "D302"), run.Field("System_DocumentType", "s", "DEED"),
                            run.Field("Return1", "s", "BANK"), run.Field("Return3", "s", "Reno, NV 89501-0001"), run.Field("Return4", "s", "ATTN LOANS"))

            run.Convert(run.Form.chkDocs)

            Assert.Equal({"LAW OFFICE|PO BOX 9||Denver|CO|80202", "BANK||ATTN LOANS|Reno|NV|89501-0001"},
                         run.Rows("destination", "SELECT ReturnTo, ReturnAdd1, ReturnAdd2, ReturnCity, ReturnState, ReturnZip FROM Documents ORDER BY DocID"))
        End Using
    End Sub

    <Fact>
    Public Sub RelatedNumbersAndBookPagesPointAtTheDocumentsThatExist()
        Using run As New ConversionRun
            ' One related number names the next document and one names none. Of the book-pages,
            ' one matches document 402's book, one matches nothing, and one has an empty page.
            run.AddDocument(401, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "2011-000401"), run.Field("System_DocumentType", "s", "DEED"),
                            run.Field("RelatedDocNumber", "s", "2011-000402", "1999-000001"),
                            run.Field("RelatedBookPage", "s", "12" & Chr(254) & "34", "99" & Chr(254) & "1", "77" & Chr(254)))
            run.AddDocument(402, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "2011-000402"), run.Field("System_DocumentType", "s", "DEED"),
                            run.Field("Book", "s", "12" & Chr(254) & "34"))
            ' Documents are converted in a run of their own first, so both DocIDs exist when the
            ' related step looks them up.
            run.Convert(run.Form.chkDocs)

            run.Convert(run.Form.chkRelated)

            ' A match stores only RelatedDocID and leaves the number, book and page empty. No
            ' match stores 0 along with the source values. The book with no page yields no row.
            ' Number entries come before book-page entries.
            Assert.Equal({"1|2|||", "1|0|1999-000001||", "1|2|||", "1|0||99|1"},
                         run.Rows("destination", "SELECT DocID, RelatedDocID, RelatedDocNumber, RelatedBook, RelatedPage FROM RelatedDocuments ORDER BY RelatedDocumentID"))
        End Using
    End Sub

    <Fact>
    Public Sub MarriageLicenseApplicationsBecomeMarriageApplications()
        Using run As New ConversionRun
            ' Only the .MA documents become applications, from either data table. The plain
            ' document 503 is passed over.
            run.AddDocument(501, IDOC & ".MA", "DOCUMENTDATA", run.Field("System_ExternalId", "s", "ML-0501"), run.Field("CeremonyDate", "d", "2012-06-01"),
                            run.Field("GroomFirstName", "s", "JOHN"), run.Field("BrideFirstName", "s", "JANE"), run.Field("GroomProofType", "n", "2"),
                            run.Field("GroomDOB", "d", "1980-02-03"), run.Field("BrideFatherName", "s", "BOB ROE"))
            ' The GroomProofType value "two" is not a number, so the application keeps 0 and the
            ' run logs it.
            run.AddDocument(502, IDOC & ".MA", "DOCUMENTDATA2", run.Field("System_ExternalId", "s", "ML-0502"), run.Field("GroomFirstName", "s", "AL"),
                            run.Field("BrideFirstName", "s", "EVE"), run.Field("BrideDivorceDate", "d", "2001-09-10"), run.Field("GroomProofType", "n", "two"))
            run.AddDocument(503, IDOC, "DOCUMENTDATA", run.Field("System_ExternalId", "s", "2012-000503"))

            run.Convert(run.Form.chkMarriage)

            ' Dates are stored as year-month-day, and any field the document lacks stays empty.
            Assert.Equal({"ML-0501|2012-06-01|JOHN|JANE|2|1980-02-03||BOB ROE", "ML-0502||AL|EVE|0||2001-09-10|"},
                         run.Rows("destination", "SELECT DocNumber, CeremonyDate, GroomFirstName, BrideFirstName, GroomProofType, GroomDOB, BrideDivorceDate, BrideFatherName FROM MarriageApplications ORDER BY MarriageApplicationID"))
            Assert.Contains("ML-0502> invalid GroomProofType: two", run.Log)
        End Using
    End Sub

    ''' <summary>
    ''' "copy" leaves both radio buttons unchecked: it overwrites the existing A2 and keeps the
    ''' sources. "skip" keeps the existing A2. "move" also leaves the existing A2 as it was, but
    ''' removes the source A1.
    ''' </summary>
    <Theory>
    <InlineData("copy", "new", True)>
    <InlineData("skip", "old", True)>
    <InlineData("move", "old", False)>
    Public Sub ImagesGoIntoAFolderPerDocument(ByVal mode As String, ByVal existingImage As String, ByVal sourceKept As Boolean)
        Using run As New ConversionRun
            Dim source As String = Path.Combine(run.Folder, "images")
            Dim images As String = Path.Combine(run.Folder, "resources", "Images")
            Directory.CreateDirectory(source)
            Directory.CreateDirectory(Path.Combine(images, "2"))
            File.WriteAllText(Path.Combine(source, "A1.tif"), "new")
            File.WriteAllText(Path.Combine(source, "A2.tif"), "new")
            File.WriteAllText(Path.Combine(images, "2", "A2.tif"), "old")
            ' resource_path names the root folder. Images go under its Images folder, in a
            ' subfolder named by DocID and a file named by AttachmentID.
            run.Execute("destination", "UPDATE Options SET OptionValue = ? WHERE OptionKey = 'resource_path'", Path.Combine(run.Folder, "resources"))
            ' The key table is built by hand so the images step runs without the documents step.
            ' Document 3 has no source file.
            run.Execute("destination", "CREATE TABLE ConversionKey ([DocID] int, [DocumentID] varchar(50), [AttachmentID] varchar(50))")
            run.Execute("destination", "INSERT INTO ConversionKey VALUES (1, '101', 'A1'), (2, '102', 'A2'), (3, '103', 'A3')")
            run.Form.txtSrcImages.Text = source
            run.Form.radCopySkip.Checked = mode = "skip"
            run.Form.radMove.Checked = mode = "move"

            run.Convert(run.Form.chkImages)

            Assert.Equal("new", File.ReadAllText(Path.Combine(images, "1", "A1.tif")))
            Assert.Equal(existingImage, File.ReadAllText(Path.Combine(images, "2", "A2.tif")))
            Assert.Equal(sourceKept, File.Exists(Path.Combine(source, "A1.tif")))
            ' A missing image is logged under its DocID and does not stop the other documents.
            Assert.Contains("3> image A3 not found", run.Log)
        End Using
    End Sub

End Class
