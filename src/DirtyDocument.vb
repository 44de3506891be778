Option Strict On
Imports System.Collections.Generic
''' <summary>
''' Holds the raw values of one recorded document, mostly as unparsed strings. Only the marriage
''' license dates, fees, page counts and a few codes are typed. Nothing here checks or converts a
''' value when it is assigned.
''' </summary>
Public Class DirtyDocument

#Region "Member Variables"


    ''' <summary>
    ''' The receipt, version, external ID and workflow values are kept as text even where they may
    ''' look numeric, so a value such as "007" keeps its leading zeros. Every string field starts as
    ''' Nothing until it is assigned, and no member turns Nothing into an empty string, so readers
    ''' should test these fields with String.IsNullOrEmpty rather than comparing them to "".
    ''' </summary>
    Private _documentType As String
    Private _receiptNumber As String
    Private _version As String
    Private _externalId As String
    Private _workflowEventId As String
    Private _workflowStatus As String
    ''' <summary>
    ''' _wfStatusDate is one of the raw date strings. No member sets it together with
    ''' _workflowStatus, so a status can be recorded without a date and the other way round.
    ''' </summary>
    Private _wfStatusDate As String

    ''' <summary>
    ''' The four return address lines are separate fields with no joined form. A blank middle line
    ''' stays blank, and nothing here shifts later lines up to fill the gap.
    ''' </summary>
    Private _returnAdd1 As String
    Private _returnAdd2 As String
    Private _returnAdd3 As String
    Private _returnAdd4 As String
    ''' <summary>
    ''' The record, document, return, scan and workflow status dates stay raw strings here.
    ''' GetNullableDate turns one into a Date?, and gives no value for empty or unparseable text.
    ''' </summary>
    Private _recordDateTime As String
    Private _docDate As String
    Private _returnDate As String
    ''' <summary>
    ''' _return1 to _return4 are a second set of four strings, apart from _returnAdd1 to
    ''' _returnAdd4. No member copies values between the two sets, so a caller must fill each set on
    ''' its own.
    ''' </summary>
    Private _return1 As String
    Private _return2 As String
    Private _return3 As String
    Private _return4 As String
    ''' <summary>
    ''' _ml is exposed only through ML and, like the other raw strings, keeps whatever text it is
    ''' given.
    ''' </summary>
    Private _ml As String
    Private _scanDate As String
    ''' <summary>
    ''' Fees default to 0, so an unset fee and a zero fee look the same. TotalFees is stored as
    ''' given, and nothing in this class adds the other fees into it.
    ''' </summary>
    Private _totalFees As Decimal
    Private _documentaryFee As Decimal
    Private _recFee As Decimal
    Private _recordingFee As Decimal
    Private _surchargeFee As Decimal
    ''' <summary>
    ''' Page counts default to 0, which cannot be told apart from a count that was never set.
    ''' </summary>
    Private _Pages As Int32
    ''' <summary>
    ''' _scanPages is separate from _Pages, and no member compares them. A document with Pages 3 and
    ''' ScanPages 5 is stored as it is, and a caller that needs the two to agree must check this
    ''' itself.
    ''' </summary>
    Private _scanPages As Int32
    ''' <summary>
    ''' _notes is a single free-text string, separate from _legalNotes. Nothing copies or merges
    ''' text between the two.
    ''' </summary>
    Private _notes As String
    ''' <summary>
    ''' _image is typed as String, so it carries text rather than binary image data.
    ''' </summary>
    Private _image As String

    ''' <summary>
    ''' Book and page are strings rather than numbers, so "0012" keeps its zeros and is not equal to
    ''' "12". Any sorting of these values by a caller is textual unless the caller converts them.
    ''' </summary>
    Private _book As String
    Private _bookPage As String
    ''' <summary>
    ''' The county file number and the county name are independent strings. A file number with no
    ''' county name, or the reverse, is accepted without complaint.
    ''' </summary>
    Private _recordingCountyFileNumber As String

    ''' <summary>
    ''' The marriage license dates are Date? and start with no value. Their setters ignore Nothing,
    ''' so once a date is set it cannot be cleared through the property.
    ''' </summary>
    Private _ceremonyDate As Date?
    Private _recordingCountyName As String
    ''' <summary>
    ''' The ceremony type is free text and is not tied to any code list here.
    ''' </summary>
    Private _ceremonyType As String
    ''' <summary>
    ''' Whether the applicants are related is held as a String rather than a Boolean, so any text
    ''' can be stored and the caller must interpret it. _howRelated is not cleared or checked when
    ''' this value says they are not related.
    ''' </summary>
    Private _areApplicantsRelated As String
    Private _howRelated As String
    ''' <summary>
    ''' Each name part is its own field, and nothing here builds a full name. A caller that wants
    ''' "First Middle Last" must join the parts itself and must handle a middle name that is still
    ''' Nothing.
    ''' </summary>
    Private _groomFirstName As String
    Private _groomMiddleName As String
    Private _groomLastName As String
    Private _brideFirstName As String
    Private _brideMiddleName As String
    Private _brideLastName As String
    ''' <summary>
    ''' Only the bride has a separate last-name-at-birth field. It is not filled from _brideLastName
    ''' when left unset.
    ''' </summary>
    Private _brideLastNameAtBirth As String
    ''' <summary>
    ''' The SSN fields keep the text as given, including any dashes or spaces. Nothing normalises
    ''' their format, so "123-45-6789" and "123456789" are stored as different values.
    ''' </summary>
    Private _groomSSN As String
    Private _brideSSN As String
    ''' <summary>
    ''' Street, city, state and zip are kept per person as four separate strings, with no combined
    ''' address form.
    ''' </summary>
    Private _groomStreetAddress As String
    Private _brideStreetAddress As String
    Private _groomCity As String
    Private _brideCity As String
    Private _groomState As String
    Private _brideState As String
    ''' <summary>
    ''' Zip codes are strings so that leading zeros survive. As a number, "02134" would become 2134.
    ''' </summary>
    Private _groomZip As String
    Private _brideZip As String
    ''' <summary>
    ''' The place of birth is held both here as one string and below as separate birth city and
    ''' state fields. No member keeps the two forms in step, so they can disagree.
    ''' </summary>
    Private _groomPOB As String
    Private _bridePOB As String
    ''' <summary>
    ''' These dates are typed, while the record and document dates above stay as strings. A caller
    ''' would convert raw text with GetNullableDate before assigning it to one of these.
    ''' </summary>
    Private _groomDOB As Date?
    Private _brideDOB As Date?
    Private _groomDivorceDate As Date?
    Private _brideDivorceDate As Date?
    ''' <summary>
    ''' The proof types here and the end reason IDs below are Int32 and read as 0 when never
    ''' assigned.
    ''' </summary>
    Private _groomProofType As Int32
    Private _brideProofType As Int32
    Private _groomBirthCity As String
    Private _groomBirthState As String
    Private _brideBirthCity As String
    Private _brideBirthState As String
    ''' <summary>
    ''' Court type and divorce place are free-text companions of the typed divorce dates. Setting
    ''' one of them does not require or touch the matching date.
    ''' </summary>
    Private _groomCourtType As String
    Private _brideCourtType As String
    Private _groomDivorcePlace As String
    Private _brideDivorcePlace As String
    ''' <summary>
    ''' The other-specify text is kept whatever the proof type or end reason holds. Nothing links it
    ''' to those codes.
    ''' </summary>
    Private _groomOtherSpecify As String
    Private _brideOtherSpecify As String
    ''' <summary>
    ''' GroomEndReasonID and BrideEndReason store any Int32 without a range check, so negative
    ''' values are kept as given.
    ''' </summary>
    Private _groomEndReasonId As Int32
    Private _brideEndReasonId As Int32
    ''' <summary>
    ''' Each parent or guardian has a name here and a separate city and state further down. A name
    ''' can be stored without a place, and a place without a name.
    ''' </summary>
    Private _groomFatherName As String
    Private _groomMotherName As String
    Private _groomGuardianName As String
    Private _brideFatherName As String
    Private _brideMotherName As String
    Private _brideGuardianName As String
    Private _groomFatherCity As String
    Private _groomFatherState As String
    Private _groomMotherCity As String
    Private _groomMotherState As String
    Private _groomGuardianCity As String
    Private _groomGuardianState As String
    Private _brideFatherCity As String
    Private _brideFatherState As String
    Private _brideMotherCity As String
    Private _brideMotherState As String
    Private _brideGuardianCity As String
    Private _brideGuardianState As String

    ''' <summary>
    ''' Every list starts empty rather than Nothing, so callers can add to it at once. A setter can
    ''' still replace a list with Nothing.
    ''' </summary>
    Private _grantees As New List(Of ConversionStorage.Domain.Party)
    Private _grantors As New List(Of ConversionStorage.Domain.Party)
    ''' <summary>
    ''' Legal, Subdiv and SubCondo hold the same Legal type in separate lists, and the caller
    ''' decides which list an entry goes into.
    ''' </summary>
    Private _legal As New List(Of ConversionStorage.Domain.Legal)
    Private _subdiv As New List(Of ConversionStorage.Domain.Legal)
    Private _subCondo As New List(Of ConversionStorage.Domain.Legal)
    ''' <summary>
    ''' _legalNotes is one string that sits beside the three legal lists. It is not attached to any
    ''' single Legal entry.
    ''' </summary>
    Private _legalNotes As String

    ''' <summary>
    ''' The four related document lists are kept apart. Nothing here merges or deduplicates them, so
    ''' the same reference can appear in more than one list.
    ''' </summary>
    Private _relatedDoc As New List(Of ConversionStorage.Domain.RelatedDocument)
    Private _relatedBookPage As New List(Of ConversionStorage.Domain.RelatedDocument)
    Private _relatedBook As New List(Of ConversionStorage.Domain.RelatedDocument)
    Private _relatedPage As New List(Of ConversionStorage.Domain.RelatedDocument)

    ''' <summary>
    ''' A document can carry several parcel numbers here, and duplicates are not removed.
    ''' </summary>
    Private _parcelNumber As New List(Of ConversionStorage.Domain.AssessorNumber)

    ''' <summary>
    ''' The &amp; operator in VB treats a Nothing string as empty. So _errorLog &amp; "text" gives
    ''' "text" even before the log is first assigned, whereas calling a String method on the
    ''' unassigned field would throw.
    ''' </summary>
    Private _errorLog As String

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' DocumentType is stored exactly as given, with no trimming or case change. So " DEED" and
    ''' "DEED" are two different values to any caller that compares them.
    ''' </summary>
    Public Property DocumentType() As String
        Get
            Return _documentType
        End Get
        Set(ByVal value As String)
            _documentType = value
        End Set
    End Property

    Public Property ReceiptNumber() As String
        Get
            Return _receiptNumber
        End Get
        Set(ByVal value As String)
            _receiptNumber = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property ExternalId() As String
        Get
            Return _externalId
        End Get
        Set(ByVal value As String)
            _externalId = value
        End Set
    End Property

    Public Property WorkflowEventId() As String
        Get
            Return _workflowEventId
        End Get
        Set(ByVal value As String)
            _workflowEventId = value
        End Set
    End Property

    Public Property WorkflowStatus() As String
        Get
            Return _workflowStatus
        End Get
        Set(ByVal value As String)
            _workflowStatus = value
        End Set
    End Property

    Public Property WfStatusDate() As String
        Get
            Return _wfStatusDate
        End Get
        Set(ByVal value As String)
            _wfStatusDate = value
        End Set
    End Property

    Public Property ReturnAdd1() As String
        Get
            Return _returnAdd1
        End Get
        Set(ByVal value As String)
            _returnAdd1 = value
        End Set
    End Property

    Public Property ReturnAdd2() As String
        Get
            Return _returnAdd2
        End Get
        Set(ByVal value As String)
            _returnAdd2 = value
        End Set
    End Property

    Public Property ReturnAdd3() As String
        Get
            Return _returnAdd3
        End Get
        Set(ByVal value As String)
            _returnAdd3 = value
        End Set
    End Property

    Public Property ReturnAdd4() As String
        Get
            Return _returnAdd4
        End Get
        Set(ByVal value As String)
            _returnAdd4 = value
        End Set
    End Property

    Public Property RecordDateTime() As String
        Get
            Return _recordDateTime
        End Get
        Set(ByVal value As String)
            _recordDateTime = value
        End Set
    End Property

    Public Property DocDate() As String
        Get
            Return _docDate
        End Get
        Set(ByVal value As String)
            _docDate = value
        End Set
    End Property

    Public Property ReturnDate() As String
        Get
            Return _returnDate
        End Get
        Set(ByVal value As String)
            _returnDate = value
        End Set
    End Property

    Public Property Return1() As String
        Get
            Return _return1
        End Get
        Set(ByVal value As String)
            _return1 = value
        End Set
    End Property

    Public Property Return2() As String
        Get
            Return _return2
        End Get
        Set(ByVal value As String)
            _return2 = value
        End Set
    End Property

    Public Property Return3() As String
        Get
            Return _return3
        End Get
        Set(ByVal value As String)
            _return3 = value
        End Set
    End Property

    Public Property Return4() As String
        Get
            Return _return4
        End Get
        Set(ByVal value As String)
            _return4 = value
        End Set
    End Property

    Public Property ML() As String
        Get
            Return _ml
        End Get
        Set(ByVal value As String)
            _ml = value
        End Set
    End Property

    Public Property ScanDate() As String
        Get
            Return _scanDate
        End Get
        Set(ByVal value As String)
            _scanDate = value
        End Set
    End Property

    ''' <summary>
    ''' TotalFees is independent of the other fee properties. Setting RecordingFee to 10 and
    ''' SurchargeFee to 2 leaves TotalFees at 0 unless a caller sets it to 12.
    ''' </summary>
    Public Property TotalFees() As Decimal
        Get
            Return _totalFees
        End Get
        Set(ByVal value As Decimal)
            _totalFees = value
        End Set
    End Property

    Public Property DocumentaryFee() As Decimal
        Get
            Return _documentaryFee
        End Get
        Set(ByVal value As Decimal)
            _documentaryFee = value
        End Set
    End Property

    Public Property RecFee() As Decimal
        Get
            Return _recFee
        End Get
        Set(ByVal value As Decimal)
            _recFee = value
        End Set
    End Property

    Public Property RecordingFee() As Decimal
        Get
            Return _recordingFee
        End Get
        Set(ByVal value As Decimal)
            _recordingFee = value
        End Set
    End Property

    Public Property SurchargeFee() As Decimal
        Get
            Return _surchargeFee
        End Get
        Set(ByVal value As Decimal)
            _surchargeFee = value
        End Set
    End Property

    ''' <summary>
    ''' Pages accepts any Int32, including negative values, because the setter applies no range
    ''' check.
    ''' </summary>
    Public Property Pages() As Int32
        Get
            Return _Pages
        End Get
        Set(ByVal value As Int32)
            _Pages = value
        End Set
    End Property

    Public Property ScanPages() As Int32
        Get
            Return _scanPages
        End Get
        Set(ByVal value As Int32)
            _scanPages = value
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

    Public Property Image() As String
        Get
            Return _image
        End Get
        Set(ByVal value As String)
            _image = value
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

    Public Property BookPage() As String
        Get
            Return _bookPage
        End Get
        Set(ByVal value As String)
            _bookPage = value
        End Set
    End Property

    Public Property RecordingCountyFileNumber() As String
        Get
            Return _recordingCountyFileNumber
        End Get
        Set(ByVal value As String)
            _recordingCountyFileNumber = value
        End Set
    End Property

    Public Property CeremonyDate() As Date?
        Get
            ' Both branches give the same result. Returning Nothing from a Date? property yields
            ' an empty Date?, so callers test HasValue rather than looking for Date.MinValue.
            If _ceremonyDate.HasValue Then
                Return _ceremonyDate
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date?)
            ' Assigning Nothing is ignored and the earlier date stays. A failed GetNullableDate
            ' result passed in therefore never erases a date that is already set.
            If value.HasValue Then
                ' No member resets this field, so a date set here stays for the life of the
                ' object. For example, after CeremonyDate = #5/1/2010#, assigning
                ' GetNullableDate("bad") still leaves 1 May 2010.
                _ceremonyDate = value
            End If
        End Set
    End Property

    Public Property RecordingCountyName() As String
        Get
            Return _recordingCountyName
        End Get
        Set(ByVal value As String)
            _recordingCountyName = value
        End Set
    End Property

    Public Property CeremonyType() As String
        Get
            Return _ceremonyType
        End Get
        Set(ByVal value As String)
            _ceremonyType = value
        End Set
    End Property

    Public Property AreApplicantsRelated() As String
        Get
            Return _areApplicantsRelated
        End Get
        Set(ByVal value As String)
            _areApplicantsRelated = value
        End Set
    End Property

    Public Property HowRelated() As String
        Get
            Return _howRelated
        End Get
        Set(ByVal value As String)
            _howRelated = value
        End Set
    End Property

    Public Property GroomFirstName() As String
        Get
            Return _groomFirstName
        End Get
        Set(ByVal value As String)
            _groomFirstName = value
        End Set
    End Property

    Public Property GroomMiddleName() As String
        Get
            Return _groomMiddleName
        End Get
        Set(ByVal value As String)
            _groomMiddleName = value
        End Set
    End Property

    Public Property GroomLastName() As String
        Get
            Return _groomLastName
        End Get
        Set(ByVal value As String)
            _groomLastName = value
        End Set
    End Property

    Public Property BrideFirstName() As String
        Get
            Return _brideFirstName
        End Get
        Set(ByVal value As String)
            _brideFirstName = value
        End Set
    End Property

    Public Property BrideMiddleName() As String
        Get
            Return _brideMiddleName
        End Get
        Set(ByVal value As String)
            _brideMiddleName = value
        End Set
    End Property

    Public Property BrideLastName() As String
        Get
            Return _brideLastName
        End Get
        Set(ByVal value As String)
            _brideLastName = value
        End Set
    End Property

    Public Property BrideLastNameAtBirth() As String
        Get
            Return _brideLastNameAtBirth
        End Get
        Set(ByVal value As String)
            _brideLastNameAtBirth = value
        End Set
    End Property

    Public Property GroomSSN() As String
        Get
            Return _groomSSN
        End Get
        Set(ByVal value As String)
            _groomSSN = value
        End Set
    End Property

    Public Property BrideSSN() As String
        Get
            Return _brideSSN
        End Get
        Set(ByVal value As String)
            _brideSSN = value
        End Set
    End Property

    Public Property GroomStreetAddress() As String
        Get
            Return _groomStreetAddress
        End Get
        Set(ByVal value As String)
            _groomStreetAddress = value
        End Set
    End Property

    Public Property BrideStreetAddress() As String
        Get
            Return _brideStreetAddress
        End Get
        Set(ByVal value As String)
            _brideStreetAddress = value
        End Set
    End Property

    Public Property GroomCity() As String
        Get
            Return _groomCity
        End Get
        Set(ByVal value As String)
            _groomCity = value
        End Set
    End Property

    Public Property BrideCity() As String
        Get
            Return _brideCity
        End Get
        Set(ByVal value As String)
            _brideCity = value
        End Set
    End Property

    Public Property GroomState() As String
        Get
            Return _groomState
        End Get
        Set(ByVal value As String)
            _groomState = value
        End Set
    End Property

    Public Property BrideState() As String
        Get
            Return _brideState
        End Get
        Set(ByVal value As String)
            _brideState = value
        End Set
    End Property

    Public Property GroomZip() As String
        Get
            Return _groomZip
        End Get
        Set(ByVal value As String)
            _groomZip = value
        End Set
    End Property

    Public Property BrideZip() As String
        Get
            Return _brideZip
        End Get
        Set(ByVal value As String)
            _brideZip = value
        End Set
    End Property

    Public Property GroomPOB() As String
        Get
            Return _groomPOB
        End Get
        Set(ByVal value As String)
            _groomPOB = value
        End Set
    End Property

    Public Property BridePOB() As String
        Get
            Return _bridePOB
        End Get
        Set(ByVal value As String)
            _bridePOB = value
        End Set
    End Property

    Public Property GroomDOB() As Date?
        Get
            ' The getter behaves like the CeremonyDate getter: an unset date comes back as a Date?
            ' with no value.
            If _groomDOB.HasValue Then
                Return _groomDOB
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date?)
            ' As with CeremonyDate, Nothing leaves the previous date in place.
            If value.HasValue Then
                _groomDOB = value
            End If
        End Set
    End Property

    Public Property BrideDOB() As Date?
        Get
            If _brideDOB.HasValue Then
                Return _brideDOB
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date?)
            ' As with CeremonyDate, Nothing leaves the previous date in place.
            If value.HasValue Then
                _brideDOB = value
            End If
        End Set
    End Property

    Public Property GroomDivorceDate() As Date?
        Get
            If _groomDivorceDate.HasValue Then
                Return _groomDivorceDate
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date?)
            ' As with CeremonyDate, Nothing leaves the previous date in place.
            If value.HasValue Then
                _groomDivorceDate = value
            End If
        End Set
    End Property

    Public Property BrideDivorceDate() As Date?
        Get
            If _brideDivorceDate.HasValue Then
                Return _brideDivorceDate
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Date?)
            ' As with CeremonyDate, Nothing leaves the previous date in place.
            If value.HasValue Then
                _brideDivorceDate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Proof type codes are raw integers with no check against a list of allowed values.
    ''' </summary>
    Public Property GroomProofType() As Int32
        Get
            Return _groomProofType
        End Get
        Set(ByVal value As Int32)
            _groomProofType = value
        End Set
    End Property

    Public Property BrideProofType() As Int32
        Get
            Return _brideProofType
        End Get
        Set(ByVal value As Int32)
            _brideProofType = value
        End Set
    End Property

    Public Property GroomBirthCity() As String
        Get
            Return _groomBirthCity
        End Get
        Set(ByVal value As String)
            _groomBirthCity = value
        End Set
    End Property

    Public Property GroomBirthState() As String
        Get
            Return _groomBirthState
        End Get
        Set(ByVal value As String)
            _groomBirthState = value
        End Set
    End Property

    Public Property BrideBirthCity() As String
        Get
            Return _brideBirthCity
        End Get
        Set(ByVal value As String)
            _brideBirthCity = value
        End Set
    End Property

    Public Property BrideBirthState() As String
        Get
            Return _brideBirthState
        End Get
        Set(ByVal value As String)
            _brideBirthState = value
        End Set
    End Property

    Public Property GroomCourtType() As String
        Get
            Return _groomCourtType
        End Get
        Set(ByVal value As String)
            _groomCourtType = value
        End Set
    End Property

    Public Property BrideCourtType() As String
        Get
            Return _brideCourtType
        End Get
        Set(ByVal value As String)
            _brideCourtType = value
        End Set
    End Property

    Public Property GroomDivorcePlace() As String
        Get
            Return _groomDivorcePlace
        End Get
        Set(ByVal value As String)
            _groomDivorcePlace = value
        End Set
    End Property

    Public Property BrideDivorcePlace() As String
        Get
            Return _brideDivorcePlace
        End Get
        Set(ByVal value As String)
            _brideDivorcePlace = value
        End Set
    End Property

    Public Property GroomOtherSpecify() As String
        Get
            Return _groomOtherSpecify
        End Get
        Set(ByVal value As String)
            _groomOtherSpecify = value
        End Set
    End Property

    Public Property BrideOtherSpecify() As String
        Get
            Return _brideOtherSpecify
        End Get
        Set(ByVal value As String)
            _brideOtherSpecify = value
        End Set
    End Property

    Public Property GroomEndReasonID() As Int32
        Get
            Return _groomEndReasonId
        End Get
        Set(ByVal value As Int32)
            _groomEndReasonId = value
        End Set
    End Property

    ''' <summary>
    ''' BrideEndReason reads and writes _brideEndReasonId, the counterpart of GroomEndReasonID.
    ''' </summary>
    Public Property BrideEndReason() As Int32
        Get
            Return _brideEndReasonId
        End Get
        Set(ByVal value As Int32)
            _brideEndReasonId = value
        End Set
    End Property

    Public Property GroomFatherName() As String
        Get
            Return _groomFatherName
        End Get
        Set(ByVal value As String)
            _groomFatherName = value
        End Set
    End Property

    Public Property GroomMotherName() As String
        Get
            Return _groomMotherName
        End Get
        Set(ByVal value As String)
            _groomMotherName = value
        End Set
    End Property

    Public Property GroomGuardianName() As String
        Get
            Return _groomGuardianName
        End Get
        Set(ByVal value As String)
            _groomGuardianName = value
        End Set
    End Property

    Public Property BrideFatherName() As String
        Get
            Return _brideFatherName
        End Get
        Set(ByVal value As String)
            _brideFatherName = value
        End Set
    End Property

    Public Property BrideMotherName() As String
        Get
            Return _brideMotherName
        End Get
        Set(ByVal value As String)
            _brideMotherName = value
        End Set
    End Property

    Public Property BrideGuardianName() As String
        Get
            Return _brideGuardianName
        End Get
        Set(ByVal value As String)
            _brideGuardianName = value
        End Set
    End Property

    Public Property GroomFatherCity() As String
        Get
            Return _groomFatherCity
        End Get
        Set(ByVal value As String)
            _groomFatherCity = value
        End Set
    End Property

    Public Property GroomFatherState() As String
        Get
            Return _groomFatherState
        End Get
        Set(ByVal value As String)
            _groomFatherState = value
        End Set
    End Property

    Public Property GroomMotherCity() As String
        Get
            Return _groomMotherCity
        End Get
        Set(ByVal value As String)
            _groomMotherCity = value
        End Set
    End Property

    Public Property GroomMotherState() As String
        Get
            Return _groomMotherState
        End Get
        Set(ByVal value As String)
            _groomMotherState = value
        End Set
    End Property

    Public Property GroomGuardianCity() As String
        Get
            Return _groomGuardianCity
        End Get
        Set(ByVal value As String)
            _groomGuardianCity = value
        End Set
    End Property

    Public Property GroomGuardianState() As String
        Get
            Return _groomGuardianState
        End Get
        Set(ByVal value As String)
            _groomGuardianState = value
        End Set
    End Property

    Public Property BrideFatherCity() As String
        Get
            Return _brideFatherCity
        End Get
        Set(ByVal value As String)
            _brideFatherCity = value
        End Set
    End Property

    Public Property BrideFatherState() As String
        Get
            Return _brideFatherState
        End Get
        Set(ByVal value As String)
            _brideFatherState = value
        End Set
    End Property

    Public Property BrideMotherCity() As String
        Get
            Return _brideMotherCity
        End Get
        Set(ByVal value As String)
            _brideMotherCity = value
        End Set
    End Property

    Public Property BrideMotherState() As String
        Get
            Return _brideMotherState
        End Get
        Set(ByVal value As String)
            _brideMotherState = value
        End Set
    End Property

    Public Property BrideGuardianCity() As String
        Get
            Return _brideGuardianCity
        End Get
        Set(ByVal value As String)
            _brideGuardianCity = value
        End Set
    End Property

    Public Property BrideGuardianState() As String
        Get
            Return _brideGuardianState
        End Get
        Set(ByVal value As String)
            _brideGuardianState = value
        End Set
    End Property


    ''' <summary>
    ''' The getter hands out the live list, so a caller's changes show up in this document. The
    ''' setter keeps the caller's list by reference and does not copy it.
    ''' </summary>
    Public Property Grantees() As List(Of ConversionStorage.Domain.Party)
        Get
            ' If Nothing was assigned through the setter, this returns Nothing. Code that calls
            ' Add on the result straight away then needs a list to be present.
            Return _grantees
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.Party))
            ' Two documents given the same list share it, so a party added through one document's
            ' Grantees also appears in the other.
            _grantees = value
        End Set
    End Property

    Public Property Grantors() As List(Of ConversionStorage.Domain.Party)
        Get
            Return _grantors
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.Party))
            _grantors = value
        End Set
    End Property

    Public Property Legal() As List(Of ConversionStorage.Domain.Legal)
        Get
            Return _legal
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.Legal))
            ' Assigning one list to both Legal and Subdiv makes them the same object, and an entry
            ' added to either then appears in both.
            _legal = value
        End Set
    End Property

    Public Property Subdiv() As List(Of ConversionStorage.Domain.Legal)
        Get
            Return _subdiv
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.Legal))
            _subdiv = value
        End Set
    End Property

    Public Property SubCondo() As List(Of ConversionStorage.Domain.Legal)
        Get
            Return _subCondo
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.Legal))
            _subCondo = value
        End Set
    End Property


    Public Property LegalNotes() As String
        Get
            Return _legalNotes
        End Get
        Set(ByVal value As String)
            ' LegalNotes is replaced as a whole on each assignment; nothing appends to the
            ' existing text.
            _legalNotes = value
        End Set
    End Property

    ''' <summary>
    ''' Like the party lists, the related document lists are exposed and accepted by reference.
    ''' </summary>
    Public Property RelatedDoc() As List(Of ConversionStorage.Domain.RelatedDocument)
        Get
            Return _relatedDoc
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.RelatedDocument))
            ' The related document setters keep the caller's list, so clearing that list
            ' afterwards also empties it here.
            _relatedDoc = value
        End Set
    End Property

    Public Property RelatedBookPage() As List(Of ConversionStorage.Domain.RelatedDocument)
        Get
            Return _relatedBookPage
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.RelatedDocument))
            _relatedBookPage = value
        End Set
    End Property

    Public Property RelatedBook() As List(Of ConversionStorage.Domain.RelatedDocument)
        Get
            Return _relatedBook
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.RelatedDocument))
            _relatedBook = value
        End Set
    End Property

    Public Property RelatedPage() As List(Of ConversionStorage.Domain.RelatedDocument)
        Get
            Return _relatedPage
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.RelatedDocument))
            _relatedPage = value
        End Set
    End Property

    ''' <summary>
    ''' The parcel list is exposed and accepted by reference, the same as the other lists.
    ''' </summary>
    Public Property ParcelNumber() As List(Of ConversionStorage.Domain.AssessorNumber)
        Get
            Return _parcelNumber
        End Get
        Set(ByVal value As List(Of ConversionStorage.Domain.AssessorNumber))
            ' Assigning a list that holds the same AssessorNumber twice keeps both entries,
            ' because the setter neither checks nor deduplicates the list.
            _parcelNumber = value
        End Set
    End Property

    ''' <summary>
    ''' This is a single string. Nothing in this class appends to it, so a caller adding errors must
    ''' concatenate them itself.
    ''' </summary>
    Public Property ErrorLog() As String
        Get
            Return _errorLog
        End Get
        Set(ByVal value As String)
            ' Each assignment replaces the whole log. Setting "A" and then "B" leaves only "B"
            ' unless the caller writes ErrorLog & "B".
            _errorLog = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Converts a raw date string to Date?. Nothing, empty and unparseable input all give no value
    ''' instead of throwing. Date.TryParse uses the current culture, so "02/03/2010" is 3 February
    ''' under en-US but 2 March under en-GB.
    ''' </summary>
    Public Function GetNullableDate(ByVal dateToConvert As String) As Date?
        ' This starts with no value so that a failed parse is never reported as a date.
        Dim result As Date? = Nothing
        ' temp is the out target that Date.TryParse needs. It is read only on the success path.
        Dim temp As Date

        ' TryParse would reject these inputs as well; this check only skips the call.
        If Not String.IsNullOrEmpty(dateToConvert) Then
            ' After a failed TryParse, temp holds Date.MinValue, so it is copied only when parsing
            ' succeeds.
            If Date.TryParse(dateToConvert, temp) Then
                ' The Date is widened to Date? here, and any time of day is kept. "5/1/2010 3:15
                ' PM" keeps 15:15, while "2010-05-01" gives midnight.
                result = temp
            End If
        End If

        ' A string of spaces passes the empty check, but TryParse returns False for it, so it also
        ' yields no value. The method reads no field of this object and sets none, so the caller
        ' must assign the result, as in doc.GroomDOB = doc.GetNullableDate(raw).
        Return result
    End Function
#End Region

End Class
