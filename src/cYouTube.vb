' Queries the YouTube GData feed API and turns its Atom XML reply into an array of Result values,
' and separately pulls a token out of the get_video_info reply. VideoSearch picks a feed URL from
' the search string's prefix, then streams the XML once. Each entry element appends a new Result,
' and later elements, their attributes and their text fill in that most recent entry.
' GetSecurityCookie shares no state with the search and returns an empty string on any failure.
Imports System.Xml
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports FLVExtract

Public Class cYouTube

    'Video description structure
    Public Structure Result
        Dim VideoId As String
        Dim Title As String
        Dim Desc As String
        Dim Rating As String
        ''' <summary>
        ''' MP4fmt1 and MP4fmt6 hold the url attribute of media:content elements whose yt:format is
        ''' "1" or "6". Duration holds the seconds attribute of yt:duration.
        ''' </summary>
        Dim MP4fmt1 As String
        Dim MP4fmt6 As String
        Dim Duration As Integer
    End Structure

    'this function searches youtube server for videos
    Function VideoSearch(ByVal searchString As String, ByVal start As Integer, ByVal max As Integer) As Result()
        ' Index of the entry currently being filled. It stays -1 until the first entry element is
        ' read.
        Dim videoFound As Integer = -1

        Dim xmlElement As String = ""

        ' Stays Nothing when the reply contains no entry elements, so callers must handle a
        ' Nothing result.
        Dim videosInfo() As Result = Nothing

        Dim queryUrl As String

        Dim resStream As Stream = Nothing
        Dim webReq As HttpWebRequest = Nothing
        Dim webResp As WebResponse = Nothing

        'youtube video search
        start += 1
        ' The incremented start makes a zero-based start into the API's one-based start-index, so
        ' 0 becomes 1. The Mid offsets skip one character past each prefix: "Feed: top_rated"
        ' yields "top_rated", and "Related: abc" yields "abc".
        If (Left(searchString, 5) = "Feed:") Then
            'get standard feed
            queryUrl = "http://gdata.youtube.com/feeds/api/standardfeeds/" & Mid(searchString, 7) & "?max-results=" & max & "&start-index=" & start & "&racy=include"
        ElseIf (Left(searchString, 8) = "Related:") Then
            'get related videos to selected video
            queryUrl = "http://gdata.youtube.com/feeds/api/videos/" & Mid(searchString, 10) & "/related?max-results=" & max & "&start-index=" & start & "&racy=include"
        Else
            ' Only free-text searches are URL-escaped. Feed names and related video ids are
            ' inserted as given.
            queryUrl = "http://gdata.youtube.com/feeds/api/videos?vq=" & Uri.EscapeDataString(searchString) & "&max-results=" & max & "&start-index=" & start & "&racy=include"
        End If
        'send query
        webReq = HttpWebRequest.Create(queryUrl)
        webReq.Method = "GET"
        webReq.Timeout = 30000
        webReq.AllowAutoRedirect = True
        webResp = webReq.GetResponse
        resStream = webResp.GetResponseStream

        ' The reply is closed in Finally, also when the parsing below throws.
        Try
            'parse youtube reply
            Dim xmlReader = New XmlTextReader(resStream)
            While (xmlReader.Read())
                If (xmlReader.NodeType = XmlNodeType.Element) Then
                    'found new element
                    xmlElement = xmlReader.Name()
                    'check if new video def started
                    If (xmlElement = "entry") Then
                        'adding new video
                        videoFound = videoFound + 1
                        ' The array grows by one slot per entry, keeping the entries already
                        ' filled.
                        ReDim Preserve videosInfo(videoFound)
                    End If
                    'video rating
                    If (xmlElement = "gd:rating") Then
                        videosInfo(videoFound).Rating = xmlReader("average")
                    End If
                    'get video source
                    If xmlElement = "media:content" Then
                        If (xmlReader("yt:format") = "1") Then
                            'medium quality video
                            videosInfo(videoFound).MP4fmt1 = xmlReader("url")
                        End If
                        If (xmlReader("yt:format") = "6") Then
                            'hq quality video
                            videosInfo(videoFound).MP4fmt6 = xmlReader("url")
                        End If
                    End If
                    'duration of video
                    If xmlElement = "yt:duration" Then
                        videosInfo(videoFound).Duration = xmlReader("seconds")
                    End If
                End If
                ' xmlElement still holds the name of the last start element, so a text node is
                ' credited to that element. The videoFound check drops feed-level id and title
                ' text that appears before the first entry.
                If (xmlReader.NodeType = XmlNodeType.Text And videoFound > -1) Then
                    'this is video info
                    If xmlElement = "id" Then
                        'get video id
                        If (InStr(xmlReader.Value, "http://gdata.youtube.com/feeds/api/videos/") > 0) Then
                            ' The id text is a full feed URL, and stripping the prefix leaves the
                            ' bare video id. An id without that prefix throws, and the exception
                            ' leaves the function after the Finally block runs.
                            videosInfo(videoFound).VideoId = Replace(xmlReader.Value, "http://gdata.youtube.com/feeds/api/videos/", "")
                        Else
                            'function can not find video id
                            Throw New Exception("Couldn't extract video id from: " & xmlReader.Value)
                        End If
                    End If

                    'get video Title
                    If xmlElement = "media:title" Then
                        videosInfo(videoFound).Title = xmlReader.Value
                    End If
                    'get video description
                    If xmlElement = "media:description" Then
                        videosInfo(videoFound).Desc = xmlReader.Value
                    End If
                End If
            End While
        Finally
            If (Not (webResp Is Nothing)) Then
                webResp.Close()
            End If

            If (Not (resStream Is Nothing)) Then
                resStream.Close()
            End If
        End Try

        Return videosInfo

    End Function

    'gets youtube security token to download video
    Function GetSecurityCookie(ByVal sVideoId) As String
        ' sVideoId has no declared type and is concatenated into the query as given.
        Dim query As String = "http://www.youtube.com/get_video_info?video_id=" & sVideoId
        Dim tokenPos, i As Integer
        i = 0
        tokenPos = 0
        Dim reader As StreamReader

        Dim webReq As HttpWebRequest = Nothing
        Dim webResp As WebResponse = Nothing
        Try
            'get youtube website to parse security token
            webReq = HttpWebRequest.Create(query)
            webReq.Method = "GET"
            webReq.Timeout = 30000
            webReq.AllowAutoRedirect = True
            webResp = webReq.GetResponse
            reader = New StreamReader(webResp.GetResponseStream)

            Dim result As String = reader.ReadToEnd()
            reader.Close()
            'parse token
            tokenPos = InStr(result, "&token=")
            ' InStr is one-based, so 0 means "&token=" is absent. The thrown exception is caught
            ' below and turns into an empty string.
            If (tokenPos = 0) Then
                Throw New Exception()
            End If
            ' Finds the '&' that ends the token. In "a=1&token=XYZ&b=2", tokenPos is 4, the value
            ' starts at 11, i stops at 14, and Mid returns 3 characters, "XYZ". With no later '&',
            ' i ends at Length+1 and the token runs to the end of the reply.
            For i = tokenPos + 1 To result.Length
                If (Mid(result, i, 1) = "&") Then
                    Exit For
                End If
            Next
            Return Mid(result, tokenPos + "&token=".Length, i - (tokenPos + "&token=".Length))
        Catch ex As Exception
            ' Network failures, a missing token and parse errors all give the same empty string.
            Return ""
        Finally
            'close web handles
            If (Not (webResp Is Nothing)) Then
                webResp.Close()
            End If
        End Try

    End Function

End Class
