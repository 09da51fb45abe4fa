''' <summary>
''' A stand-in for the news site that Caldavia reads, for machines that cannot reach it: it serves
''' the WordPress posts feed, GET /wp-json/wp/v2/posts/?per_page=N&amp;page=N&amp;categories_exclude=ID,
''' on http://localhost:5080/ from posts.json beside it, in that file's order.
''' </summary>
Module NewsSite

    Private ReadOnly posts As JsonElement = JsonDocument.Parse(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "posts.json"))).RootElement

    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:5080/")
        listener.Start()
        Console.WriteLine("The news site's stand-in listens on http://localhost:5080/")
        Do
            Dim context = listener.GetContext()
            Dim body = Encoding.UTF8.GetBytes(Answer(context.Request, context.Response))
            context.Response.ContentType = "application/json; charset=UTF-8"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' One page of the posts outside the excluded categories; a page past the last answers 400 with
    ''' rest_post_invalid_page_number, as WordPress does.
    ''' </summary>
    Private Function Answer(request As HttpListenerRequest, response As HttpListenerResponse) As String
        If request.HttpMethod <> "GET" OrElse request.Url.AbsolutePath.TrimEnd("/"c) <> "/wp-json/wp/v2/posts" Then
            response.StatusCode = 404
            Return "{""code"":""rest_no_route"",""data"":{""status"":404}}"
        End If
        Dim excluded = If(request.QueryString("categories_exclude"), "").Split(","c)
        Dim kept = posts.EnumerateArray().Where(
            Function(post) Not post.GetProperty("categories").EnumerateArray().Any(Function(id) excluded.Contains(id.ToString()))).ToList()
        Dim perPage = CInt(If(request.QueryString("per_page"), "10"))
        Dim skip = (CInt(If(request.QueryString("page"), "1")) - 1) * perPage
        If kept.Count > 0 AndAlso skip >= kept.Count Then
            response.StatusCode = 400
            Return "{""code"":""rest_post_invalid_page_number"",""message"":""The page number is past the last page."",""data"":{""status"":400}}"
        End If
        Return JsonSerializer.Serialize(kept.Skip(skip).Take(perPage))
    End Function

End Module
