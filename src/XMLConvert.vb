' Parses XML bytes into a document and exposes its top-level elements as an IQueryable, which
' callers can read or replace through Elements.
Imports System.Linq.Expressions
Imports System.Xml
Imports System.Xml.Linq
Imports System.IO

Public Class XmlConverter

    Public Sub New(ByVal xmlItem As Byte())

        _elements = ToQueryable(xmlItem)
    End Sub
    Public Property Elements() As IQueryable(Of XElement)
        Get
            Return _elements
        End Get
        Set(ByVal value As IQueryable(Of XElement))
            _elements = value
        End Set
    End Property

    Private _elements As IQueryable(Of XElement)

    Private Function ToQueryable(ByVal xmlitem As Byte()) As IQueryable(Of XElement)

        Dim xdoc As XDocument

        Dim xmlms As MemoryStream = New MemoryStream(xmlitem)

        Dim myReader As XmlReader = System.Xml.XmlReader.Create(xmlms)

        xdoc = XDocument.Load(myReader)

        ' A document's Elements() yields only its root element, so this sequence holds one item.
        Dim queryableData = xdoc.Elements().AsQueryable()

        Dim xmlParam As ParameterExpression = Expression.Parameter(GetType(XElement), "xml")

        ' Builds the identity lambda xml => xml, so the query returns the same elements but is
        ' backed by an expression tree.
        Return queryableData.[Select](Of XElement)(Expression.Lambda(Of Func(Of XElement, XElement))(xmlParam, New ParameterExpression() {xmlParam}))

    End Function

End Class

Public Enum ConvertedDataType
    [String] = 0
    [Date] = 1
    [Numeric] = 2
    [Null] = 3
End Enum
