' Stand-in for the TIFF codec and metadata part of the Atalasoft imaging SDK, which is commercial
' and not served here: only the members that ImageRedactions calls. It hands the TIFF work to
' BitMiracle.LibTiff.NET. Save rewrites the directory of each image whose tags were added to, so
' the other tags and the image data stay as they were. LibTiff can replace a tag but not drop one,
' so Remove takes effect when a tag of the same ID is added, as ImageRedactions does.
Imports BitMiracle.LibTiff.Classic
Imports Atalasoft.Imaging.Metadata

Namespace Global.Atalasoft.Imaging.Metadata

    Public Enum TiffTagID
        XmpBlock = 700
    End Enum

End Namespace

Namespace Global.Atalasoft.Imaging.Codec.Tiff

    Public Class TiffTag

        Public ReadOnly Property ID As TiffTagID
        Public ReadOnly Property Data As Byte()

        Public Sub New(ByVal id As TiffTagID, ByVal data As Byte())
            Me.ID = id
            Me.Data = data
        End Sub

    End Class

    Public Class TiffTagCollection

        Private ReadOnly mFile As TiffFile
        Private ReadOnly mDirectory As Short
        Friend ReadOnly Added As New List(Of TiffTag)

        Friend Sub New(ByVal file As TiffFile, ByVal directory As Short)
            mFile = file
            mDirectory = directory
        End Sub

        ''' <summary>
        ''' A tag added since the file was read, else the tag as the file holds it, else Nothing.
        ''' </summary>
        Public Function LookupTag(ByVal id As TiffTagID) As TiffTag
            Dim tag As TiffTag = Added.FirstOrDefault(Function(t) t.ID = id)
            If tag IsNot Nothing Then Return tag

            Using tif As BitMiracle.LibTiff.Classic.Tiff = mFile.Open("r")
                tif.SetDirectory(mDirectory)
                Dim value As FieldValue() = tif.GetField(CType(id, BitMiracle.LibTiff.Classic.TiffTag))
                If value Is Nothing Then Return Nothing
                Return New TiffTag(id, value(1).GetBytes())
            End Using
        End Function

        Public Sub Remove(ByVal tag As TiffTag)
            Added.Remove(tag)
        End Sub

        Public Sub Add(ByVal tag As TiffTag)
            Added.Add(tag)
        End Sub

    End Class

    Public Class TiffImage

        Public ReadOnly Property Tags As TiffTagCollection

        Friend Sub New(ByVal tags As TiffTagCollection)
            Me.Tags = tags
        End Sub

    End Class

    Public Class TiffFile

        Private mData As Byte()

        Public ReadOnly Property Images As New List(Of TiffImage)

        Public Sub Read(ByVal stream As Stream)
            Dim ms As New MemoryStream
            stream.CopyTo(ms)
            mData = ms.ToArray()

            Images.Clear()
            Using tif As BitMiracle.LibTiff.Classic.Tiff = Open("r")
                For i As Short = 0 To CShort(tif.NumberOfDirectories() - 1)
                    Images.Add(New TiffImage(New TiffTagCollection(Me, i)))
                Next
            End Using
        End Sub

        Friend Function Open(ByVal mode As String, Optional ByVal stream As MemoryStream = Nothing) As BitMiracle.LibTiff.Classic.Tiff
            Return BitMiracle.LibTiff.Classic.Tiff.ClientOpen("tiff", mode, If(stream, New MemoryStream(mData, False)), New TiffStream())
        End Function

        Public Sub Save(ByVal filename As String)
            Dim ms As New MemoryStream
            ms.Write(mData, 0, mData.Length)
            ms.Position = 0

            Using tif As BitMiracle.LibTiff.Classic.Tiff = Open("r+", ms)
                For i As Short = 0 To CShort(Images.Count - 1)
                    If Images(i).Tags.Added.Count > 0 Then
                        tif.SetDirectory(i)
                        For Each tag As TiffTag In Images(i).Tags.Added
                            tif.SetField(CType(tag.ID, BitMiracle.LibTiff.Classic.TiffTag), tag.Data.Length, tag.Data)
                        Next
                        tif.RewriteDirectory()
                    End If
                Next
            End Using

            File.WriteAllBytes(filename, ms.ToArray())
        End Sub

    End Class

End Namespace
