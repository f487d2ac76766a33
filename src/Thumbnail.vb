Imports System.Drawing
Imports System.Web
Public Class Thumbnail

    ''' <summary>
    ''' Zero means unset, and Draw computes an unset dimension from the other one and the source
    ''' aspect ratio.
    ''' </summary>
    Private Width As Integer = 0
    Private Height As Integer = 0
    Private ImgSrc As String
    Private Quality As Integer = 90
    
    Public Sub SetImgSrc(ByVal thisImgSrc As String)
        ImgSrc = thisImgSrc
    End Sub
    
    ''' <summary>
    ''' CInt rounds a fractional string to the nearest integer, with halves going to the even
    ''' number, and throws on non-numeric text.
    ''' </summary>
    Public Sub SetWidth(ByVal thisWidth As String)
        Width = CInt(thisWidth)
    End Sub

    Public Sub SetHeight(ByVal thisHeight As String)
        Height = CInt(thisHeight)
    End Sub

    Public Sub SetQuality(ByVal thisQuality As Integer)
        Quality = thisQuality
    End Sub

    Public Sub Draw()

        ' When both dimensions are zero, nothing is written to the response.
        If Width <> 0 Or Height <> 0 Then
                     
            ' ImgSrc is a virtual path resolved against the current web application, so this needs
            ' an active HTTP request.
            Using img As image = image.FromFile(httpcontext.current.server.mappath(ImgSrc))
            
                Dim imgType As Object
                imgType = img.RawFormat

                If Width = 0 Then
                    ' For an 800x600 source with Height 150, Width becomes 800*150/600 = 200, and
                    ' the field keeps this value for later calls.
                    Width = CInt(img.Width * Height / img.Height)
                End If

                If Height = 0 Then
                    Height = CInt(img.Height * Width / img.Width)
                End If

                Using bmp As Bitmap = New Bitmap(img, Width, Height)

                    Dim jgpEncoder As Imaging.ImageCodecInfo
                    httpcontext.current.response.contenttype = "image/jpeg"
                    Dim myEncoders() As Imaging.ImageCodecInfo
                    myEncoders = Imaging.ImageCodecInfo.GetImageEncoders()
                    Dim myEncoderInfo As Imaging.ImageCodecInfo

                    ' The loop does not stop early, so the last JPEG encoder found is the one
                    ' used.
                    For Each myEncoderInfo In myEncoders
                        If myEncoderInfo.MimeType = "image/jpeg" Then
                            jgpEncoder = myEncoderInfo
                        End If
                    Next

                    Dim myEncoderParameters As New Imaging.EncoderParameters
                    ' The parameterless EncoderParameters holds one slot, which carries the
                    ' quality level as a Long.
                    myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, CLng(Quality))

                    bmp.Save(httpcontext.current.response.outputstream, jgpEncoder, myEncoderParameters)

                End Using
            End Using
        End If

    End Sub
 
End Class
