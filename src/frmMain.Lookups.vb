' Copies records from a source OleDb database into a destination database. Customers come from two
' source tables, subdivision and party lookups come from XML blobs in SETTINGXML, and
' related-document links are parsed out of each document's XML. Every method takes connections the
' caller has already opened, runs its own commands on them, disposes those commands and leaves the
' connections open. Rows are written one at a time, and each insert sits in its own Try, so a
' failed row is passed to WriteLogEntry and the loop goes on. ConvertRelatedDocs looks up document
' IDs in the destination, so a link resolves to an ID only when the target document is already
' there; otherwise its number, book and page are kept as text.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads active rows from ADDRESSBOOK and then from HOUSEACCOUNT, and inserts each one as a
    ''' Customers row using the same truncation rules. The two passes differ in where ExternalID
    ''' comes from, whether phone, fax and email are carried over, and how the Credit and Debit
    ''' columns are filled.
    ''' </summary>
    Public Sub ConvertCust(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim comDestCustomers As New OleDbCommand
        Dim comSource As New OleDbCommand
        Dim comDestDataAdapter As New OleDbDataAdapter()
        Dim comDestCustomerDataTable As New DataTable

        'Set connections to the two databases.  Both connections are specified in the conSrc and conDest parameters
        comDestCustomers.Connection = conDest
        comSource.Connection = conSrc

        'Variables to hold results from the source database
        Dim reader As OleDbDataReader

        Dim strSQL As String

        Dim decCreditLimit As Decimal
        ' Both start at 0 and are assigned only in the HOUSEACCOUNT loop, so every ADDRESSBOOK row
        ' writes 0 into both Credit and Debit.
        Dim intdebit As Integer
        Dim intcredit As Integer

        'Grab all Active Customers.

        ' We will not bring over Log in info (In case feature changes in the future.

        'v1 Nothing is commented (copied from bulk mail customers)
        Dim strName As String = String.Empty
        Dim strAddress1 As String = String.Empty
        Dim strAddress2 As String = String.Empty
        Dim strCity As String = String.Empty
        Dim strState As String = String.Empty
        Dim strZip As String = String.Empty
        Dim strEmail As String = String.Empty
        Dim strDefaultPhone As String = String.Empty
        Dim strDefaultFax As String = String.Empty
        Dim strExternalId As String = String.Empty

        ' Only rows with ACTIVE = 1 are converted; inactive address book entries are left behind.
        strSQL = "SELECT * FROM ADDRESSBOOK WHERE ACTIVE = 1"
        comSource.CommandText = strSQL
        reader = comSource.ExecuteReader

        While reader.Read
            ' Truncate if necessary
            strName = CStr(reader("NAME") & String.Empty)
            If strName.Length > 50 Then
                WriteLogEntry("Truncating customer name: " & strName)
                strName = strName.Substring(0, 50)
            End If
            strAddress1 = CStr(reader("ADDRESS1") & String.Empty)
            If strAddress1.Length > 50 Then
                WriteLogEntry("Truncating Address1 for customer " & strName & ": " & strAddress1)
                strAddress1 = strAddress1.Substring(0, 50)
            End If

            strAddress2 = CStr(reader("ADDRESS2") & String.Empty)
            If strAddress2.Length > 50 Then
                WriteLogEntry("Truncating Address2 for customer " & strName & ": " & strAddress2)
                strAddress2 = strAddress2.Substring(0, 50)
            End If

            strCity = CStr(reader("CITY") & String.Empty)
            If strCity.Length > 50 Then
                WriteLogEntry("Truncating city for customer " & strName & ": " & strCity)
                strCity = strCity.Substring(0, 50)
            End If


            strState = CStr(reader("STATE") & String.Empty)
            If strState.Length > 2 Then
                WriteLogEntry("Truncating State for customer " & strName & ". The database was not using the two letter abbreviaion for this entry: " & strState & ". Please verify the entry in the Customers table.")
                ' Only a truncated state is uppercased. "Texas" is logged and stored as "TE",
                ' while a two-letter "tx" passes through unchanged in lowercase.
                strState = strState.Substring(0, 2).ToUpper
            End If

            strZip = CStr(reader("POSTALCODE") & String.Empty)
            If strZip.Length > 10 Then
                WriteLogEntry("Truncating zip code for customer " & strName & ": " & strZip)
                strZip = strZip.Substring(0, 10)
            End If

            'If this length is even an issue
            strExternalId = CStr(reader("ABBREVIATION") & String.Empty)
            If strExternalId.Length > 20 Then
                WriteLogEntry("Truncating ExternalID for customer " & strName & ": " & strExternalId)
                strExternalId = strExternalId.Substring(0, 20)
            End If
            'V2 - No longer going to grab phone nos, This info has been added otherwise
            strDefaultPhone = String.Empty
            strDefaultFax = String.Empty
            strEmail = String.Empty

            UpdateStatus("Converting customers " & strName, False)

            'Load All AddressBook records into Customers. At time of conversion all records were accounts with TA*
            'Certainly All AddressBook records need to be converted, but in the futurecheck to see if any "House Accounts" should be converted
            strSQL = "INSERT INTO Customers ([Name], [Address1], [Address2], [City], " & _
                        "[State], [Zip], [Phone], [Fax], [Email], [Credit], [Debit], " & _
                        "[PrintReturnLabels], [ExternalID]) VALUES ('" & _
                        SqlSafe(strName) & "', '" & _
                        SqlSafe(strAddress1) & "', '" & _
                        SqlSafe(strAddress2) & "', '" & _
                        SqlSafe(strCity) & "', '" & _
                        SqlSafe(strState) & "', '" & _
                        SqlSafe(strZip) & "', '" & _
                        SqlSafe(strDefaultPhone) & "', '" & _
                        SqlSafe(strDefaultFax) & "', '" & _
                        SqlSafe(strEmail) & "', " & _
                        0 & ", " & _
                        intcredit & ", " & _
                        1 & ", '" & _
                        SqlSafe(strExternalId) & "')"

            comDestCustomers.CommandText = strSQL

            ' Each insert has its own Try, so a rejected row is logged under its name and the
            ' remaining rows are still converted.
            Try
                comDestCustomers.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry("Exception occurred writing customer " & strName & ": " & ex.Message)
            End Try
        End While
        ' The first reader must be closed before comSource runs the HOUSEACCOUNT query on the same
        ' connection.
        reader.Close()

        strSQL = "SELECT * FROM HOUSEACCOUNT WHERE ACTIVE = 1"
        comSource.CommandText = strSQL
        reader = comSource.ExecuteReader

        While reader.Read
            ' Truncate if necessary
            strName = CStr(reader("NAME") & String.Empty)
            If strName.Length > 50 Then
                WriteLogEntry("Truncating customer name: " & strName)
                strName = strName.Substring(0, 50)
            End If
            strAddress1 = CStr(reader("ADDRESS1") & String.Empty)
            If strAddress1.Length > 50 Then
                WriteLogEntry("Truncating Address1 for customer " & strName & ": " & strAddress1)
                strAddress1 = strAddress1.Substring(0, 50)
            End If

            strAddress2 = CStr(reader("ADDRESS2") & String.Empty)
            If strAddress2.Length > 50 Then
                WriteLogEntry("Truncating Address2 for customer " & strName & ": " & strAddress2)
                strAddress2 = strAddress2.Substring(0, 50)
            End If

            strCity = CStr(reader("CITY") & String.Empty)
            If strCity.Length > 50 Then
                WriteLogEntry("Truncating city for customer " & strName & ": " & strCity)
                strCity = strCity.Substring(0, 50)
            End If


            strState = CStr(reader("STATE") & String.Empty)
            If strState.Length > 2 Then
                WriteLogEntry("Truncating State for customer " & strName & ". The database was not using the two letter abbreviaion for this entry: " & strState & ". Please verify the entry in the Customers table.")
                strState = strState.Substring(0, 2).ToUpper
            End If

            strZip = CStr(reader("POSTALCODE") & String.Empty)
            If strZip.Length > 10 Then
                WriteLogEntry("Truncating zip code for customer " & strName & ": " & strZip)
                strZip = strZip.Substring(0, 10)
            End If

            'If this length is even an issue
            strExternalId = CStr(reader("ID") & String.Empty)
            If strExternalId.Length > 20 Then
                WriteLogEntry("Truncating ExternalID for customer " & strName & ": " & strExternalId)
                strExternalId = strExternalId.Substring(0, 20)
            End If

            ' Exactly one of intcredit and intdebit is 1 after this block; any PREPAY value other
            ' than 1, a null among them, counts as a debit account.
            If Val(reader("PREPAY") & "") = 1 Then
                intcredit = 1
                intdebit = 0
            Else
                intcredit = 0
                intdebit = 1
            End If

            decCreditLimit = Val(reader("CREDITLIMIT") & "")

            ' Phone and fax are copied without a length check; only email is cut to 50 characters.
            strDefaultPhone = CStr(reader("PHONENUMBER") & String.Empty)
            strDefaultFax = CStr(reader("FAXNUMBER") & String.Empty)
            strEmail = CStr(reader("EMAIL") & String.Empty)
            If strEmail.Length > 50 Then
                WriteLogEntry("Truncating email for customer " & strName & ": " & strEmail)
                strEmail = strEmail.Substring(0, 50)
            End If
            UpdateStatus("Converting debit customers " & strName, False)

            ' intdebit goes into Credit and intcredit into Debit. Tracing PREPAY = 1: intcredit =
            ' 1 and intdebit = 0, so the row gets Credit 0 and Debit 1. Any other PREPAY gives
            ' Credit 1 and Debit 0.
            strSQL = "INSERT INTO Customers ([Name], [Address1], [Address2], [City], " & _
                        "[State], [Zip], [Phone], [Fax], [Email], [Credit], [Debit], " & _
                        "[PrintReturnLabels], [ExternalID]) VALUES ('" & _
                        SqlSafe(strName) & "', '" & _
                        SqlSafe(strAddress1) & "', '" & _
                        SqlSafe(strAddress2) & "', '" & _
                        SqlSafe(strCity) & "', '" & _
                        SqlSafe(strState) & "', '" & _
                        SqlSafe(strZip) & "', '" & _
                        SqlSafe(strDefaultPhone) & "', '" & _
                        SqlSafe(strDefaultFax) & "', '" & _
                        SqlSafe(strEmail) & "', " & _
                        intdebit & ", " & _
                        intcredit & ", " & _
                        1 & ", '" & _
                        SqlSafe(strExternalId) & "')"

            comDestCustomers.CommandText = strSQL

            Try
                comDestCustomers.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry("Exception occurred writing customer " & strName & ": " & ex.Message)
            End Try
        End While
        reader.Close()

        ' Only the commands are disposed; both connections belong to the caller and stay open.
        comDestCustomers.Dispose()
        comSource.Dispose()


    End Sub

    ''' <summary>
    ''' Reads the subdivision lookup blob from SETTINGXML and inserts one Subdivisions row per
    ''' LookupObject, with LookupCode as SubCode and LookupText as SubdivisionName.
    ''' </summary>
    Public Sub ConvertSubdiv(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim comSubdivSource As New OleDbCommand
        Dim comSubdivDest As New OleDbCommand

        comSubdivSource.Connection = conSrc

        comSubdivDest.Connection = conDest

        Dim strSQL As String = "SELECT XMLDOCUMENT FROM SETTINGXML WHERE SETTINGNAME = 'empire.xml.lookup.legal.SubdivisionCode'"
        comSubdivSource.CommandText = strSQL

        Dim subdivXML As Byte()
        ' ExecuteScalar returns the first column of the first matching row, which here is the XML
        ' document stored as bytes and handed to XmlConverter.
        subdivXML = CType(comSubdivSource.ExecuteScalar(), Byte())
        Dim conv As New XmlConverter(subdivXML)


        ' Each LookupObject becomes a pair of its LookupCode and LookupText values. The query is
        ' deferred, so it actually runs as the For Each below enumerates it.
        Dim lookups = From x In conv.Elements.Elements("LookupObject") Select Id = x.Element("LookupCode").Value, Value = x.Element("LookupText").Value
        Dim subdivision As New List(Of Subdivision)

        Dim strSubdivKey As String = String.Empty
        Dim strSubdivision As String = String.Empty
        For Each lookup In lookups
            strSubdivKey = lookup.Id

            ' SubCode is limited to 10 characters and the name to 70. For example, a 12-character
            ' code keeps its first 10, and the log entry names the subdivision rather than the
            ' code.
            If strSubdivKey.Length > 10 Then
                WriteLogEntry("Truncating SubCode for Subdivision " & lookup.Value)
                strSubdivKey = strSubdivKey.Substring(0, 10)
            End If
            strSubdivision = lookup.Value
            If strSubdivision.Length > 70 Then
                WriteLogEntry("Truncating name of Subdivision " & strSubdivision)
                strSubdivision = strSubdivision.Substring(0, 70)
            End If

            ' Condo and JurisdictionID are always written as 0; the lookup source supplies only a
            ' code and a name.
            strSQL = "INSERT INTO Subdivisions ([SubdivisionName], [SubCode], " & _
                                "[Condo], [JurisdictionID]) VALUES ('" & _
                                SqlSafe(strSubdivision) & "', '" & _
                              SqlSafe(strSubdivKey) & "', " & _
                             0 & ", " & _
                             0 & ")"


            comSubdivDest.CommandText = strSQL
            ' A failed insert is logged, and the loop moves on to the next lookup.
            Try
                comSubdivDest.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry("Exception occurred writing subdivision " & strSubdivision & ": " & ex.Message)
            End Try

        Next lookup


        comSubdivSource.Dispose()
        comSubdivDest.Dispose()


    End Sub

    ''' <summary>
    ''' Reads the party lookup blob from SETTINGXML and inserts one PartyLookups row per
    ''' LookupObject, its LookupCode as Code and its LookupText as Name. A failed insert is logged
    ''' and the loop goes on with the next lookup.
    ''' </summary>
    Public Sub ConvertPartyLookups(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim comLookupSource As New OleDbCommand
        Dim comLookupDest As New OleDbCommand

        comLookupSource.Connection = conSrc
        comLookupDest.Connection = conDest

        ' OleDb binds ? placeholders by position, so the parameter's name plays no part in
        ' matching.
        comLookupSource.CommandText = "SELECT XMLDOCUMENT FROM SETTINGXML WHERE SETTINGNAME = ?"
        comLookupSource.Parameters.AddWithValue("@SettingName", "empire.xml.lookup.party.PartyName")
        Dim conv As New XmlConverter(CType(comLookupSource.ExecuteScalar(), Byte()))

        ' One command text is reused for every lookup. Parameters are cleared and re-added each
        ' pass, Code first and then Name, to match the order of the two placeholders.
        comLookupDest.CommandText = "INSERT INTO PartyLookups ([Code], [Name]) VALUES (?, ?)"

        For Each lookup As XElement In conv.Elements.Elements("LookupObject")
            Dim strCode As String = lookup.Element("LookupCode").Value
            Dim strName As String = lookup.Element("LookupText").Value

            UpdateStatus("Converting party lookups " & strName, False)

            comLookupDest.Parameters.Clear()
            comLookupDest.Parameters.AddWithValue("@Code", strCode)
            comLookupDest.Parameters.AddWithValue("@Name", strName)
            Try
                comLookupDest.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry("Exception occurred writing party lookup " & strName & ": " & ex.Message)
            End Try
        Next lookup

        comLookupSource.Dispose()
        comLookupDest.Dispose()
    End Sub

    ''' <summary>
    ''' For each selected source document, loads its XML, builds a field list, cleans it into a
    ''' DirtyDocument, resolves each related entry to a destination DocID where possible, and stores
    ''' the resulting links in one batch per document.
    ''' </summary>
    Public Sub ConvertRelatedDocs(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection)
        Dim comRDDocuments As New OleDbCommand
        Dim comRDLookup As New OleDbCommand
        Dim comRDDataSource As New OleDbCommand
        Dim strSQL As String = String.Empty

        Dim strDocExternalID As String = String.Empty
        Dim intDocID As Integer = 0
        Dim strRelatedDocExternalID As String = String.Empty
        Dim intRelatedDocID As Integer = 0

        Dim strFldRelatedDoc As String = String.Empty
        Dim strFldBook As String = String.Empty
        Dim strFldPage As String = String.Empty

        Dim strStartId As String = String.Empty

        comRDDocuments.Connection = conSrc
        comRDLookup.Connection = conDest
        comRDDataSource.Connection = conSrc

        Dim reader As OleDbDataReader

        Dim docXmlData As Byte()
        Dim docXmlconverter As XmlConverter
        Dim cleanedDoc As DirtyDocument
        Dim dirtyDocfieldList As List(Of DirtyDocumentField)

        ' A start ID from the form limits the query to DOCUMENTID values at or above it. Its
        ' parameter can be added before the text exists because it is the only placeholder in this
        ' query.
        strStartId = txtStartID.Text & String.Empty

        If Not String.IsNullOrEmpty(strStartId) Then
            comRDDocuments.Parameters.AddWithValue("@StartId", strStartId)
            ' The trailing space keeps the clause apart from ORDER BY when the SQL is joined
            ' below.
            strStartId = "AND DOCUMENTID >= ? "
        Else
            strStartId = String.Empty
        End If

        Dim strQty As String = txtQty.Text & String.Empty

        ' "all" in any case, or "*", means no limit.
        If UCase(strQty) = "ALL" Or strQty = "*" Then
            strQty = String.Empty
        End If

        Dim strTop As String = String.Empty
        ' strTop starts with a space because "SELECT" has none after it. Tracing "25": the query
        ' becomes "SELECT Top 25 * FROM ...". Non-numeric text gives Val 0, so "Top 0" returns no
        ' rows.
        If Not String.IsNullOrEmpty(strQty) Then strTop = " Top " & CLng(Val(strQty))

        ' Only documents whose format starts with application/idoc are read, leaving out titles
        ' beginning TN and formats ending MA. They are taken in DOCUMENTID order, so a later run
        ' can resume with the start ID.
        strSQL = "SELECT" & strTop & " * FROM DOCUMENT WHERE DOCUMENTFORMAT LIKE 'application/idoc%' AND DOCUMENTTITLE NOT LIKE 'TN%' AND DOCUMENTFORMAT NOT LIKE '%MA' " & strStartId & "ORDER BY DOCUMENTID"
        comRDDocuments.CommandText = strSQL
        reader = comRDDocuments.ExecuteReader

        While reader.Read
            strDocExternalID = CStr(reader("DOCUMENTID") & String.Empty)

            ' The document body may sit in either DOCUMENTDATA or DOCUMENTDATA2. ExecuteScalar
            ' keeps only the first row the UNION returns.
            strSQL = "SELECT DOCUMENTDATA FROM DOCUMENTDATA WHERE DOCUMENTID = ? UNION SELECT DOCUMENTDATA FROM DOCUMENTDATA2 WHERE DOCUMENTID = ?;"
            comRDDataSource.CommandText = strSQL
            ' The command is reused for every document, so the two earlier ID parameters are
            ' cleared before the new pair is added in placeholder order.
            comRDDataSource.Parameters.Clear()
            comRDDataSource.Parameters.AddWithValue("@DocId1", strDocExternalID)
            comRDDataSource.Parameters.AddWithValue("@DocId2", strDocExternalID)

            docXmlData = CType(comRDDataSource.ExecuteScalar(), Byte())

            docXmlconverter = New XmlConverter(docXmlData)

            ' Each child of the system element supplies a fieldname and fieldtype attribute plus
            ' any number of fieldvalue children. The user query below reads the user element the
            ' same way.
            Dim systemExport = From x In docXmlconverter.Elements.Elements("system").Elements Select fieldname = x.Attribute("fieldname").Value,
                              fieldtype = x.Attribute("fieldtype").Value, fieldvalues = x.Elements("fieldvalue")

            Dim userExport = From x In docXmlconverter.Elements.Elements("user").Elements Select fieldname = x.Attribute("fieldname").Value,
                             fieldtype = x.Attribute("fieldtype").Value, fieldvalues = x.Elements("fieldvalue")

            ClearVariables()
            dirtyDocfieldList = New List(Of DirtyDocumentField)

            ' System fields are enumerated before user fields, and each becomes one
            ' DirtyDocumentField with every one of its values.
            For Each collection In systemExport.Union(userExport)

                Dim dirtyDocField As New DirtyDocumentField
                dirtyDocField.DataType = dirtyDocField.ConvertDataType(collection.fieldtype)
                dirtyDocField.FieldName = collection.fieldname

                For Each value As XElement In collection.fieldvalues
                    ' CStr on an XElement gives its text content, so each fieldvalue element
                    ' becomes one string in Values.
                    dirtyDocField.Values.Add(CStr(value))
                Next value

                dirtyDocfieldList.Add(dirtyDocField)

            Next collection

            ' The cleaner turns the raw field list into a document that exposes ExternalId and the
            ' RelatedDoc entries used below.
            cleanedDoc = DocumentXmlCleaner.Clean(dirtyDocfieldList)

            ' Here is what we got:  get all related docs
            strDocExternalID = cleanedDoc.ExternalId

            ' I don't want to do this, however for the time being, I'm afraid to change the DoID to External ID,
            '   I ont know who is using it as ext in the searach function.  Get Doc ID
            intDocID = GetDocID(conDest, strDocExternalID)
            ' intDocID was looked up by the cleaned ExternalId, not the DOCUMENTID read from the
            ' source. It becomes the parent DocID of every related row stored for this document.
            UpdateStatus("Converting Related docs for " & strDocExternalID, False)
            'we have doc (it was inserted from the logic above, )
            '  so now we loop through possible related documents, there can be up to 4 entries in BK/PP and up to 4 in any other related doc
            '  first we'll loop through the veteran related documents

            Dim strRelatedBook As String
            Dim strRelatedPage As String
            Dim intFoundDocId As Integer

            ' A fresh list per source document collects its links, which are stored together after
            ' the loop.
            Dim relatedDocs As New List(Of ConversionStorage.Domain.RelatedDocument)
            For Each rd In cleanedDoc.RelatedDoc

                ' Concatenating with String.Empty turns a Nothing property into "", so the
                ' IsNullOrEmpty tests below see one form of blank.
                strRelatedDocExternalID = rd.RelatedDocNumber & String.Empty
                strRelatedBook = rd.RelatedBook & String.Empty
                strRelatedPage = rd.RelatedPage & String.Empty

                ' A related document number takes precedence; book and page are used only when
                ' there is no number.
                If Not String.IsNullOrEmpty(strRelatedDocExternalID) Then

                    intFoundDocId = GetDocID(conDest, strRelatedDocExternalID)

                    ' A 0 from GetDocID means no destination document matched. The link then keeps
                    ' its number, book and page as text with RelatedDocID 0. A match stores only
                    ' the ID and blanks the text fields.
                    If intFoundDocId = 0 Then
                        ' Build statements for insert
                        strFldRelatedDoc = strRelatedDocExternalID
                        strFldBook = strRelatedBook
                        strFldPage = strRelatedPage
                        intRelatedDocID = 0
                    Else
                        ' Build statements for insert
                        strFldRelatedDoc = String.Empty
                        strFldBook = String.Empty
                        strFldPage = String.Empty
                        intRelatedDocID = intFoundDocId
                    End If

                ElseIf Not String.IsNullOrEmpty(strRelatedBook) And Not String.IsNullOrEmpty(strRelatedPage) Then

                    ' The book and page pair is looked up among destination instruments to find
                    ' the DocID it belongs to.
                    strSQL = "SELECT DocID FROM DocInstruments WHERE Book = ? AND Page = ?"
                    comRDLookup.CommandText = strSQL
                    ' comRDLookup is shared across related entries, so earlier parameters must be
                    ' cleared first.
                    comRDLookup.Parameters.Clear()
                    comRDLookup.Parameters.AddWithValue("@Book", strRelatedBook)
                    comRDLookup.Parameters.AddWithValue("@Page", strRelatedPage)

                    ' Concatenating with String.Empty lets Val read either a returned DocID or a
                    ' missing row, which gives Nothing and so 0. For example, "1234" becomes 1234,
                    ' while no match becomes 0.
                    Dim intTempDocId As Integer = CInt(Val(comRDLookup.ExecuteScalar() & String.Empty))

                    If intTempDocId = 0 Then

                        ' No extrnal related doc ID found, update relatedDoc info in local fields

                        ' Build statements for insert
                        strFldBook = strRelatedBook
                        strFldPage = strRelatedPage
                        ' This branch runs only when the related number is empty, so
                        ' RelatedDocNumber is stored empty and the link is kept by book and page
                        ' alone.
                        strFldRelatedDoc = strRelatedDocExternalID
                        intRelatedDocID = 0

                    Else
                        ' External relatedDoc ID found

                        ' Build statements for insert
                        strFldBook = String.Empty
                        strFldPage = String.Empty
                        strFldRelatedDoc = String.Empty
                        intRelatedDocID = intTempDocId

                    End If
                Else
                    ' With neither a related number nor both book and page there is nothing to link.
                    Continue For
                End If

                ' Every other related entry adds one row under the parent DocID, whether or not it
                ' resolved to a destination document.
                relatedDocs.Add(New ConversionStorage.Domain.RelatedDocument With {.RelatedDocID = intRelatedDocID, .DocID = intDocID, .RelatedDocNumber = strFldRelatedDoc, .RelatedBook = strFldBook, .RelatedPage = strFldPage})

            Next rd

            ' Called once per source document, even when the list is empty because none of its
            ' related entries had a number or a full book and page pair.
            DataController.RelatedDocs.StoreRelatedDocs(relatedDocs)

        End While

        ' Closing the reader ends the document loop's use of conSrc; the commands are disposed and
        ' both connections are left to the caller.
        reader.Close()
        comRDDocuments.Dispose()
        comRDLookup.Dispose()
        comRDDataSource.Dispose()
    End Sub


End Class
