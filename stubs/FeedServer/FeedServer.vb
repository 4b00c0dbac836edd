' Stand-in for the feed service behind InstagramReader's URL, which can't be had here.
' Started as "FeedServer <folder> <port>", it listens on http://127.0.0.1:<port>/ only:
' GET /feed answers a JSON array with one post for each .png and .jpg file directly in <folder>,
' sorted by name; GET of any other path answers that file under <folder>, or 404.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Public Module FeedServer

    Public Sub Main(ByVal args() As String)
        Dim sFolder As String = Path.GetFullPath(args(0))
        Dim sBaseURL As String = "http://127.0.0.1:" & args(1) & "/"
        Dim listener As New HttpListener
        listener.Prefixes.Add(sBaseURL)
        listener.Start()
        Console.WriteLine("Serving " & sFolder & " at " & sBaseURL & "feed")

        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim sFile As String = Path.Combine(sFolder, Uri.UnescapeDataString(context.Request.Url.AbsolutePath.TrimStart("/"c)))
            Dim body() As Byte = Nothing
            If context.Request.Url.AbsolutePath = "/feed" Then
                body = Text.Encoding.UTF8.GetBytes(BuildFeed(sFolder, sBaseURL))
                context.Response.ContentType = "application/json"
            ElseIf File.Exists(sFile) Then
                body = File.ReadAllBytes(sFile)
            Else
                context.Response.StatusCode = 404
            End If
            If body IsNot Nothing Then
                context.Response.OutputStream.Write(body, 0, body.Length)
            End If
            context.Response.Close()
        Loop
    End Sub

    Private Function BuildFeed(ByVal sFolder As String, ByVal sBaseURL As String) As String
        Dim posts As New List(Of Object)
        Dim files = Directory.GetFiles(sFolder).
            Where(Function(f) {".png", ".jpg"}.Contains(Path.GetExtension(f).ToLowerInvariant())).
            OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal)

        For Each sFile As String In files
            Dim sName As String = Path.GetFileNameWithoutExtension(sFile)
            posts.Add(New With {
                .id = CStr(posts.Count + 1),
                .created_at = File.GetLastWriteTimeUtc(sFile).ToString("o"),
                .active = True,
                .photo_url = sBaseURL & Uri.EscapeDataString(Path.GetFileName(sFile)),
                .instagram_name = sName,
                .profile_photo_url = sBaseURL & "profiles/" & Uri.EscapeDataString(sName) & ".png"})
        Next

        Return JsonConvert.SerializeObject(posts)
    End Function

End Module
