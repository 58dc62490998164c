' Fetches the body of a URL into memory with an HTTP GET that has a 10-second timeout, copying the
' response through a 4096-byte buffer into a new MemoryStream. Any exception during the request or
' the copy makes it return Nothing instead of a partial stream. On success the stream's position
' is left at the end of the written data.
Imports System.IO

Public Class cUtility

    'downloads a file from internet and returns it as memorystream
    Function MemoryStreamDownload(ByVal Url As String) As MemoryStream
        Dim xrequest As System.Net.HttpWebRequest = Nothing
        Dim xresponse As System.Net.WebResponse = Nothing
        Dim xstreamResponse As Stream = Nothing
        Dim bytes As Integer
        Dim totBytes As Integer
        Dim ret As MemoryStream = Nothing

        Try
            xrequest = System.Net.WebRequest.Create(Url)
            xrequest.Method = "GET"
            xrequest.Timeout = 10000
            xresponse = xrequest.GetResponse
            xstreamResponse = xresponse.GetResponseStream

            'now translate from web to memory
            ret = New MemoryStream
            Dim array(4095) As Byte
            Dim contentLength As Long = xresponse.ContentLength
            Dim count As Integer

            bytes = 0
            totBytes = 0

            Do
                count = array.Length
                ' When the server sends a Content-Length, each read is capped at the bytes still
                ' expected. For example, with 5000 expected, the reads ask for 4096, then 904,
                ' then count becomes 0 and the loop exits. With an unknown length (-1), it reads
                ' until Read returns 0.
                If contentLength >= 0 AndAlso contentLength - totBytes < count Then
                    count = CInt(contentLength - totBytes)
                End If
                If count <= 0 Then Exit Do
                bytes = xstreamResponse.Read(array, 0, count)
                'save to memorystream
                If bytes > 0 Then ret.Write(array, 0, bytes)
                totBytes = totBytes + bytes
            Loop Until bytes = 0
        Catch ex As Exception
            'file download failed, return nothing
            ret = Nothing
        Finally
            ' The response stream and response are closed whether the copy succeeded or threw.
            If Not IsNothing(xstreamResponse) Then xstreamResponse.Close()
            If Not IsNothing(xresponse) Then xresponse.Close()
        End Try
        Return ret
    End Function

End Class
