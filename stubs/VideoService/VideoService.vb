' Stand-in for the video service (gdata feeds, get_video_info, get_video and thumbnails), a
' server that can't be had here. It listens on 127.0.0.1 as the HTTP proxy that the program is
' pointed at by the http_proxy setting, so the program keeps its URLs. Its catalogue is
' catalogue.txt beside it, its media the .flv files in media/.
' Run: mono VideoService.exe [port]   (8480 when no port is given)
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Xml

Public Module VideoService

    Private Class Video
        Public Id, Title, Description, Rating As String
        Public Seconds As Integer
        Public Feeds, Tags, Formats As String()
        Public Media As String
    End Class

    Private ReadOnly secret As String = Guid.NewGuid().ToString()
    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private catalogue As List(Of Video)

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8480)
        catalogue = New List(Of Video)
        For Each line As String In File.ReadAllLines(Path.Combine(folder, "catalogue.txt"))
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim f As String() = line.Split("|"c)
            catalogue.Add(New Video With {.Id = f(0), .Title = f(1), .Description = f(2), .Rating = f(3),
                .Seconds = CInt(f(4)), .Feeds = f(5).Split(","c), .Tags = f(6).Split(","c),
                .Formats = f(7).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries), .Media = f(8)})
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("VideoService listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            ThreadPool.QueueUserWorkItem(AddressOf Serve, client)
        Loop
    End Sub

    Private Sub Serve(ByVal state As Object)
        Using client As TcpClient = CType(state, TcpClient), stream As NetworkStream = client.GetStream()
            Try
                Dim head As String() = ReadHead(stream).Split(New String() {vbCrLf}, StringSplitOptions.None)
                Dim target As String = head(0).Split(" "c)(1)
                If Not target.StartsWith("http://") Then ' asked directly, not as a proxy
                    Dim host As String = head.First(Function(h) h.ToLowerInvariant().StartsWith("host:")).Substring(5).Trim()
                    target = "http://" & host & target
                End If
                Answer(stream, New Uri(target))
            Catch ex As IOException
                ' the program closed the connection, as on an aborted Save
            End Try
        End Using
    End Sub

    Private Function ReadHead(ByVal stream As Stream) As String
        Dim head As New StringBuilder
        Do Until head.Length >= 4 AndAlso head.ToString(head.Length - 4, 4) = vbCrLf & vbCrLf
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Throw New IOException("request ended early")
            head.Append(ChrW(b))
        Loop
        Return head.ToString()
    End Function

    Private Sub Answer(ByVal stream As Stream, ByVal url As Uri)
        Dim query As Dictionary(Of String, String) = ParseQuery(url.Query)
        Dim parts As String() = url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim video As Video = Nothing
        Dim id As String = Value(query, "video_id")

        Select Case url.Host
            Case "gdata.youtube.com"
                If url.AbsolutePath = "/feeds/api/videos" Then
                    Dim words As String() = Value(query, "vq").ToLowerInvariant().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Feed(stream, query, catalogue.Where(Function(v) words.All(Function(w) (v.Title & " " & v.Description).ToLowerInvariant().Contains(w))))
                ElseIf parts.Length = 4 AndAlso parts(2) = "standardfeeds" Then
                    Feed(stream, query, catalogue.Where(Function(v) v.Feeds.Contains(parts(3))))
                ElseIf parts.Length = 5 AndAlso parts(4) = "related" Then
                    video = Find(parts(3))
                    Feed(stream, query, catalogue.Where(Function(v) video IsNot Nothing AndAlso v IsNot video AndAlso v.Tags.Intersect(video.Tags).Any()))
                Else
                    Reply(stream, 404, "text/plain", Encoding.ASCII.GetBytes("not found"))
                End If
            Case "img.youtube.com"
                If parts.Length = 3 AndAlso parts(2) = "default.jpg" Then video = Find(parts(1))
                If video Is Nothing Then
                    Reply(stream, 404, "text/plain", Encoding.ASCII.GetBytes("no such thumbnail"))
                Else
                    ' The picture is drawn here as a flat colour taken from the hash of the id,
                    ' with the id written on a white strip, where img.youtube.com's default.jpg is
                    ' a still taken from the video itself.
                    Reply(stream, 200, "image/jpeg", Thumbnail(video))
                End If
            Case "www.youtube.com"
                video = Find(id)
                If url.AbsolutePath = "/get_video_info" AndAlso video IsNot Nothing Then
                    ' Only status, token, video_id and length_seconds are returned here, where the
                    ' real get_video_info reply also carried many other fields, such as the title
                    ' and the author.
                    Reply(stream, 200, "text/plain", Encoding.ASCII.GetBytes("status=ok&token=" & Token(id) & "&video_id=" & id & "&length_seconds=" & video.Seconds))
                ElseIf url.AbsolutePath = "/get_video_info" Then
                    Reply(stream, 200, "text/plain", Encoding.ASCII.GetBytes("status=fail&errorcode=100&reason=Video+not+found"))
                ElseIf url.AbsolutePath = "/get_video" AndAlso video IsNot Nothing AndAlso Value(query, "t") = Token(id) Then
                    Reply(stream, 200, "video/x-flv", File.ReadAllBytes(Path.Combine(folder, "media", video.Media)))
                Else
                    Reply(stream, 403, "text/plain", Encoding.ASCII.GetBytes("forbidden"))
                End If
            Case Else
                Reply(stream, 404, "text/plain", Encoding.ASCII.GetBytes("unknown host " & url.Host))
        End Select
    End Sub

    Private Function Find(ByVal id As String) As Video
        Return catalogue.FirstOrDefault(Function(v) v.Id = id)
    End Function

    Private Function Value(ByVal query As Dictionary(Of String, String), ByVal name As String, Optional ByVal missing As String = "") As String
        Dim found As String = Nothing
        Return If(query.TryGetValue(name, found), found, missing)
    End Function

    Private Function ParseQuery(ByVal query As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each pair As String In query.TrimStart("?"c).Split("&"c)
            Dim i As Integer = pair.IndexOf("="c)
            If i > 0 Then result(pair.Substring(0, i)) = Uri.UnescapeDataString(pair.Substring(i + 1).Replace("+", " "))
        Next
        Return result
    End Function

    Private Function Token(ByVal id As String) As String
        Using sha As SHA1 = SHA1.Create()
            Dim hash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(secret & id))
            Return BitConverter.ToString(hash, 0, 12).Replace("-", "")
        End Using
    End Function

    ''' <summary>The Atom feed of entries start-index to start-index + max-results - 1.</summary>
    Private Sub Feed(ByVal stream As Stream, ByVal query As Dictionary(Of String, String), ByVal videos As IEnumerable(Of Video))
        Const ATOM = "http://www.w3.org/2005/Atom", MEDIA = "http://search.yahoo.com/mrss/"
        Const GD = "http://schemas.google.com/g/2005", YT = "http://gdata.youtube.com/schemas/2007"
        Dim start As Integer = CInt(Value(query, "start-index", "1"))
        Dim max As Integer = CInt(Value(query, "max-results", "25"))
        Dim body As New MemoryStream
        Using x As XmlWriter = XmlWriter.Create(body, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
            x.WriteStartElement("feed", ATOM)
            x.WriteAttributeString("xmlns", "media", Nothing, MEDIA)
            x.WriteAttributeString("xmlns", "gd", Nothing, GD)
            x.WriteAttributeString("xmlns", "yt", Nothing, YT)
            x.WriteElementString("id", ATOM, "http://gdata.youtube.com/feeds/api/videos")
            x.WriteElementString("title", ATOM, "Videos")
            For Each v As Video In videos.Skip(start - 1).Take(max)
                ' Each entry carries only an id, the titles, the description, the content links,
                ' the duration and the rating, where real gdata entries also held publish dates,
                ' author, links and other elements.
                x.WriteStartElement("entry", ATOM)
                x.WriteElementString("id", ATOM, "http://gdata.youtube.com/feeds/api/videos/" & v.Id)
                x.WriteElementString("title", ATOM, v.Title)
                x.WriteStartElement("group", MEDIA)
                x.WriteElementString("title", MEDIA, v.Title)
                x.WriteElementString("description", MEDIA, v.Description)
                For Each fmt As String In v.Formats
                    x.WriteStartElement("content", MEDIA)
                    x.WriteAttributeString("url", "rtsp://rtsp.youtube.com/" & v.Id & "/" & fmt & "/video.3gp")
                    x.WriteAttributeString("type", "video/3gpp")
                    x.WriteAttributeString("format", YT, fmt)
                    x.WriteEndElement()
                Next
                x.WriteStartElement("duration", YT)
                x.WriteAttributeString("seconds", CStr(v.Seconds))
                x.WriteEndElement()
                x.WriteEndElement() ' media:group
                x.WriteStartElement("rating", GD)
                x.WriteAttributeString("average", v.Rating)
                x.WriteEndElement()
                x.WriteEndElement() ' entry
            Next
            x.WriteEndElement()
        End Using
        Reply(stream, 200, "application/atom+xml", body.ToArray())
    End Sub

    Private Function Thumbnail(ByVal video As Video) As Byte()
        Dim hue As Integer = video.Id.GetHashCode() And &HFFFFFF
        Using picture As New Bitmap(130, 97), g As Graphics = Graphics.FromImage(picture), body As New MemoryStream
            g.Clear(Color.FromArgb(&HFF000000 Or hue))
            g.FillRectangle(Brushes.White, 0, 77, 130, 20)
            g.DrawString(video.Id, SystemFonts.DefaultFont, Brushes.Black, 2, 80)
            picture.Save(body, Imaging.ImageFormat.Jpeg)
            Return body.ToArray()
        End Using
    End Function

    ''' <summary>Sends the body in small pieces, as a server on a slow line would.</summary>
    Private Sub Reply(ByVal stream As Stream, ByVal status As Integer, ByVal type As String, ByVal body As Byte())
        Dim head As String = "HTTP/1.1 " & status & " " & CType(status, HttpStatusCode).ToString() & vbCrLf &
            "Content-Type: " & type & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
        stream.Write(Encoding.ASCII.GetBytes(head), 0, head.Length)
        For offset As Integer = 0 To body.Length - 1 Step 2048
            stream.Write(body, offset, Math.Min(2048, body.Length - offset))
            If type = "video/x-flv" Then Thread.Sleep(20)
        Next
    End Sub
End Module
