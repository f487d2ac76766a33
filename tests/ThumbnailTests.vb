''' <summary>
''' Tests a locally served thumbnail handler. It writes an 80x40 PNG, then checks that the returned
''' JPEGs scale to a given width or height, take the exact size when both are given, shrink at low
''' quality, and come back empty without size parameters.
''' </summary>
Public Class ThumbnailTests

    Private Function Fetch(ByVal query As String) As Byte()
        Return New WebClient().DownloadData("http://127.0.0.1:8080/Thumbnail.ashx?src=test.png" & query)
    End Function

    Private Function SizeOf(ByVal query As String) As Size
        Dim img As Image = Image.FromStream(New IO.MemoryStream(Fetch(query)))
        Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
        Return img.Size
    End Function

    <Fact>
    Public Sub ServesResizedJpeg()
        Dim bmp As New Bitmap(80, 40)
        For x As Integer = 0 To 79
            bmp.SetPixel(x, x \ 2, Color.White)
        Next
        bmp.Save("../../../../src/test.png", Imaging.ImageFormat.Png)
        Assert.Equal(New Size(40, 20), SizeOf("&width=40"))
        ' Height 10 on the 2:1 source gives width 20.
        Assert.Equal(New Size(20, 10), SizeOf("&height=10"))
        Assert.Equal(New Size(30, 30), SizeOf("&width=30&height=30"))
        Assert.True(Fetch("&width=80&quality=10").Length < Fetch("&width=80").Length)
        Assert.Empty(Fetch(""))
    End Sub

End Class
