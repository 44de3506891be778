Namespace Global.ConversionStorage.Domain

    ''' <summary>
    ''' An instrument (document type) of the destination's Instruments table.
    ''' </summary>
    Public Class Instrument

#Region "Member Variables"

        ''' <summary>
        ''' Both start as Nothing, so an Instrument whose properties are never set is stored with
        ''' NULL Code and Name.
        ''' </summary>
        Private _code As String
        Private _name As String

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' ConvertInstruments cuts the code to 15 characters for general recordings and to 10 for
        ''' minutes before setting it.
        ''' </summary>
        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(ByVal value As String)
                _code = value
            End Set
        End Property

        ''' <summary>
        ''' ConvertInstruments cuts the name to 50 characters before setting it, and logs each name
        ''' it cuts.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Links a destination document to its instrument, with its book and page.
    ''' </summary>
    Public Class DocumentInstrument

#Region "Member Variables"

        ''' <summary>
        ''' The ids default to 0 and are stored as 0, since Store only turns Nothing into NULL. Book
        ''' and Page start as Nothing and are stored as NULL unless set.
        ''' </summary>
        Private _documentId As Int32
        Private _instrumentId As Int32
        Private _book As String
        Private _page As String

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Store writes this property to the DocID column.
        ''' </summary>
        Public Property DocumentId() As Int32
            Get
                Return _documentId
            End Get
            Set(ByVal value As Int32)
                _documentId = value
            End Set
        End Property

        Public Property InstrumentId() As Int32
            Get
                Return _instrumentId
            End Get
            Set(ByVal value As Int32)
                _instrumentId = value
            End Set
        End Property

        Public Property Book() As String
            Get
                Return _book
            End Get
            Set(ByVal value As String)
                _book = value
            End Set
        End Property

        Public Property Page() As String
            Get
                Return _page
            End Get
            Set(ByVal value As String)
                _page = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A grantor or grantee of a document. PartyType tells them apart: 1 grantor, 2 grantee.
    ''' </summary>
    Public Class Party

#Region "Member Variables"

        ''' <summary>
        ''' Starts at 0. DocumentXmlCleaner.Clean builds parties without setting it, so it stays 0
        ''' unless something else assigns it.
        ''' </summary>
        Private _documentID As Int32
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so an unset name is stored as an empty
        ''' string, not NULL.
        ''' </summary>
        Private _partyName As String = String.Empty
        Private _partyType As Int32
        Private _sortOrder As Int32

#End Region

#Region "Public Properties"

        Public Property DocumentID() As Int32
            Get
                Return _documentID
            End Get
            Set(ByVal value As Int32)
                _documentID = value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts Nothing, which replaces the empty default, and Store then writes
        ''' NULL.
        ''' </summary>
        Public Property PartyName() As String
            Get
                Return _partyName
            End Get
            Set(ByVal value As String)
                _partyName = value
            End Set
        End Property

        ''' <summary>
        ''' Clean sets 1 for each GrantorName value and 2 for each GranteeName value. The property
        ''' itself accepts any Int32.
        ''' </summary>
        Public Property PartyType() As Int32
            Get
                Return _partyType
            End Get
            Set(ByVal value As Int32)
                _partyType = value
            End Set
        End Property

        ''' <summary>
        ''' Clean numbers each field's values from 1 in their order, so the third grantor gets 3.
        ''' Grantors and grantees are numbered separately.
        ''' </summary>
        Public Property SortOrder() As Int32
            Get
                Return _sortOrder
            End Get
            Set(ByVal value As Int32)
                _sortOrder = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' One legal description of a document. The strings that ConvertDocs measures start empty.
    ''' </summary>
    Public Class Legal

#Region "Member Variables"

        Private _docID As Int32
        ''' <summary>
        ''' Clean pads doc.Legal with new entries up to each value's index. If the Legal field has
        ''' one value and Lot has two, the second entry gets its Lot and keeps an empty Legal
        ''' string.
        ''' </summary>
        Private _legal As String = String.Empty
        Private _lot As String = String.Empty
        Private _block As String = String.Empty
        ''' <summary>
        ''' LegalSort and SubdivisionID take only whole numbers from Clean's SetValue: "3" and
        ''' "3.00" set 3, while "3.5" is rejected and logged in ErrorLog.
        ''' </summary>
        Private _legalSort As Int32
        Private _twp As String = String.Empty
        Private _rge As String = String.Empty
        Private _sec As String = String.Empty
        Private _subdivisionID As Int32
        ''' <summary>
        ''' Unlike the other strings, Notes has no initializer. It is Nothing until set, and Store
        ''' then writes it as NULL.
        ''' </summary>
        Private _notes As String

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Clean never fills DocID from a field, because it skips the Legal property of that name,
        ''' so it stays 0 until assigned elsewhere.
        ''' </summary>
        Public Property DocID() As Int32
            Get
                Return _docID
            End Get
            Set(ByVal value As Int32)
                _docID = value
            End Set
        End Property

        ''' <summary>
        ''' A source field reaches this property only when DirtyDocument has no non-list property of
        ''' the same name, since Clean tries that first. Name matching ignores case.
        ''' </summary>
        Public Property Legal() As String
            Get
                Return _legal
            End Get
            Set(ByVal value As String)
                _legal = value
            End Set
        End Property

        ''' <summary>
        ''' Lot, Block, Twp, Rge and Sec take the value text unchanged from Clean, since string
        ''' properties skip conversion. An empty value leaves the default empty string.
        ''' </summary>
        Public Property Lot() As String
            Get
                Return _lot
            End Get
            Set(ByVal value As String)
                _lot = value
            End Set
        End Property

        Public Property Block() As String
            Get
                Return _block
            End Get
            Set(ByVal value As String)
                _block = value
            End Set
        End Property

        Public Property LegalSort() As Int32
            Get
                Return _legalSort
            End Get
            Set(ByVal value As Int32)
                _legalSort = value
            End Set
        End Property

        Public Property Twp() As String
            Get
                Return _twp
            End Get
            Set(ByVal value As String)
                _twp = value
            End Set
        End Property

        Public Property Rge() As String
            Get
                Return _rge
            End Get
            Set(ByVal value As String)
                _rge = value
            End Set
        End Property

        Public Property Sec() As String
            Get
                Return _sec
            End Get
            Set(ByVal value As String)
                _sec = value
            End Set
        End Property

        Public Property SubdivisionID() As Int32
            Get
                Return _subdivisionID
            End Get
            Set(ByVal value As Int32)
                _subdivisionID = value
            End Set
        End Property

        Public Property Notes() As String
            Get
                Return _notes
            End Get
            Set(ByVal value As String)
                _notes = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' One assessor (parcel) number of a document.
    ''' </summary>
    Public Class AssessorNumber

#Region "Member Variables"

        ''' <summary>
        ''' DocID starts at 0 and Clean never sets it. The number starts empty, so an unset one is
        ''' stored as an empty string.
        ''' </summary>
        Private _docID As Int32
        Private _assessorNumber As String = String.Empty

#End Region

#Region "Public Properties"

        Public Property DocID() As Int32
            Get
                Return _docID
            End Get
            Set(ByVal value As Int32)
                _docID = value
            End Set
        End Property

        ''' <summary>
        ''' Clean fills this from each ParcelNumber value, making one AssessorNumber per value.
        ''' </summary>
        Public Property AssessorNumber() As String
            Get
                Return _assessorNumber
            End Get
            Set(ByVal value As String)
                _assessorNumber = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A reference from a document to another one, by DocID when it exists, else by number or book and page.
    ''' </summary>
    Public Class RelatedDocument

#Region "Member Variables"

        ''' <summary>
        ''' Both ids default to 0, which Store writes as 0. The three strings start as Nothing and
        ''' are written as NULL when unset.
        ''' </summary>
        Private _docID As Int32
        Private _relatedDocID As Int32
        Private _relatedDocNumber As String
        Private _relatedBook As String
        Private _relatedPage As String

#End Region

#Region "Public Properties"

        Public Property DocID() As Int32
            Get
                Return _docID
            End Get
            Set(ByVal value As Int32)
                _docID = value
            End Set
        End Property

        Public Property RelatedDocID() As Int32
            Get
                Return _relatedDocID
            End Get
            Set(ByVal value As Int32)
                _relatedDocID = value
            End Set
        End Property

        ''' <summary>
        ''' For a RelatedDocNumber value Clean sets only this string, leaving RelatedBook and
        ''' RelatedPage Nothing.
        ''' </summary>
        Public Property RelatedDocNumber() As String
            Get
                Return _relatedDocNumber
            End Get
            Set(ByVal value As String)
                _relatedDocNumber = value
            End Set
        End Property

        ''' <summary>
        ''' From a RelatedBookPage value, Clean takes the text before the first Chr(254) as the book
        ''' and the text after the last as the page. A value with no separator puts the whole text
        ''' in both.
        ''' </summary>
        Public Property RelatedBook() As String
            Get
                Return _relatedBook
            End Get
            Set(ByVal value As String)
                _relatedBook = value
            End Set
        End Property

        Public Property RelatedPage() As String
            Get
                Return _relatedPage
            End Get
            Set(ByVal value As String)
                _relatedPage = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' The receipt of a converted document: the destination's ReceiptNumber, the source's number as ExternalID.
    ''' </summary>
    Public Class Receipt

#Region "Member Variables"

        Private _receiptNumber As String
        Private _externalID As String
        Private _receivedFrom As String
        ''' <summary>
        ''' The date is kept as text and Store binds it as a string parameter, so nothing here
        ''' checks it as a date.
        ''' </summary>
        Private _receiptDate As String
        ''' <summary>
        ''' Amount defaults to 0 and is written as 0 when unset, never as NULL.
        ''' </summary>
        Private _amount As Decimal

#End Region

#Region "Public Properties"

        Public Property ReceiptNumber() As String
            Get
                Return _receiptNumber
            End Get
            Set(ByVal value As String)
                _receiptNumber = value
            End Set
        End Property

        Public Property ExternalID() As String
            Get
                Return _externalID
            End Get
            Set(ByVal value As String)
                _externalID = value
            End Set
        End Property

        Public Property ReceivedFrom() As String
            Get
                Return _receivedFrom
            End Get
            Set(ByVal value As String)
                _receivedFrom = value
            End Set
        End Property

        Public Property ReceiptDate() As String
            Get
                Return _receiptDate
            End Get
            Set(ByVal value As String)
                _receiptDate = value
            End Set
        End Property

        Public Property Amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                _amount = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' The charge for one document on a receipt.
    ''' </summary>
    Public Class ReceiptItem

#Region "Member Variables"

        ''' <summary>
        ''' Every field is a value type, so an unset ReceiptItem is stored with 0 in all four
        ''' columns rather than NULL.
        ''' </summary>
        Private _receiptID As Int32
        Private _docID As Int32
        Private _instrumentID As Int32
        Private _chargeTotal As Decimal

#End Region

#Region "Public Properties"

        Public Property ReceiptID() As Int32
            Get
                Return _receiptID
            End Get
            Set(ByVal value As Int32)
                _receiptID = value
            End Set
        End Property

        Public Property DocID() As Int32
            Get
                Return _docID
            End Get
            Set(ByVal value As Int32)
                _docID = value
            End Set
        End Property

        Public Property InstrumentID() As Int32
            Get
                Return _instrumentID
            End Get
            Set(ByVal value As Int32)
                _instrumentID = value
            End Set
        End Property

        ''' <summary>
        ''' ChargeTotal is Decimal, so AddWithValue in Store binds it as a decimal parameter.
        ''' </summary>
        Public Property ChargeTotal() As Decimal
            Get
                Return _chargeTotal
            End Get
            Set(ByVal value As Decimal)
                _chargeTotal = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A payment line of a receipt item.
    ''' </summary>
    Public Class Transaction

#Region "Member Variables"

        ''' <summary>
        ''' The four numeric fields default to 0. PaymentType starts as Nothing and is written as
        ''' NULL when unset.
        ''' </summary>
        Private _receiptID As Int32
        Private _receiptItemID As Int32
        Private _docID As Int32
        Private _amount As Decimal
        Private _paymentType As String

#End Region

#Region "Public Properties"

        Public Property ReceiptID() As Int32
            Get
                Return _receiptID
            End Get
            Set(ByVal value As Int32)
                _receiptID = value
            End Set
        End Property

        Public Property ReceiptItemID() As Int32
            Get
                Return _receiptItemID
            End Get
            Set(ByVal value As Int32)
                _receiptItemID = value
            End Set
        End Property

        Public Property DocID() As Int32
            Get
                Return _docID
            End Get
            Set(ByVal value As Int32)
                _docID = value
            End Set
        End Property

        Public Property Amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                _amount = value
            End Set
        End Property

        Public Property PaymentType() As String
            Get
                Return _paymentType
            End Get
            Set(ByVal value As String)
                _paymentType = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' The code only declares lists of documents and subdivisions; they are written by SQL.
    ''' </summary>
    Public Class Document
    End Class

    Public Class Subdivision
    End Class

End Namespace
