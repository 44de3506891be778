Imports System.Data.Sql
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports System.Deployment.Application

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts each matching source DOCUMENT row in DOCUMENTID order. Its data blob is decoded
    ''' through ReadDirtyDocument, then the parts picked by the form check boxes are written. With
    ''' chkDocs on, that means the Documents record plus its receipt, instrument link, event log
    ''' rows, receipt item, transactions and ConversionKey row. Parties, legals and assessor numbers
    ''' follow, each tied to the DocID found by document number. conSrc and conDest must already be
    ''' open and are left open.
    ''' </summary>
    Public Sub ConvertDocs(conSrc As OleDbConnection, conDest As OleDbConnection)
        Dim conSrcSql As New SqlConnection
        Dim srcCmd As New OleDb.OleDbCommand
        Dim srcSqlCmd As New SqlClient.SqlCommand
        Dim selDataCmd As New OleDb.OleDbCommand
        Dim desCmd As New OleDb.OleDbCommand
        Dim dtCreated As DateTime
        Dim creatorID As Int32
        Dim creator As String
        Dim dtModified As DateTime
        Dim modifierid As Int32
        Dim modifier As String
        Dim docID As Int32
        Dim attachID As String
        Dim imageID As String
        Dim reader As OleDbDataReader
        Dim instID As Int32
        Dim filename As String = String.Empty
        Dim startID As String = String.Empty
        Dim queryID As String = String.Empty
        Dim lastInstrID As Int32 = 0
        Dim instrName As String = String.Empty
        Dim consideration As Decimal = 0
        Dim qtyString As String = String.Empty
        Dim qty As String = String.Empty
        Dim coReceiptNum As String = String.Empty
        Dim receiptCounter As Integer = 0
        ' SQL_CLIENT is a template with [server] and [database] placeholders. Replacing them with
        ' the source server and database boxes gives the string for a second source connection
        ' through SqlClient, which is opened just below and closed at the end.
        Dim connString As String = Replace(Replace(SQL_CLIENT, "[server]", txtSrcServer.Text), "[database]", txtSrcDatabase.Text)
        Dim sqlcmd As String
        Dim bpNum As String
        Dim bpPage As String
        Dim bookPage As String
        Dim book As String
        Dim page As String
        Dim zip As String
        Dim state As String
        Dim city As String
        Dim str As String
        Dim remarks As String
        Dim remarksText As String
        Dim recState As String
        Dim recZipCode As String
        Dim recCity As String
        Dim tmpAddress As String
        Dim notes As String
        Dim legalNotes As String
        Dim receiptNum As String
        Dim fileNumber As String
        Dim address As String
        Dim recAddress As String
        Dim returnTitle As String
        Dim returnSnippet As String
        Dim returnDate As String
        Dim returnDate2 As String
        Dim recordDateTime As String
        Dim documentDate As String
        Dim scanDate As String
        Dim witnesses As String
        Dim date1 As String
        Dim pagecount As Integer
        Dim docnumformatted As String
        Dim dumpedDoc As DirtyDocument
        Dim defTitle As String
        Dim grantor As String
        Dim grantee As String

        ' srcCmd drives the outer document reader and selDataCmd fetches each blob, both on
        ' conSrc. desCmd does every write and lookup on conDest and is reused throughout, so its
        ' CommandText and Parameters are reset before each statement.
        srcCmd.Connection = conSrc
        conSrcSql.ConnectionString = connString
        conSrcSql.Open()
        srcSqlCmd.Connection = conSrcSql
        selDataCmd.Connection = conSrc
        desCmd.Connection = conDest

        'Create the conversionkey table if it does not exist. 
        '
        'This table serves as a cross-reference between the old document ID (uniqueidentifier) and the new docID (int) to be used with attachments
        If HasKeyTable() = False Then
            ' The table is created before any document is read. Each document converted with
            ' chkDocs on ends by inserting its DocID, source DOCUMENTID and image ID here, and
            ' ConvertAllImages later reads those rows.
            sqlcmd = "CREATE TABLE ConversionKey ([DocID] int, [DocumentID] varchar(50), [AttachmentID] varchar(50))"
            desCmd.CommandText = sqlcmd
            desCmd.ExecuteNonQuery()
            sqlcmd = "CREATE INDEX idxID ON ConversionKey (DocID, DocumentID)" 'Add an index for the DocID column to improve performance
            desCmd.CommandText = sqlcmd
            desCmd.ExecuteNonQuery()
        End If

        'Get the current DocPro installation path
        sqlcmd = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'" 'If printing a form over scanned images, use this path
        desCmd.CommandText = sqlcmd
        filename = desCmd.ExecuteScalar & "\Images\"

        ' Appending String.Empty keeps startID from being Nothing. The parameter is the only ? in
        ' the query, so OleDb's positional binding matches it. Because results are ordered by
        ' DOCUMENTID, a start ID resumes the run from that document onward.
        startID = txtStartID.Text + String.Empty
        If Not String.IsNullOrEmpty(startID) Then
            queryID = "AND DOCUMENTID >= ? "
            srcCmd.Parameters.AddWithValue("@StartID", startID)
        Else
            queryID = String.Empty
        End If

        'Get the number of most current documents to convert.
        qtyString = txtQty.Text + String.Empty
        ' ALL in any case, or *, clears the limit. Any other non-empty text must parse as an
        ' integer, or Integer.Parse throws before a row is read. For example, 250 gives qty " Top
        ' 250", placed right after SELECT.
        If UCase(qtyString) = "ALL" Or qtyString = "*" Then
            qtyString = String.Empty
        End If
        If Not String.IsNullOrEmpty(qtyString) Then
            qty = " Top " & Integer.Parse(qtyString).ToString()
        End If

        'Exclude legacy plat docs by using the title 'TN%'
        sqlcmd = "SELECT" & qty & " * FROM DOCUMENT WHERE DOCUMENTFORMAT LIKE 'application/idoc%' AND DOCUMENTTITLE NOT LIKE 'TN%' AND DOCUMENTFORMAT NOT LIKE '%MA' " & queryID & "ORDER BY DOCUMENTID" 'Query for the 'document-list' plat collection only

        ' With qty " Top 10" and a start ID, the statement reads SELECT Top 10 * FROM DOCUMENT
        ' WHERE ... AND DOCUMENTID >= ? ORDER BY DOCUMENTID. Formats ending in MA are left out
        ' here; ConvertMarriageApps reads exactly those.
        srcCmd.CommandText = sqlcmd

        reader = srcCmd.ExecuteReader

        Do While reader.Read

            ' The source DOCUMENTID is the key used to fetch the data blob, and it is also what
            ' ends up in the DocumentID column of ConversionKey.
            attachID = reader("DOCUMENTID") & String.Empty
            modifier = reader("MODIFIEDBY") & String.Empty
            ' Source user names are mapped to destination user IDs on every row, whether or not
            ' chkDocs is on.
            modifierid = GetUserID(conDest, modifier)
            creator = reader("CREATEDBY") & String.Empty
            creatorID = GetUserID(conDest, creator)

            ' Joining DateValue and TimeValue builds a date-time string that VB converts
            ' implicitly into the DateTime. A NULL CREATEDATE cannot be converted to the string
            ' DateValue takes, so it throws and ends the run.
            dtCreated = DateValue(reader("CREATEDATE")) & " " & TimeValue(reader("CREATEDATE"))
            dtModified = DateValue(reader("MODIFICATIONDATE")) & " " & TimeValue(reader("MODIFICATIONDATE"))

            ClearVariables()

            ' Everything after this point reads from the cleaned DirtyDocument rather than the
            ' reader row. ReadDirtyDocument clears and refills selDataCmd's parameters on every
            ' call.
            dumpedDoc = ReadDirtyDocument(selDataCmd, attachID)

            book = String.Empty
            page = String.Empty

            ' Book wins over BookPage when both are set. The value holds book and page separated
            ' by Chr(254). For 123, then Chr(254), then 45, the text after the last separator
            ' gives page 45 and the text before it gives book 123. A value with no separator
            ' leaves both book and page empty.
            If Not String.IsNullOrEmpty(dumpedDoc.Book) Or Not String.IsNullOrEmpty(dumpedDoc.BookPage) Then
                bookPage = String.Empty

                If Not String.IsNullOrEmpty(dumpedDoc.Book) Then
                    bookPage = dumpedDoc.Book

                Else
                    bookPage = dumpedDoc.BookPage
                End If

                If bookPage.Contains(Chr(254)) Then

                    'If the first or last character is not the magic char
                    If bookPage.StartsWith(Chr(254)) = False Or bookPage.EndsWith(Chr(254)) = False Then
                        page = bookPage.Substring(bookPage.LastIndexOf(Chr(254)) + 1, bookPage.Length - (bookPage.LastIndexOf(Chr(254)) + 1))
                        book = bookPage.Substring(0, bookPage.LastIndexOf(Chr(254)))

                    Else
                        ' When the separator is both the first and the last character, the value
                        ' is treated as a bare book: every separator is removed and page stays
                        ' empty.
                        page = String.Empty
                        book = bookPage.Replace(Chr(254), String.Empty)

                    End If

                End If

            End If

            If Not String.IsNullOrEmpty(mRelatedBookPage) Then

                ' The related book/page is split by the same last-separator rule into bpNum and
                ' bpPage. When it has no separator, neither variable is assigned on this row.
                If mRelatedBookPage.Contains(Chr(254)) Then
                    bpPage = mRelatedBookPage.Substring(mRelatedBookPage.LastIndexOf(Chr(254)) + 1, mRelatedBookPage.Length - (mRelatedBookPage.LastIndexOf(Chr(254)) + 1))
                    bpNum = mRelatedBookPage.Substring(0, mRelatedBookPage.LastIndexOf(Chr(254)))
                End If

            End If

            ' ExternalId is the document number used everywhere below: in every log line, as the
            ' DocNumber parameter, and as the key GetDocID uses to find the new record's ID.
            docnumformatted = dumpedDoc.ExternalId

            recordDateTime = dumpedDoc.RecordDateTime

            ' A missing record date becomes 1/1/1900, so the quoted RecordDateTime in the insert
            ' is never empty. A parsed date outside 1/1/1800 to 12/31/2100 is replaced the same
            ' way, without a log line.
            If recordDateTime Is Nothing Then
                recordDateTime = DateValue("1/1/1900")

                If chkDocs.Checked = True Then
                    WriteLogEntry(docnumformatted & "> Invalid record date. Defaulted to 1/1/1900.")
                End If
            Else
                recordDateTime = DateValue(dumpedDoc.RecordDateTime) & " " & TimeValue(dumpedDoc.RecordDateTime)

                If IsDate(recordDateTime) Then
                    If CDate(recordDateTime) < DateValue("1/1/1800") Or CDate(recordDateTime) > DateValue("12/31/2100") Then
                        recordDateTime = DateValue("1/1/1900")
                    End If

                Else

                    If chkDocs.Checked = True Then
                        WriteLogEntry(docnumformatted & "> Invalid record date. Defaulting to 1/1/1900.")
                    End If

                End If
            End If

            ' The document date keeps only its date part. Missing, unparsable or out-of-range
            ' values become an empty string, which the insert writes as NULL rather than as a
            ' default date.
            documentDate = dumpedDoc.DocDate
            If documentDate Is Nothing Then
                documentDate = ""
            Else
                documentDate = DateValue(dumpedDoc.DocDate)

                If IsDate(documentDate) Then
                    If IsDate(documentDate) = True Then
                        If CDate(documentDate) < DateValue("1/1/1800") Or CDate(documentDate) > DateValue("12/31/2100") Then
                            documentDate = ""
                        End If
                    End If

                Else
                    documentDate = ""

                End If

            End If

            'Scan DateTime
            scanDate = dumpedDoc.ScanDate

            ' Only a parsable scan date is normalised to date plus time. Any other non-empty text
            ' is kept as it is and still triggers the Scanned event below.
            If IsDate(scanDate) Then
                scanDate = DateValue(dumpedDoc.ScanDate) & " " & TimeValue(dumpedDoc.ScanDate)
            End If

            'Returned Date
            returnDate = dumpedDoc.ReturnDate
            returnDate2 = dumpedDoc.ReturnDate

            If returnDate Is Nothing Then
                returnDate = String.Empty
                returnDate2 = String.Empty

            Else
                ' Two forms are kept. returnDate, with its time of day, feeds the Returned event;
                ' returnDate2 is midnight of the same day and fills DateReturned. Both are cleared
                ' together when the value is unparsable or outside 1800 to 2100.
                returnDate = DateValue(dumpedDoc.ReturnDate) & " " & TimeValue(dumpedDoc.ReturnDate)
                returnDate2 = DateValue(dumpedDoc.ReturnDate) & " 12:00:00 AM"

                If IsDate(returnDate) Then
                    If CDate(returnDate) < DateValue("1/1/1800") Or CDate(returnDate) > DateValue("12/31/2100") Then
                        returnDate = String.Empty
                        returnDate2 = String.Empty
                    End If
                Else
                    returnDate = String.Empty
                    returnDate2 = String.Empty

                End If
            End If


            witnesses = Now.ToShortDateString()
            date1 = Now.ToShortDateString()

            pagecount = dumpedDoc.Pages

            Dim documents As New List(Of Document)

            ' Each return line prefers the Return field and falls back to the matching ReturnAdd
            ' field. IIf evaluates both arguments, so both are read either way, and its Object
            ' result is converted to String implicitly.
            returnTitle = IIf(String.IsNullOrEmpty(dumpedDoc.Return1), dumpedDoc.ReturnAdd1 & String.Empty, dumpedDoc.Return1)

            returnSnippet = IIf(String.IsNullOrEmpty(dumpedDoc.Return2), dumpedDoc.ReturnAdd2 & String.Empty, dumpedDoc.Return2)

            address = IIf(String.IsNullOrEmpty(dumpedDoc.Return3), dumpedDoc.ReturnAdd3 & String.Empty, dumpedDoc.Return3)
            ' The fourth line, recAddress, is the one first expected to hold city, state and zip.
            ' address is the third line and may take over that role below.
            recAddress = IIf(String.IsNullOrEmpty(dumpedDoc.Return4), dumpedDoc.ReturnAdd4 & String.Empty, dumpedDoc.Return4)

            zip = String.Empty
            state = String.Empty
            city = String.Empty
            remarks = String.Empty
            recZipCode = String.Empty
            recState = String.Empty
            recCity = String.Empty
            remarksText = String.Empty

            notes = dumpedDoc.Notes + String.Empty
            legalNotes = dumpedDoc.LegalNotes + String.Empty

            ' Legal notes are appended to the general notes on a new line, or stand alone when
            ' there are no general notes, so the single Notes column carries both.
            If Not String.IsNullOrEmpty(legalNotes) Then

                If Not String.IsNullOrEmpty(notes) Then
                    notes = notes & Environment.NewLine
                    notes = notes & legalNotes

                Else
                    notes = notes & legalNotes

                End If
            End If

            receiptNum = dumpedDoc.ReceiptNumber + String.Empty
            str = String.Empty

            ' First pass: recAddress is parsed from the right. The last space-separated word is
            ' tried as a zip and removed, the new last word is tried as a state and removed, and
            ' what remains is the city. For SPRINGFIELD, IL 62704 this gives zip 62704, a state
            ' lookup on IL, and city SPRINGFIELD once the trailing comma is stripped.
            If Not String.IsNullOrEmpty(recAddress) Then
                remarksText = recAddress
                remarks = remarksText
                ' recZipCode is everything after the last space; with no space, LastIndexOf gives
                ' -1 and the whole text is taken. A 5-character number is a zip. A longer word
                ' containing a hyphen whose last four characters are numeric, such as 62704-1234,
                ' is kept whole. Anything else leaves zip empty.
                recZipCode = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))

                'Check if the last word is actually a zip code
                If recZipCode.Length = 5 And IsNumeric(recZipCode) Then
                    zip = Trim(recZipCode)

                ElseIf recZipCode.Length > 5 And recZipCode.Contains("-") = True And IsNumeric(Strings.Right(recZipCode, 4)) Then
                    'This is a zip+4 or AAA-22323
                    zip = Trim(recZipCode)

                Else
                    zip = String.Empty

                End If

                'Validate the zipcode
                If zip.Length > 10 Then
                    If chkDocs.Checked Then
                        WriteLogEntry(docnumformatted & "> invalid zip code: " & zip)
                        zip = String.Empty
                    End If
                End If

                'Remove the zipcode from the remark
                If Not String.IsNullOrEmpty(remarks) Then
                    ' Removing zip.Length characters from the end strips the zip just found. When
                    ' zip is empty, the text is only trimmed, so a non-zip last word stays in
                    ' place for the state step.
                    tmpAddress = remarks.Substring(0, remarks.Length - zip.Length)
                    remarks = Trim(tmpAddress)
                End If

                'Get the state from the end of the remark
                If remarks.Length >= 2 Then
                    ' The state word is taken the same way. Two letters go to the abbreviation
                    ' lookup and longer words to the name lookup, and the result is trimmed and
                    ' upper-cased.
                    recState = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))
                End If

                'Check if the state is abbreviated
                If recState.Length = 2 Then
                    state = GetStateFromAbbreviation(conDest, recState)
                ElseIf recState.Length > 2 Then
                    state = GetStateFromName(conDest, recState)
                End If

                'Validate the state
                If Not String.IsNullOrEmpty(state) Then
                    state = Trim(state).ToUpper
                Else
                    state = String.Empty
                End If

                If state.Length > 2 Then
                    If chkDocs.Checked Then
                        WriteLogEntry(docnumformatted & "> invalid state: " & state)
                        state = String.Empty
                    End If
                End If

                'Remove the state from the remark
                If Not String.IsNullOrEmpty(remarks) Then
                    ' The state word is removed by its raw length whether or not either lookup
                    ' matched, so an unrecognised last word is also dropped from the city.
                    tmpAddress = remarks.Substring(0, remarks.Length - recState.Length)
                    remarks = Trim(tmpAddress)
                End If

                If Not String.IsNullOrEmpty(remarks) Then
                    city = Trim(remarks)
                End If

                ' A trailing comma, as in SPRINGFIELD, IL, is stripped, and the city is then cut
                ' to 50 characters.
                If city.EndsWith(",") Then
                    city = city.Substring(0, city.Length - 1)

                End If

                If city.Length > 50 Then
                    If chkDocs.Checked = True Then
                        WriteLogEntry(docnumformatted & "> truncating city" & city)
                    End If

                    city = city.Substring(0, 50)

                End If

                'If the state and zip are still missing, the the string may not have been in the right order. Typically 'city, state zip)
                'check for a city, state zip pattern
                '
                If String.IsNullOrEmpty(state) And String.IsNullOrEmpty(zip) Then

                    'Move address 2 data into the third line
                    remarksText = address
                    ' Neither state nor zip was found, so the third line is parsed instead and the
                    ' fourth line moves into address. For a third line of SPRINGFIELD IL 62704 and
                    ' a fourth of SUITE 5, address becomes SUITE 5 and the city, state and zip
                    ' come from the third line.
                    address = recAddress

                    'Setup for the second pass
                    remarks = remarksText
                    ' recState is reset because the removal step cuts recState.Length characters.
                    ' A short second-pass text would otherwise be cut by the length of the first
                    ' pass's state word.
                    recState = String.Empty
                    recZipCode = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))

                    'Check if the last word is actually a zip code
                    If recZipCode.Length = 5 And IsNumeric(recZipCode) Then
                        zip = Trim(recZipCode)

                    ElseIf recZipCode.Length > 5 And recZipCode.Contains("-") = True And IsNumeric(Strings.Right(recZipCode, 4)) Then
                        'This is a zip+4 or AAA-22323
                        zip = Trim(recZipCode)

                    Else
                        zip = String.Empty

                    End If

                    'Validate the zipcode
                    If zip.Length > 10 Then
                        If chkDocs.Checked Then
                            WriteLogEntry(docnumformatted & "> invalid zip code: " & zip)
                            zip = String.Empty
                        End If
                    End If

                    'Remove the zipcode from the remark
                    If Not String.IsNullOrEmpty(remarks) Then
                        tmpAddress = remarks.Substring(0, remarks.Length - zip.Length)
                        remarks = Trim(tmpAddress)
                    End If

                    'Get the state from the end of the remark
                    If remarks.Length >= 2 Then
                        recState = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))
                    End If

                    'Check if the state is abbreviated
                    If recState.Length = 2 Then
                        state = GetStateFromAbbreviation(conDest, recState)
                    ElseIf recState.Length > 2 Then
                        state = GetStateFromName(conDest, recState)
                    End If

                    'Validate the state
                    If Not String.IsNullOrEmpty(state) Then
                        state = Trim(state).ToUpper
                    Else
                        state = String.Empty
                    End If

                    If state.Length > 2 Then
                        If chkDocs.Checked Then
                            WriteLogEntry(docnumformatted & "> invalid state: " & state)
                            state = String.Empty
                        End If
                    End If

                    'Remove the state from the remark
                    If Not String.IsNullOrEmpty(remarks) Then
                        tmpAddress = remarks.Substring(0, remarks.Length - recState.Length)
                        remarks = Trim(tmpAddress)
                    End If

                    If Not String.IsNullOrEmpty(remarks) Then
                        city = Trim(remarks)
                    End If

                    If city.EndsWith(",") Then
                        city = city.Substring(0, city.Length - 1)
                    End If

                    If city.Length > 50 Then
                        If chkDocs.Checked = True Then
                            WriteLogEntry(docnumformatted & "> truncating city" & city)
                        End If

                        city = city.Substring(0, 50)

                    End If

                End If

            Else
                'Parse the return address 2 line to retrieve the city, state and zip

                'Move address 2 data into the third line
                remarksText = address
                ' With no fourth line, the third line is taken as the city, state and zip line,
                ' and address takes the empty fourth line in its place.
                address = recAddress

                'Setup for the second pass
                remarks = remarksText
                recZipCode = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))

                'Check if the last word is actually a zip code
                If recZipCode.Length = 5 And IsNumeric(recZipCode) Then
                    zip = Trim(recZipCode)

                ElseIf recZipCode.Length > 5 And recZipCode.Contains("-") = True And IsNumeric(Strings.Right(recZipCode, 4)) Then
                    'This is a zip+4 or AAA-22323
                    zip = Trim(recZipCode)

                Else
                    zip = String.Empty

                End If

                'Validate the zipcode
                If zip.Length > 10 Then
                    If chkDocs.Checked Then
                        WriteLogEntry(docnumformatted & "> invalid zip code: " & zip)
                        zip = String.Empty
                    End If
                End If

                'Remove the zipcode from the remark
                If Not String.IsNullOrEmpty(remarks) Then
                    tmpAddress = remarks.Substring(0, remarks.Length - zip.Length)
                    remarks = Trim(tmpAddress)
                End If

                'Get the state from the end of the remark
                If remarks.Length >= 2 Then
                    recState = Strings.Right(remarks, remarks.Length - (remarks.LastIndexOf(" ") + 1))
                End If

                'Check if the state is abbreviated
                If recState.Length = 2 Then
                    state = GetStateFromAbbreviation(conDest, recState)
                ElseIf recState.Length > 2 Then
                    state = GetStateFromName(conDest, recState)
                End If

                'Validate the state
                If Not String.IsNullOrEmpty(state) Then
                    state = Trim(state).ToUpper
                Else
                    state = String.Empty
                End If

                If state.Length > 2 Then
                    If chkDocs.Checked Then
                        WriteLogEntry(docnumformatted & "> invalid state: " & state)
                        state = String.Empty
                    End If
                End If

                'Remove the state from the remark
                If Not String.IsNullOrEmpty(remarks) Then
                    tmpAddress = remarks.Substring(0, remarks.Length - recState.Length)
                    remarks = Trim(tmpAddress)
                End If

                If Not String.IsNullOrEmpty(remarks) Then
                    city = Trim(remarks)
                End If

                If city.EndsWith(",") Then
                    city = city.Substring(0, city.Length - 1)
                End If

                If city.Length > 50 Then
                    If chkDocs.Checked = True Then
                        WriteLogEntry(docnumformatted & "> truncating city" & city)
                    End If

                    city = city.Substring(0, 50)

                End If

            End If

            'Enforce field lengths
            '
            'Return name
            If returnTitle.Length > 50 Then
                ' The log line records the full value before it is cut to 50 characters. The same
                ' holds for the two address lines below.
                If chkDocs.Checked = True Then
                    WriteLogEntry(docnumformatted & "> truncating return to: " & returnTitle)
                End If

                returnTitle = returnTitle.Substring(0, 50)

            End If

            'Return address 1
            If returnSnippet.Length > 50 Then
                If chkDocs.Checked = True Then
                    WriteLogEntry(docnumformatted & "> truncating return address 1: " & returnSnippet)
                End If

                returnSnippet = returnSnippet.Substring(0, 50)

            End If

            'Return address 2
            If address.Length > 50 Then
                If chkDocs.Checked = True Then
                    WriteLogEntry(docnumformatted & "> truncating return address 2: " & address)
                End If

                address = address.Substring(0, 50)

            End If

            'ML / File Number
            fileNumber = dumpedDoc.ML + String.Empty
            ' ML supplies the FileNumber column. Appending String.Empty turns Nothing into an
            ' empty string so Length can be read.
            If fileNumber.Length > 20 Then
                If chkDocs.Checked = True Then
                    WriteLogEntry(docnumformatted & "> truncating File Number " & fileNumber)
                    fileNumber = fileNumber.Substring(0, 20)
                End If
            End If

            legalNotes = dumpedDoc.LegalNotes + String.Empty
            ' Any ErrorLog text on the cleaned document is logged whatever check boxes are set.
            If Not String.IsNullOrEmpty(dumpedDoc.ErrorLog) Then
                WriteLogEntry(docnumformatted & "> " & dumpedDoc.ErrorLog)
            End If

            receiptNum = dumpedDoc.ReceiptNumber + String.Empty

            Dim documentFee As Decimal = 0
            Dim TotalFees As Decimal = dumpedDoc.TotalFees

            ' A zero TotalFees is treated as not recorded and rebuilt from the four fee parts; for
            ' 10 + 15 + 2 + 0 the total is 27. A non-zero total is used as it is, and either way
            ' it goes to GetReceipt.
            If TotalFees = 0 Then
                TotalFees = dumpedDoc.RecFee + dumpedDoc.RecordingFee + dumpedDoc.SurchargeFee + dumpedDoc.DocumentaryFee
            End If

            If chkDocs.Checked = True Then
                UpdateStatus("Converting document " & docnumformatted, False)

                Dim rec As New Receipt
                Dim receiptId As Integer

                'Populate the Receipt collection
                receiptCounter += 1
                ' receiptCounter is local to this call and counts only documents converted with
                ' chkDocs on. The seventh such document gets CO000007, and each new call starts
                ' again at CO000001.
                coReceiptNum = "CO" & receiptCounter.ToString.PadLeft(6, "0"c)
                Dim receipts As New List(Of Receipt)

                ' GetReceipt receives the source receipt number, the generated CO number, the
                ' return name, the record date and the total. When it returns a receipt, that
                ' receipt's Amount becomes the document fee; Val turns a non-numeric amount into
                ' 0.
                rec = GetReceipt(conSrc, conDest, receiptNum, coReceiptNum, returnTitle, recordDateTime, TotalFees)

                If rec Is Nothing = False Then
                    documentFee = Val(rec.Amount & String.Empty)
                    receipts.Add(rec)
                    DataController.Receipt.StoreReceipts(receipts)
                End If

                'Retrieve the ID of this new receipt assuming that it exists
                receiptId = GetReceiptID(conDest, coReceiptNum)

                'Create the sql based on the numeric fields, which will likely be a lookup or requires transformation
                sqlcmd = "INSERT INTO Documents ([DocNumber], [DepartmentID], [Pages], [DocumentDate], [RecordDateTime], [CustomerID], [Notes], [Consideration], [UCCDesc], [ReturnTo], [ReturnAdd1], [ReturnAdd2], [ReturnCity], [ReturnState], [ReturnZip], [DateReturned], [FileNumber], [CreateDateTime], [CreatorID], [LastModDateTime], [LastModID], [PrintReturnLabel], [eRecorded], [ReceiptID]) VALUES (?, " & 1 & ", " & pagecount & ", " & IIf(documentDate.ToString = "", "NULL", "'" & documentDate & "'") & ", '" & recordDateTime & "', " & 0 & ", '" & SqlSafe(notes) & "', " & IIf(consideration > 0, consideration, "NULL") & ", '', '" & SqlSafe(returnTitle) & "', " & IIf(SqlSafe(returnSnippet) = "", "NULL", "'" & SqlSafe(returnSnippet) & "'") & ", " & IIf(SqlSafe(address) = "", "NULL", "'" & SqlSafe(address) & "'") & ", " & IIf(SqlSafe(city) = "", "NULL", "'" & SqlSafe(city) & "'") & ", " & IIf(SqlSafe(state) = "", "NULL", "'" & SqlSafe(state) & "'") & ", " & IIf(SqlSafe(zip) = "", "NULL", "'" & SqlSafe(zip) & "'") & ", " & IIf(returnDate2.ToString = "", "NULL", "'" & returnDate2 & "'") & ", '" & SqlSafe(fileNumber) & "', '" & dtCreated & "', " & creatorID & ", '" & dtModified & "', " & 1 & ", " & 1 & ", " & 0 & ", " & receiptId & ")"
                ' Only DocNumber is bound as a parameter. Every other value is concatenated in,
                ' with text passed through SqlSafe and empty optional fields written as the
                ' literal NULL. consideration is never raised above 0 in this method, so
                ' Consideration is always NULL. The column list and the VALUES list must stay in
                ' step by position.
                desCmd.CommandText = sqlcmd
                desCmd.Parameters.Clear()
                ' Clear runs first so that no value left over from an earlier statement on desCmd
                ' binds to this ?.
                desCmd.Parameters.AddWithValue("@DocNumber", docnumformatted & String.Empty)

                Try
                    desCmd.ExecuteNonQuery()

                Catch exs As Exception
                    WriteLogEntry(docnumformatted & "> could not write doc record. Exception: " & exs.Message)
                    ' Nothing else of this document is written without its record.
                    Continue Do

                End Try

                ' Parameters are cleared right after, because the next desCmd statements either
                ' have no ? or add their own.
                desCmd.Parameters.Clear()

                ' The document type is looked up as an instrument code first, then as a name. Only
                ' when both return 0 is a new instrument stored, after which its ID is looked up
                ' again by its 50-character name.
                instID = GetInstrumentID(conDest, dumpedDoc.DocumentType)

                If instID = 0 Then
                    instID = GetInstrumentIDFromName(conDest, dumpedDoc.DocumentType)

                    If instID = 0 Then
                        'The instrument does not exist, so add it
                        lastInstrID += 1

                        ' The new code is the first six characters, upper-cased, plus a counter
                        ' local to this call. WARRANTY DEED as the third new type gives WARRAN3,
                        ' while a short type such as Lien keeps its typed case and gives Lien3.
                        If dumpedDoc.DocumentType.Length >= 6 Then
                            'Add the code to the last entry
                            instrName = dumpedDoc.DocumentType.Substring(0, 6).ToUpper + lastInstrID.ToString
                        Else
                            instrName = dumpedDoc.DocumentType + lastInstrID.ToString
                        End If

                        defTitle = dumpedDoc.DocumentType

                        If defTitle.Length > 50 Then
                            defTitle = defTitle.Substring(0, 50)
                        End If

                        Dim instr As New List(Of Instrument)

                        instr.Add(New Instrument With
                                  {
                                      .Code = instrName,
                                      .Name = defTitle
                                  })

                        DataController.Instruments.StoreInstruments(instr)

                        instID = GetInstrumentIDFromName(conDest, defTitle)

                    End If
                End If

                ' The ID comes from a lookup by document number rather than from the insert
                ' itself. The docID > 0 check below decides whether the receipt item and
                ' transactions are written.
                docID = GetDocID(conDest, docnumformatted)

                Dim docInstrument As New List(Of DocumentInstrument)

                docInstrument.Add(New DocumentInstrument With
                                  {
                                      .DocumentId = docID,
                                      .InstrumentId = instID,
                                      .Book = book,
                                      .Page = page
                                  })

                ' Book and page from the separator split are stored on the document-instrument
                ' link, not on the document row.
                DataController.DocumentInstruments.StoreDocumentInstruments(docInstrument)


                'Log entries

                'Log the document 'converted' event
                sqlcmd = "INSERT INTO EventLog ([Title], [UserID], [EventDateTime], [Details], [ItemType], [ItemID], [Workstation]) VALUES ('Document Converted', " & 1 & ", '" & Now.ToLongTimeString & " " & Now.ToShortDateString & "', 'Document was converted into Document Pro.', " & 2 & ", " & docID & ", '" & GetMachineName() & "')"
                ' Each event insert has its own Try, so one failed event does not stop the others
                ' or the rest of the document. The Converted event is stamped with the current
                ' time and user ID 1; the Created event below uses the record date and the
                ' creator's ID.
                desCmd.CommandText = sqlcmd

                Try
                    desCmd.ExecuteNonQuery()

                Catch exs As Exception
                    If chkDocs.Checked = True Then
                        WriteLogEntry(docnumformatted & "> exception occurred attempting to write Document converted record.")
                    End If

                End Try

                'Log the document 'created' event
                sqlcmd = "INSERT INTO EventLog ([Title], [UserID], [EventDateTime], [Details], [ItemType], [ItemID], [WorkflowTaskID]) VALUES ('Created', " & creatorID & ", '" & recordDateTime & "', 'Document created.', " & 2 & ", " & docID & ", " & 1 & ")"
                desCmd.CommandText = sqlcmd

                Try
                    desCmd.ExecuteNonQuery()

                Catch exs As Exception
                    If chkDocs.Checked = True Then
                        WriteLogEntry(docnumformatted & "> exception occurred attempting to write Document created record.")
                    End If

                End Try

                'Log the document 'scanned' event

                If Not String.IsNullOrEmpty(scanDate) Then
                    ' The Scanned event is written only when some scan date text exists, parsed or
                    ' not.
                    sqlcmd = "INSERT INTO EventLog ([Title], [UserID], [EventDateTime], [Details], [ItemType], [ItemID], [WorkflowTaskID]) VALUES ('Scanned', " & 1 & ", '" & scanDate & "', 'Images processed through batch scanning.', " & 2 & ", " & docID & ", " & 2 & ")"
                    desCmd.CommandText = sqlcmd

                    Try
                        desCmd.ExecuteNonQuery()

                    Catch exs As Exception
                        If chkDocs.Checked = True Then
                            WriteLogEntry(docnumformatted & "> exception occurred attempting to write Document scanned record.")
                        End If

                    End Try
                End If

                'Log the document 'modified' event

                If Not String.IsNullOrEmpty(modifier) Then
                    ' The Modified event is written only when the source row names a modifier. Its
                    ' Details text is bound through the ? parameter, which is cleared again
                    ' afterwards so it does not carry into the next statement.
                    sqlcmd = "INSERT INTO EventLog ([Title], [UserID], [EventDateTime], [Details], [ItemType], [ItemID], [WorkflowTaskID]) VALUES ('Modified', " & modifierid & ", '" & dtModified & "', ?, " & 2 & ", " & docID & ", " & 0 & ")"
                    desCmd.CommandText = sqlcmd
                    desCmd.Parameters.Clear()
                    desCmd.Parameters.AddWithValue("@Details", "Document " & docnumformatted & " was modified by user.")

                    Try
                        desCmd.ExecuteNonQuery()

                    Catch exs As Exception
                        If chkDocs.Checked = True Then
                            WriteLogEntry(docnumformatted & "> exception occurred attempting to write Document modified record.")
                        End If

                    End Try

                    desCmd.Parameters.Clear()
                End If

                'Log the document 'returned' event
                If Not String.IsNullOrEmpty(returnDate) Then
                    ' The Returned event uses returnDate, which keeps the time of day, and repeats
                    ' it in the Details text.
                    sqlcmd = "INSERT INTO EventLog ([Title], [UserID], [EventDateTime], [Details], [ItemType], [ItemID], [WorkflowTaskID]) VALUES ('Returned', " & 1 & ", '" & returnDate & "', 'Return date set to " & returnDate & ".', " & 2 & ", " & docID & ", " & 5 & ")"
                    desCmd.CommandText = sqlcmd

                    Try
                        desCmd.ExecuteNonQuery()

                    Catch exs As Exception
                        If chkDocs.Checked = True Then
                            WriteLogEntry(docnumformatted & "> exception occurred attempting to write Document created record.")
                        End If

                    End Try
                End If

                If docID > 0 Then

                    Dim recitem As New List(Of ReceiptItem)

                    ' The receipt item carries the same fee as the receipt, tied to the receipt,
                    ' document and instrument IDs found above.
                    Dim item As New ReceiptItem With
                        {
                           .ReceiptID = receiptId,
                           .DocID = docID,
                           .InstrumentID = instID,
                           .ChargeTotal = documentFee
                        }

                    recitem.Add(item)
                    DataController.ReceiptItem.StoreReceiptItems(recitem)

                    Dim receiptItemId As Integer

                    'Get the ReceiptItem ID in the DB
                    receiptItemId = GetReceiptItemId(conDest, receiptId)
                    ' GetReceiptItemId finds the item by receipt ID, which the item stored just
                    ' above carries.
                    Dim transaction As New List(Of Transaction)
                    Dim charge As New Transaction With
                        {
                            .ReceiptID = receiptId,
                            .ReceiptItemID = receiptItemId,
                            .DocID = docID,
                            .Amount = documentFee * -1,
                            .PaymentType = "Charge"
                        }
                    transaction.Add(charge)

                    ' The charge and the cash payment carry the same fee with opposite signs: a
                    ' fee of 25 is written as -25 Charge and 25 Cash, so the two net to zero.
                    Dim cash As New Transaction With
                        {
                            .ReceiptID = receiptId,
                            .ReceiptItemID = receiptItemId,
                            .DocID = docID,
                            .Amount = documentFee,
                            .PaymentType = "Cash"
                        }
                    transaction.Add(cash)

                    DataController.Transaction.StoreTransactions(transaction)

                Else
                    WriteLogEntry(docnumformatted & "> no document found. Skipping ReceiptItem and Transaction records.")

                End If

                'Track the AttachmentID for the possibility of multiple attachments mapped to a single docid
                'if necessary.
                imageID = dumpedDoc.Image

                'Add each attachID to a conversion key table for reference
                sqlcmd = "INSERT INTO ConversionKey ([DocID], [DocumentID], [AttachmentID]) VALUES (" & docID & ", ?, ?)"
                ' DocID is concatenated in, and the two source IDs are bound in the order of the
                ' two ? marks. This insert has no Try, so an exception here propagates out of
                ' ConvertDocs and skips the cleanup at the end.
                desCmd.CommandText = sqlcmd
                desCmd.Parameters.Clear()
                desCmd.Parameters.AddWithValue("@DocumentID", attachID & String.Empty)
                desCmd.Parameters.AddWithValue("@AttachmentID", imageID & String.Empty)
                desCmd.ExecuteNonQuery()
                desCmd.Parameters.Clear()

            End If 'chkDocs.Checked = True

            'Get the doc ID of the newly written/saved doc
            docID = GetDocID(conDest, docnumformatted)

            If chkParties.Checked = True Then

                ' When chkDocs is on, its own status line already names the document, so these
                ' messages appear only when documents are not being converted.
                If chkDocs.Checked = False Then
                    UpdateStatus("Converting parties for doc " & docnumformatted, False)
                End If

                'Convert Party Name, Party Type
                Dim grantors As List(Of Party)

                grantors = New List(Of Party)

                ' Grantors, and grantees below, are copied into new Party objects carrying the
                ' destination DocID. Names over 70 characters are cut and logged, while type and
                ' sort order pass through unchanged.
                For Each objParty As Party In dumpedDoc.Grantors
                    grantor = objParty.PartyName

                    'Validate grantor name
                    If grantor.Length > 70 Then

                        WriteLogEntry(docnumformatted & "> truncating grantor name " & grantor)
                        grantor = grantor.Substring(0, 70)
                    End If

                    grantors.Add(New Party With
                                 {
                                     .DocumentID = docID,
                                     .PartyName = grantor,
                                     .PartyType = objParty.PartyType,
                                     .SortOrder = objParty.SortOrder
                                 })

                Next

                ' Grantors are stored before grantees, each list in a single call.
                DataController.Parties.StoreParties(grantors)

                Dim grantees As List(Of Party)

                grantees = New List(Of Party)

                For Each objParty As Party In dumpedDoc.Grantees
                    grantee = objParty.PartyName

                    'Validate grantee name
                    If grantee.Length > 70 Then

                        WriteLogEntry(docnumformatted & "> truncating grantee name " & grantee)
                        grantee = grantee.Substring(0, 70)
                    End If

                    grantees.Add(New Party With
                                 {
                                     .DocumentID = docID,
                                     .PartyName = grantee,
                                     .PartyType = objParty.PartyType,
                                     .SortOrder = objParty.SortOrder
                                 })

                Next

                DataController.Parties.StoreParties(grantees)

            End If 'PARTIES1

            If chkLegals.Checked = True Then

                If chkDocs.Checked = False Then
                    UpdateStatus("Converting legals for doc " & docnumformatted, False)
                End If

                'Convert Description
                Dim legals As List(Of Legal)

                legals = New List(Of Legal)

                ' Each legal is checked and trimmed in place on the cleaned document's object,
                ' then copied into a new Legal carrying the destination DocID. Sec, Block, Lot and
                ' Legal are read with no Nothing check, so each must hold a string or the call
                ' throws.
                For Each objLegal As Legal In dumpedDoc.Legal
                    'Check if all of the 3 legal fields are garbled, i.e. legal = AC3BRIDGE, etc
                    If objLegal.Sec.EndsWith("N") Or objLegal.Sec.EndsWith("W") Or objLegal.Sec.EndsWith("S") Or objLegal.Sec.EndsWith("E") Or objLegal.Sec.Length > 2 Then
                        ' A section ending in N, W, S or E, or longer than two characters, such as
                        ' 12N or 123, marks the township, range and section as unreliable. All
                        ' three are blanked and the originals are logged.
                        WriteLogEntry(docnumformatted & "> invalid TRS data: Twp = " & objLegal.Twp & "; Rge = " & objLegal.Rge & "; Sec = " & objLegal.Sec)
                        objLegal.Sec = String.Empty
                        objLegal.Twp = String.Empty
                        objLegal.Rge = String.Empty

                    End If

                    ' Block, lot and legal text are cut to 3, 10 and 80 characters, and each cut
                    ' is logged with the full value.
                    If objLegal.Block.Length > 3 Then
                        WriteLogEntry(docnumformatted & "> truncating Block " & objLegal.Block)
                        objLegal.Block = objLegal.Block.Substring(0, 3)
                    End If

                    If objLegal.Lot.Length > 10 Then
                        WriteLogEntry(docnumformatted & "> truncating Lot " & objLegal.Lot)
                        objLegal.Lot = objLegal.Lot.Substring(0, 10)
                    End If

                    If objLegal.Legal.Length > 80 Then
                        WriteLogEntry(docnumformatted & "> truncating Legal " & objLegal.Legal)
                        objLegal.Legal = objLegal.Legal.Substring(0, 80)
                    End If

                    legals.Add(New Legal With
                                 {
                                     .DocID = docID,
                                     .Legal = objLegal.Legal,
                                     .Lot = objLegal.Lot,
                                     .Block = objLegal.Block,
                                     .LegalSort = objLegal.LegalSort,
                                     .Twp = objLegal.Twp,
                                     .Rge = objLegal.Rge,
                                     .Sec = objLegal.Sec,
                                     .SubdivisionID = objLegal.SubdivisionID,
                                     .Notes = objLegal.Notes
                                 })
                Next

                DataController.Legals.StoreLegals(legals)

            End If 'LEGALS1

            If chkAssessorNumbers.Checked = True Then

                If chkDocs.Checked = False Then
                    UpdateStatus("Converting assessor numbers for doc " & docnumformatted, False)
                End If

                Dim assessorno As List(Of AssessorNumber)
                Dim assessor As String

                assessorno = New List(Of AssessorNumber)

                ' Parcel numbers are copied with the destination DocID, and each one longer than
                ' 30 characters is cut and logged.
                For Each objAssessor As AssessorNumber In dumpedDoc.ParcelNumber
                    assessor = objAssessor.AssessorNumber

                    If assessor.Length > 30 Then
                        WriteLogEntry(docnumformatted & "> truncating assessor number " & assessor)
                        assessor = assessor.Substring(0, 30)

                    End If

                    assessorno.Add(New AssessorNumber With
                             {
                                 .DocID = docID,
                                 .AssessorNumber = assessor
                             })

                Next

                DataController.AssessorNumber.StoreAssessorNumbers(assessorno)

            End If 'ASSESSOR NUMBERS1

        Loop 'Close the records

        ' Only objects made here are released. conSrc and conDest belong to the caller and stay
        ' open, while the SqlClient connection opened at the start is closed.
        reader.Close()
        selDataCmd.Dispose()
        srcCmd.Dispose()
        srcSqlCmd.Dispose()
        conSrcSql.Close()
        desCmd.Dispose()

    End Sub


    ''' <summary>
    ''' Reads a document's DOCUMENTDATA blob from either table and cleans its fields into a
    ''' DirtyDocument.
    ''' </summary>
    Private Function ReadDirtyDocument(ByVal selDataCmd As OleDbCommand, ByVal attachID As String) As DirtyDocument
        Dim sqlcmd As String
        Dim docData() As Byte
        Dim dirtyDocField As DirtyDocumentField

        'Retrieve all of the binary data from both tables
        sqlcmd = "SELECT DOCUMENTDATA FROM DOCUMENTDATA WHERE DOCUMENTID = ? UNION SELECT DOCUMENTDATA FROM DOCUMENTDATA2 WHERE DOCUMENTID = ?;"
        ' The UNION lets one query cover both tables, with the same ID bound to both ? marks in
        ' order. ExecuteScalar keeps only the first column of the first row, so only one blob is
        ' used even if both tables hold one. With no row at all, docData is Nothing.
        selDataCmd.CommandText = sqlcmd
        selDataCmd.Parameters.Clear()
        selDataCmd.Parameters.AddWithValue("@DocumentID", attachID)
        selDataCmd.Parameters.AddWithValue("@DocumentID2", attachID)
        docData = DirectCast(selDataCmd.ExecuteScalar, Byte())
        Dim domConverter As New XmlConverter(docData)

        'Read the system section of the xml
        Dim systemRecords = From rec In domConverter.Elements.Elements("system").Elements()
                         Select fieldname = rec.Attribute("fieldname").Value, fieldtype = rec.Attribute("fieldtype").Value, fieldvalues = rec.Elements("fieldvalue")

        'Read the user section of the xml
        Dim userRecords = From rec In domConverter.Elements.Elements("user").Elements()
                          Select fieldname = rec.Attribute("fieldname").Value, fieldtype = rec.Attribute("fieldtype").Value, fieldvalues = rec.Elements("fieldvalue")

        Dim dirtyDocFields As New List(Of DirtyDocumentField)

        ' System fields are enumerated before user fields. Both queries run lazily, so a field
        ' element missing its fieldname or fieldtype attribute makes .Value throw inside this
        ' loop.
        For Each rec In systemRecords.Union(userRecords)

            dirtyDocField = New DirtyDocumentField
            dirtyDocField.DataType = dirtyDocField.ConvertDataType(rec.fieldtype)
            dirtyDocField.FieldName = rec.fieldname

            ' A field may have several fieldvalue children. Each one's text becomes one entry in
            ' Values, in document order.
            For Each value As XElement In rec.fieldvalues
                dirtyDocField.Values.Add(CStr(value))
            Next

            dirtyDocFields.Add(dirtyDocField)

        Next

        ' The cleaner turns the raw field list into the DirtyDocument that both converters read.
        Return DocumentXmlCleaner.Clean(dirtyDocFields)
    End Function

    ''' <summary>
    ''' The DirtyDocument members of a marriage license application, each written to the
    ''' MarriageApplications column of its name.
    ''' </summary>
    Private Const MARRIAGE_MEMBERS As String = "CeremonyDate RecordingCountyName CeremonyType AreApplicantsRelated HowRelated " &
        "GroomFirstName GroomMiddleName GroomLastName BrideFirstName BrideMiddleName BrideLastName BrideLastNameAtBirth " &
        "GroomSSN BrideSSN GroomStreetAddress BrideStreetAddress GroomCity BrideCity GroomState BrideState GroomZip BrideZip " &
        "GroomPOB BridePOB GroomDOB BrideDOB GroomDivorceDate BrideDivorceDate GroomProofType BrideProofType " &
        "GroomBirthCity GroomBirthState BrideBirthCity BrideBirthState GroomCourtType BrideCourtType " &
        "GroomDivorcePlace BrideDivorcePlace GroomOtherSpecify BrideOtherSpecify GroomEndReasonID BrideEndReason " &
        "GroomFatherName GroomMotherName GroomGuardianName BrideFatherName BrideMotherName BrideGuardianName " &
        "GroomFatherCity GroomFatherState GroomMotherCity GroomMotherState GroomGuardianCity GroomGuardianState " &
        "BrideFatherCity BrideFatherState BrideMotherCity BrideMotherState BrideGuardianCity BrideGuardianState"

    ''' <summary>
    ''' Writes one MarriageApplications row per marriage license application, the DOCUMENT rows that
    ''' ConvertDocs leaves out. The start ID and quantity boxes limit them as they do documents.
    ''' </summary>
    Public Sub ConvertMarriageApps(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim srcCmd As New OleDbCommand
        Dim selDataCmd As New OleDbCommand
        Dim desCmd As New OleDbCommand
        Dim reader As OleDbDataReader
        ' Each name must be both a readable DirtyDocument property and a MarriageApplications
        ' column. The split order fixes the column list and the parameter order together, so
        ' adding a name needs no other change here.
        Dim members As String() = MARRIAGE_MEMBERS.Split(" "c)
        Dim queryID As String = String.Empty
        Dim qty As String = txtQty.Text & String.Empty

        srcCmd.Connection = conSrc
        selDataCmd.Connection = conSrc
        desCmd.Connection = conDest

        ' OleDb binds by position, so Format, Title and the optional StartID are added in the
        ' order their ? marks appear in the query. The format pattern matches only formats ending
        ' in MA, the rows ConvertDocs leaves out.
        srcCmd.Parameters.AddWithValue("@Format", "application/idoc%MA")
        srcCmd.Parameters.AddWithValue("@Title", "TN%")
        If Not String.IsNullOrEmpty(txtStartID.Text) Then
            queryID = "AND DOCUMENTID >= ? "
            srcCmd.Parameters.AddWithValue("@StartID", txtStartID.Text)
        End If

        ' The quantity rule matches ConvertDocs: ALL or * means no limit, and any other text must
        ' parse as an integer or Integer.Parse throws.
        If UCase(qty) = "ALL" Or qty = "*" Then qty = String.Empty
        If Not String.IsNullOrEmpty(qty) Then qty = " Top " & Integer.Parse(qty).ToString()

        srcCmd.CommandText = "SELECT" & qty & " * FROM DOCUMENT WHERE DOCUMENTFORMAT LIKE ? AND DOCUMENTTITLE NOT LIKE ? " & queryID & "ORDER BY DOCUMENTID"
        ' With members A and B this builds INSERT INTO MarriageApplications ([DocNumber], [A],
        ' [B]) VALUES (?, ?, ?): one ? for DocNumber plus one per member.
        desCmd.CommandText = "INSERT INTO MarriageApplications ([DocNumber], [" & String.Join("], [", members) & "]) VALUES (?" & String.Concat(Enumerable.Repeat(", ?", members.Length)) & ")"

        reader = srcCmd.ExecuteReader

        Do While reader.Read
            ' No check box gates this loop, and no ConversionKey row is written, so
            ' ConvertAllImages does not place images for these applications.
            Dim application As DirtyDocument = ReadDirtyDocument(selDataCmd, reader("DOCUMENTID") & String.Empty)

            UpdateStatus("Converting marriage license application " & application.ExternalId, False)
            If Not String.IsNullOrEmpty(application.ErrorLog) Then
                WriteLogEntry(application.ExternalId & "> " & application.ErrorLog)
            End If

            desCmd.Parameters.Clear()
            desCmd.Parameters.AddWithValue("@DocNumber", application.ExternalId & String.Empty)
            For Each member As String In members
                ' CallByName reads each property late-bound by name, and a Nothing value becomes
                ' DBNull so the column gets NULL. A name that is not a property throws here,
                ' outside the Try, which ends the run.
                desCmd.Parameters.AddWithValue("@" & member, If(CallByName(application, member, CallType.Get), DBNull.Value))
            Next

            ' A failed insert is logged with its document number, and the loop moves on to the
            ' next application.
            Try
                desCmd.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry(application.ExternalId & "> could not write marriage license application. Exception: " & ex.Message)
            End Try
        Loop

        reader.Close()
        srcCmd.Dispose()
        selDataCmd.Dispose()
        desCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Puts the image of every ConversionKey row, the file named by its AttachmentID in the source
    ''' images folder, into a folder named by its DocID in the destination images folder. The image
    ''' options copy over an existing file, copy but leave an existing file as it is, or move.
    ''' </summary>
    Public Sub ConvertAllImages(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim desCmd As New OleDbCommand
        Dim reader As OleDbDataReader
        Dim srcFolder As String = txtSrcImages.Text
        Dim destFolder As String

        If srcFolder.EndsWith("\") = False Then srcFolder = srcFolder & "\"

        desCmd.Connection = conDest
        desCmd.CommandText = "SELECT OptionValue FROM Options WHERE OptionKey = ?"
        desCmd.Parameters.AddWithValue("@OptionKey", "resource_path")
        ' Images land under the destination's resource_path option plus \Images\, the same base
        ' ConvertDocs reads.
        destFolder = desCmd.ExecuteScalar & "\Images\"

        ' ConvertDocs creates and fills ConversionKey, so it must have run first; before then the
        ' table does not exist and this query fails.
        desCmd.CommandText = "SELECT DocID, AttachmentID FROM ConversionKey"
        desCmd.Parameters.Clear()
        reader = desCmd.ExecuteReader

        Do While reader.Read
            Dim docID As String = reader("DocID") & String.Empty
            Dim attachID As String = reader("AttachmentID") & String.Empty
            ' Each document gets its own folder named by DocID, for example Images\42\ for DocID
            ' 42.
            Dim docFolder As String = destFolder & docID & "\"
            ' The AttachmentID is matched as a file name with any extension, so ABC matches
            ' ABC.tif. When several files match, only the first one returned is placed.
            Dim images As String() = Directory.GetFiles(srcFolder, attachID & ".*")

            UpdateStatus("Converting image " & attachID, False)

            If images.Length = 0 Then
                WriteLogEntry(docID & "> image " & attachID & " not found in " & srcFolder)
                Continue Do
            End If

            Dim target As String = docFolder & Path.GetFileName(images(0))
            Try
                ' CreateDirectory does nothing when the folder already exists. Move throws if the
                ' target exists, which the Catch logs. Copy-skip leaves an existing file alone,
                ' and any other choice copies with overwrite.
                Directory.CreateDirectory(docFolder)
                If radMove.Checked Then
                    File.Move(images(0), target)
                ElseIf radCopySkip.Checked And File.Exists(target) Then
                    WriteLogEntry(docID & "> skipping existing image " & target)
                Else
                    File.Copy(images(0), target, True)
                End If
            Catch ex As Exception
                ' An error on one image is logged with both paths, and the loop goes on to the
                ' next row.
                WriteLogEntry(docID & "> could not put image " & images(0) & " into " & docFolder & ": " & ex.Message)
            End Try
        Loop

        reader.Close()
        desCmd.Dispose()
    End Sub

End Class
