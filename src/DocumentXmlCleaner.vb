Imports System.Globalization
Imports System.Reflection
Imports ConversionStorage.Domain

''' <summary>
''' Turns the fields read from a document's DOCUMENTDATA XML into a DirtyDocument. A field fills the
''' property that GetVariable (frmMain.Convert.vb) maps its name to, else the property of its own name;
''' the party, legal, parcel and related document fields fill the lists, one entry per value. A
''' value that will not convert to its property's type is left out and named in ErrorLog.
''' </summary>
Public Class DocumentXmlCleaner

    Private Const GRANTOR_PARTY As Integer = 1
    Private Const GRANTEE_PARTY As Integer = 2

    ''' <summary>
    ''' The source field names that differ from their DirtyDocument property, as GetVariable maps them.
    ''' </summary>
    Private Shared ReadOnly PropertyNames As New Dictionary(Of String, String) From {
        {"System_DocumentType", "DocumentType"}, {"IdocSysProp_ReceiptNumber", "ReceiptNumber"},
        {"System_IDoc_AttachmentId", "Image"}, {"System_ExternalId", "ExternalId"},
        {"Workflow_Event_Id", "WorkflowEventId"}, {"wfStatus", "WorkflowStatus"},
        {"ReturnAddress1", "ReturnAdd1"}, {"ReturnAddress2", "ReturnAdd2"},
        {"ReturnAddress3", "ReturnAdd3"}, {"ReturnAddress4", "ReturnAdd4"},
        {"NumPages", "Pages"}, {"RecordingDate", "RecordDateTime"},
        {"Mailback", "ReturnDate"}, {"Comments", "Notes"}}

    Private Const MEMBER_FLAGS As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

    Public Shared Function Clean(ByVal fields As List(Of DirtyDocumentField)) As DirtyDocument
        Dim doc As New DirtyDocument
        Dim errors As New List(Of String)

        For Each field As DirtyDocumentField In fields
            If field.DataType = ConvertedDataType.Null Then Continue For

            Dim name As String = field.FieldName & String.Empty
            If PropertyNames.ContainsKey(name) Then name = PropertyNames(name)

            Dim docProperty As PropertyInfo = GetType(DirtyDocument).GetProperty(name, MEMBER_FLAGS)
            Dim legalProperty As PropertyInfo = GetType(Legal).GetProperty(name, MEMBER_FLAGS)

            ' A scalar takes the field's one value; several values give none.
            If docProperty IsNot Nothing AndAlso Not GetType(IList).IsAssignableFrom(docProperty.PropertyType) Then
                If Not SetValue(doc, doc, docProperty, field.SingleValue) Then
                    errors.Add("invalid " & field.FieldName & ": " & field.SingleValue)
                End If
                Continue For
            End If

            For index As Integer = 0 To field.Values.Count - 1
                Dim value As String = field.Values(index)

                If name = "GrantorName" Then
                    doc.Grantors.Add(New Party With {.PartyName = value, .PartyType = GRANTOR_PARTY, .SortOrder = index + 1})
                ElseIf name = "GranteeName" Then
                    doc.Grantees.Add(New Party With {.PartyName = value, .PartyType = GRANTEE_PARTY, .SortOrder = index + 1})
                ElseIf name = "ParcelNumber" Then
                    doc.ParcelNumber.Add(New AssessorNumber With {.AssessorNumber = value})
                ElseIf name = "RelatedDocNumber" Then
                    doc.RelatedDoc.Add(New RelatedDocument With {.RelatedDocNumber = value})
                ElseIf name = "RelatedBookPage" Then
                    Dim bookPage As String() = value.Split(Chr(254))
                    doc.RelatedDoc.Add(New RelatedDocument With {.RelatedBook = bookPage(0), .RelatedPage = bookPage.Last()})
                ElseIf legalProperty IsNot Nothing AndAlso legalProperty.Name <> "DocID" Then
                    While doc.Legal.Count <= index
                        doc.Legal.Add(New Legal)
                    End While
                    If Not SetValue(doc, doc.Legal(index), legalProperty, value) Then
                        errors.Add("invalid " & field.FieldName & ": " & value)
                    End If
                End If
            Next
        Next

        If errors.Count > 0 Then
            doc.ErrorLog = String.Join("; ", errors)
        End If

        Return doc
    End Function

    ''' <summary>
    ''' Sets the property from the text, converted to the property's type; False when it will not
    ''' convert. An empty text leaves the property without a value.
    ''' </summary>
    Private Shared Function SetValue(ByVal doc As DirtyDocument, ByVal target As Object, ByVal member As PropertyInfo, ByVal text As String) As Boolean
        Dim value As Object = text
        Dim number As Decimal

        If String.IsNullOrEmpty(text) Then
            Return True
        ElseIf member.PropertyType Is GetType(Date?) Then
            value = doc.GetNullableDate(text)
        ElseIf member.PropertyType IsNot GetType(String) Then
            If Not Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, number) Then Return False
            If member.PropertyType Is GetType(Int32) And number <> Decimal.Truncate(number) Then Return False
            value = System.Convert.ChangeType(number, member.PropertyType)
        End If

        If value Is Nothing Then Return False
        member.SetValue(target, value)
        Return True
    End Function

End Class
