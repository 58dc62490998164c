' Replacement for the outside FLV extraction library (FLVExtract), which no registry serves.
' Written from the FLV file format: it reads the header and the tags and writes the payload of
' each MP3 audio tag, in order, to the same path with the extension .mp3.
Imports System.Collections.Generic
Imports System.IO

Public Class FLVFile
    Implements IDisposable

    Private Const TAG_AUDIO As Integer = 8
    Private Const SOUND_MP3 As Integer = 2

    Private ReadOnly path As String
    Private ReadOnly input As FileStream

    Public Sub New(ByVal path As String)
        Me.path = path
        input = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
    End Sub

    ''' <summary>
    ''' Only audio is written; the video and time-code flags are accepted and left alone. Throws
    ''' before writing anything when the file is not an FLV or its audio is not MP3.
    ''' </summary>
    Public Sub ExtractStreams(ByVal extractAudio As Boolean, ByVal extractVideo As Boolean, ByVal extractTimeCodes As Boolean)
        Dim frames As New List(Of Byte())
        Dim header As Byte() = ReadBytes(9)
        If header(0) <> AscW("F"c) OrElse header(1) <> AscW("L"c) OrElse header(2) <> AscW("V"c) Then
            Throw New InvalidDataException("Not an FLV file: " & path)
        End If
        input.Position = ReadUInt(header, 5, 4) + 4 ' skips the header and PreviousTagSize0

        Do While input.Position < input.Length
            Dim tag As Byte() = ReadBytes(11)
            Dim data As Byte() = ReadBytes(CInt(ReadUInt(tag, 1, 3)))
            ReadBytes(4) ' PreviousTagSize
            If (tag(0) And &H1F) = TAG_AUDIO AndAlso data.Length > 0 Then
                If data(0) >> 4 <> SOUND_MP3 Then
                    Throw New InvalidDataException("Audio is not MP3 in " & path)
                End If
                Dim frame(data.Length - 2) As Byte
                Array.Copy(data, 1, frame, 0, frame.Length)
                frames.Add(frame)
            End If
        Loop
        If frames.Count = 0 Then Throw New InvalidDataException("No MP3 audio in " & path)

        If extractAudio Then
            Using output As New FileStream(System.IO.Path.ChangeExtension(path, ".mp3"), FileMode.Create, FileAccess.Write)
                For Each frame As Byte() In frames
                    output.Write(frame, 0, frame.Length)
                Next
            End Using
        End If
    End Sub

    Private Function ReadBytes(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim n As Integer = input.Read(buffer, done, count - done)
            If n = 0 Then Throw New EndOfStreamException("FLV file ends inside a tag: " & path)
            done += n
        Loop
        Return buffer
    End Function

    Private Shared Function ReadUInt(ByVal bytes As Byte(), ByVal offset As Integer, ByVal count As Integer) As Long
        Dim value As Long = 0
        For i As Integer = offset To offset + count - 1
            value = (value << 8) Or bytes(i)
        Next
        Return value
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        input.Dispose()
    End Sub
End Class
