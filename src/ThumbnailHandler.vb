''' <summary>
''' Handles each request by copying the src, width and height query values into a new Thumbnail and
''' calling Draw, setting quality only when that value is non-empty. Because IsReusable returns
''' False, ASP.NET creates a fresh handler for each request.
''' </summary>
Public Class ThumbnailHandler
    Implements IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim thumb As New Thumbnail
        thumb.SetImgSrc(context.Request.QueryString("src"))
        thumb.SetWidth(context.Request.QueryString("width"))
        thumb.SetHeight(context.Request.QueryString("height"))
        If context.Request.QueryString("quality") <> "" Then
            thumb.SetQuality(context.Request.QueryString("quality"))
        End If
        thumb.Draw()
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
