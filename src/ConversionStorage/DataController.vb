Imports System.Data.OleDb
Imports ConversionStorage.Domain

Namespace Global.ConversionStorage

    ''' <summary>
    ''' Writes lists of domain objects to the destination database, one row per item. Each store
    ''' opens its own connection from the string that CreateConnectionString built, so
    ''' CreateConnectionString must run before any store is called.
    ''' </summary>
    Public Class DataController

        ''' <summary>
        ''' Shared by every store and set only by CreateConnectionString. It stays Nothing until
        ''' then, and a later call replaces it, so every store after that writes to the newest
        ''' server and database.
        ''' </summary>
        Private Shared mConnectionString As String

        Public Shared Sub CreateConnectionString(ByVal server As String, ByVal database As String)
            ' Server and database are inserted as given, so server "SRV1" and database "Recorder"
            ' end the string with "Initial Catalog=Recorder;Data Source=SRV1;". SSPI integrated
            ' security logs in as the Windows account running the program.
            mConnectionString = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=" & database & ";Data Source=" & server & ";"
        End Sub

        ''' <summary>
        ''' Inserts one row into the table per item, its values bound by position to the columns.
        ''' </summary>
        Private Shared Sub Store(Of T)(ByVal table As String, ByVal columns As String(), ByVal items As List(Of T), ByVal values As Func(Of T, Object()))
            ' One connection serves the whole list. It is opened once before the loop, so an empty
            ' list still opens and closes a connection but inserts nothing.
            Dim con As New OleDbConnection
            Dim cmd As New OleDbCommand

            con.ConnectionString = mConnectionString
            con.Open()
            cmd.Connection = con
            ' One statement is built and reused for every item. For table "Parties" with columns
            ' {"DocID", "PartyName"} it reads "INSERT INTO Parties ([DocID], [PartyName]) VALUES
            ' (?, ?)". The ? markers are positional, so each values array must list its entries in
            ' the same order as columns.
            cmd.CommandText = "INSERT INTO " & table & " ([" & String.Join("], [", columns) & "]) VALUES (" & String.Join(", ", columns.Select(Function(c) "?")) & ")"

            For Each item As T In items
                ' Without clearing, the second item would append its values after the first
                ' item's, giving twice as many parameters as ? markers.
                cmd.Parameters.Clear()
                For Each value As Object In values(item)
                    ' A Nothing value is sent as DBNull.Value so the column gets SQL NULL. A zero
                    ' Int32 or an empty string is not Nothing and is written as itself.
                    cmd.Parameters.AddWithValue("?", If(value, DBNull.Value))
                Next
                ' Rows are inserted one statement at a time with no transaction, so rows written
                ' before a failing item stay in the table.
                cmd.ExecuteNonQuery()
            Next

            cmd.Dispose()
            con.Close()
            con.Dispose()
        End Sub

        Public Class Instruments
            Public Shared Sub StoreInstruments(ByVal items As List(Of Instrument))
                Store("Instruments", {"Code", "Name"}, items, Function(i) New Object() {i.Code, i.Name})
            End Sub
        End Class

        Public Class DocumentInstruments
            Public Shared Sub StoreDocumentInstruments(ByVal items As List(Of DocumentInstrument))
                Store("DocInstruments", {"DocID", "InstrumentID", "Book", "Page"}, items, Function(i) New Object() {i.DocumentId, i.InstrumentId, i.Book, i.Page})
            End Sub
        End Class

        Public Class Parties
            Public Shared Sub StoreParties(ByVal items As List(Of Party))
                Store("Parties", {"DocID", "PartyName", "PartyType", "SortOrder"}, items, Function(i) New Object() {i.DocumentID, i.PartyName, i.PartyType, i.SortOrder})
            End Sub
        End Class

        Public Class Legals
            Public Shared Sub StoreLegals(ByVal items As List(Of Legal))
                Store("Legals", {"DocID", "Legal", "Lot", "Block", "LegalSort", "Twp", "Rge", "Sec", "SubdivisionID", "Notes"}, items,
                      Function(i) New Object() {i.DocID, i.Legal, i.Lot, i.Block, i.LegalSort, i.Twp, i.Rge, i.Sec, i.SubdivisionID, i.Notes})
            End Sub
        End Class

        Public Class AssessorNumber
            ''' <summary>
            ''' The nested class has the same name as the domain type, so the parameter names
            ''' Domain.AssessorNumber to reach the domain class. Receipt, ReceiptItem and
            ''' Transaction below do the same.
            ''' </summary>
            Public Shared Sub StoreAssessorNumbers(ByVal items As List(Of Domain.AssessorNumber))
                Store("AssessorNumbers", {"DocID", "AssessorNumber"}, items, Function(i) New Object() {i.DocID, i.AssessorNumber})
            End Sub
        End Class

        Public Class RelatedDocs
            Public Shared Sub StoreRelatedDocs(ByVal items As List(Of RelatedDocument))
                Store("RelatedDocuments", {"DocID", "RelatedDocID", "RelatedDocNumber", "RelatedBook", "RelatedPage"}, items,
                      Function(i) New Object() {i.DocID, i.RelatedDocID, i.RelatedDocNumber, i.RelatedBook, i.RelatedPage})
            End Sub
        End Class

        Public Class Receipt
            Public Shared Sub StoreReceipts(ByVal items As List(Of Domain.Receipt))
                Store("Receipts", {"ReceiptNumber", "ExternalID", "ReceivedFrom", "ReceiptDate", "Amount"}, items,
                      Function(i) New Object() {i.ReceiptNumber, i.ExternalID, i.ReceivedFrom, i.ReceiptDate, i.Amount})
            End Sub
        End Class

        Public Class ReceiptItem
            Public Shared Sub StoreReceiptItems(ByVal items As List(Of Domain.ReceiptItem))
                Store("ReceiptItems", {"ReceiptID", "DocID", "InstrumentID", "ChargeTotal"}, items, Function(i) New Object() {i.ReceiptID, i.DocID, i.InstrumentID, i.ChargeTotal})
            End Sub
        End Class

        Public Class Transaction
            Public Shared Sub StoreTransactions(ByVal items As List(Of Domain.Transaction))
                Store("Transactions", {"ReceiptID", "ReceiptItemID", "DocID", "Amount", "PaymentType"}, items,
                      Function(i) New Object() {i.ReceiptID, i.ReceiptItemID, i.DocID, i.Amount, i.PaymentType})
            End Sub
        End Class

    End Class

End Namespace
