' Stand-in for DevExpress.Utils.ImageCollection and ImageCollectionStreamer, written from the calls
' in frmFileVirtualBook.Designer.vb: the images come from the form's .resx through a ResXFileRef of
' ImageCollectionStreamer, which is built from a stream holding one image.
Namespace DevExpress.Utils

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Images As New ImageCollectionImages
        Private streamer As ImageCollectionStreamer

        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return streamer
            End Get
            Set(value As ImageCollectionStreamer)
                streamer = value
                Images.Clear()
                If value IsNot Nothing Then Images.AddRange(value.Images)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The images of an ImageCollection, with a key name per position.</summary>
    Public Class ImageCollectionImages
        Inherits List(Of Image)
        Private ReadOnly keys As New List(Of String)

        ''' <summary>Names the image at index; the name is kept even when no image is there yet.</summary>
        Public Sub SetKeyName(index As Integer, name As String)
            While keys.Count <= index
                keys.Add("")
            End While
            keys(index) = name
        End Sub
    End Class

    Public Class ImageCollectionStreamer
        Friend ReadOnly Images As New List(Of Image)

        ''' <summary>Reads one image from the stream (a copy, so the stream may be closed afterwards).</summary>
        Public Sub New(stream As IO.Stream)
            Using img = Image.FromStream(stream)
                Images.Add(New Bitmap(img))
            End Using
        End Sub
    End Class

End Namespace
