' Stand-in for the annotation part of the Atalasoft imaging SDK, which is commercial and not served
' here: only the members that ImageRedactions calls. The controller keeps layers of rectangle
' annotations, and the XMP formatter writes their bounds and fill colours into an XMP packet.
Imports System.Globalization

Namespace Global.Atalasoft.Annotate

    Public Class AnnotationBrush

        Public ReadOnly Property Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub

    End Class

End Namespace

Namespace Global.Atalasoft.Annotate.UI

    Public Class RectangleAnnotation

        Public ReadOnly Property Bounds As RectangleF
        Public ReadOnly Property Fill As AnnotationBrush

        ''' <summary>
        ''' The outline pen is not recorded: the packet holds the bounds and the fill alone.
        ''' </summary>
        Public Sub New(ByVal bounds As RectangleF, ByVal fill As AnnotationBrush, ByVal outline As Object)
            Me.Bounds = bounds
            Me.Fill = fill
        End Sub

    End Class

    Public Class LayerAnnotation

        Public ReadOnly Property Items As New List(Of RectangleAnnotation)

    End Class

    Public Class AnnotationController
        Implements IDisposable

        Public ReadOnly Property Layers As New List(Of LayerAnnotation)
        Public Property CurrentLayer As LayerAnnotation

        Public Function Save(ByVal formatter As Formatters.XmpFormatter) As Byte()
            Return formatter.Serialize(Layers)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Layers.Clear()
            CurrentLayer = Nothing
        End Sub

    End Class

End Namespace

Namespace Global.Atalasoft.Annotate.Formatters

    Public Class XmpFormatter

        Public Const AnnotationNamespace As String = "urn:tallelor:annotations"

        ''' <summary>
        ''' True wraps the XMP metadata in an xpacket header and trailer, as a TIFF's XMP tag holds it.
        ''' </summary>
        Public Property CreateXmpPacket As Boolean

        Friend Function Serialize(ByVal layers As List(Of UI.LayerAnnotation)) As Byte()
            Dim x As XNamespace = "adobe:ns:meta/"
            Dim rdf As XNamespace = "http://www.w3.org/1999/02/22-rdf-syntax-ns#"
            Dim ann As XNamespace = AnnotationNamespace

            Dim meta As New XElement(x + "xmpmeta", New XAttribute(XNamespace.Xmlns + "x", x.NamespaceName),
                New XElement(rdf + "RDF", New XAttribute(XNamespace.Xmlns + "rdf", rdf.NamespaceName),
                    New XElement(rdf + "Description", New XAttribute(rdf + "about", ""), New XAttribute(XNamespace.Xmlns + "ann", ann.NamespaceName),
                        From layer In layers Select New XElement(ann + "Layer",
                            From item In layer.Items Select New XElement(ann + "Rectangle",
                                New XAttribute("x", item.Bounds.X.ToString(CultureInfo.InvariantCulture)),
                                New XAttribute("y", item.Bounds.Y.ToString(CultureInfo.InvariantCulture)),
                                New XAttribute("width", item.Bounds.Width.ToString(CultureInfo.InvariantCulture)),
                                New XAttribute("height", item.Bounds.Height.ToString(CultureInfo.InvariantCulture)),
                                New XAttribute("fill", "#" & item.Fill.Color.ToArgb().ToString("X8")))))))

            Dim packet As String = meta.ToString(SaveOptions.DisableFormatting)
            If CreateXmpPacket Then
                packet = "<?xpacket begin=""" & ChrW(&HFEFF) & """ id=""W5M0MpCehiHzreSzNTczkc9d""?>" & packet & "<?xpacket end=""w""?>"
            End If
            Return System.Text.Encoding.UTF8.GetBytes(packet)
        End Function

    End Class

End Namespace
