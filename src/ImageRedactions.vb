' Adds a black rectangle annotation for each given rectangle to a fresh annotation controller,
' serializes the annotations as an XMP packet, and stores that packet in the XmpBlock tag of the
' first image in the TIFF file, saving over the original path.
Imports System.Linq
Imports ConversionStorage
Imports Atalasoft.Annotate.UI
Imports Atalasoft.Annotate
Imports System.IO
Imports Atalasoft.Imaging.Metadata
Imports Atalasoft.Imaging.Codec.Tiff
Imports Atalasoft.Annotate.Formatters

Public Class ImageRedactions
    Public Sub EmbedRedactions(ByVal filename As String, ByVal rectList As List(Of Rectangle))
        Using controller As AnnotationController = New AnnotationController
            Dim annotation As RectangleAnnotation
            Dim brush As New AnnotationBrush(Color.Black)
            Dim xmp As New XmpFormatter()
            xmp.CreateXmpPacket = True


            ' A layer must exist and be current before items can be added below.
            If controller.Layers.Count = 0 Then
                controller.Layers.Add(New LayerAnnotation)
            End If

            If controller.CurrentLayer Is Nothing Then
                controller.CurrentLayer = controller.Layers(0)
            End If


            For Each rect As Rectangle In rectList
                annotation = New RectangleAnnotation(rect, brush, Nothing)
                controller.CurrentLayer.Items.Add(annotation)
            Next

            ' The file is written only when the current layer holds at least one item.
            If controller.CurrentLayer.Items.Count > 0 Then

                Dim tFile As New TiffFile

                Dim data() As Byte
                ' The whole file is read into memory so this stream is closed before the TIFF is
                ' saved back to the same path.
                Using fs As New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
                    Using reader As New BinaryReader(fs)
                        data = reader.ReadBytes(fs.Length)
                    End Using
                End Using

                Dim ms As New MemoryStream(data)
                tFile.Read(ms)

                Dim tag As TiffTag = tFile.Images(0).Tags.LookupTag(TiffTagID.XmpBlock)

                ' An existing XMP tag is removed first, so the saved image carries only the new
                ' packet.
                If Not tag Is Nothing Then
                    tFile.Images(0).Tags.Remove(tag)
                End If

                tag = New TiffTag(TiffTagID.XmpBlock, controller.Save(xmp))


                tFile.Images(0).Tags.Add(tag)
                tFile.Save(filename)
            End If

        End Using
    End Sub
End Class
