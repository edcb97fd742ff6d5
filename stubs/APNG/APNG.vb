' Stand-in for the outside APNG reader SprinterPublishing.APNG (no package serves it), written from
' clsGifAnimator's calls: Load reads an animated PNG's own chunks (IHDR, acTL, fcTL, IDAT, fdAT)
' and turns each embedded frame into a plain PNG image; NumEmbeddedPNG counts them, Item(i) is
' frame i at its own size and ToBitmap(i) is frame i placed at its offset on the full canvas.
Public Class APNG

    Private ReadOnly Signature As Byte() = {137, 80, 78, 71, 13, 10, 26, 10}
    Private myFrames As New List(Of Bitmap)
    Private myOffsets As New List(Of Point)
    Private myCanvas As Size

    Public ReadOnly Property NumEmbeddedPNG As Integer
        Get
            Return myFrames.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Bitmap
        Get
            Return myFrames(index)
        End Get
    End Property

    Public Function ToBitmap(index As Integer) As Bitmap
        Dim bmp As New Bitmap(myCanvas.Width, myCanvas.Height, Imaging.PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(myFrames(index), New Rectangle(myOffsets(index), myFrames(index).Size))
        End Using
        Return bmp
    End Function

    Public Sub Load(path As String)
        Dim data As Byte() = File.ReadAllBytes(path)
        For i As Integer = 0 To 7
            If data(i) <> Signature(i) Then Throw New InvalidDataException("Not a PNG file: " & path)
        Next
        myFrames.Clear() : myOffsets.Clear()
        Dim ihdr As Byte() = Nothing
        Dim lead As New List(Of Byte())   ' chunks before the first image data (PLTE, tRNS, ...)
        Dim frameHeader As Byte() = Nothing ' the fcTL of the frame being gathered
        Dim frameData As New List(Of Byte())
        Dim pos As Integer = 8
        While pos + 8 <= data.Length
            Dim len As Integer = ReadInt(data, pos)
            Dim type As String = Text.Encoding.ASCII.GetString(data, pos + 4, 4)
            Dim body(len - 1) As Byte
            Array.Copy(data, pos + 8, body, 0, len)
            pos += 12 + len
            Select Case type
                Case "IHDR"
                    ihdr = body
                    myCanvas = New Size(ReadInt(body, 0), ReadInt(body, 4))
                Case "fcTL"
                    AddFrame(ihdr, lead, frameHeader, frameData)
                    frameHeader = body
                Case "IDAT"
                    ' An IDAT with no fcTL before it is the default image, not a frame.
                    If frameHeader IsNot Nothing Then frameData.Add(body)
                Case "fdAT"
                    Dim part(len - 5) As Byte
                    Array.Copy(body, 4, part, 0, len - 4)
                    frameData.Add(part)
                Case "IEND"
                    Exit While
                Case "acTL"
                Case Else
                    If frameHeader Is Nothing AndAlso frameData.Count = 0 Then lead.Add(WriteChunk(type, body))
            End Select
        End While
        AddFrame(ihdr, lead, frameHeader, frameData)
    End Sub

    ' Builds one plain PNG from a frame's fcTL and image data and decodes it.
    Private Sub AddFrame(ihdr As Byte(), lead As List(Of Byte()), frameHeader As Byte(), frameData As List(Of Byte()))
        If frameHeader Is Nothing OrElse frameData.Count = 0 Then Exit Sub
        Dim hdr As Byte() = CType(ihdr.Clone(), Byte())
        Array.Copy(frameHeader, 4, hdr, 0, 8) ' the frame's width and height
        Using ms As New MemoryStream
            ms.Write(Signature, 0, 8)
            Dim c As Byte() = WriteChunk("IHDR", hdr)
            ms.Write(c, 0, c.Length)
            For Each c In lead
                ms.Write(c, 0, c.Length)
            Next
            For Each part As Byte() In frameData
                c = WriteChunk("IDAT", part)
                ms.Write(c, 0, c.Length)
            Next
            c = WriteChunk("IEND", New Byte() {})
            ms.Write(c, 0, c.Length)
            ms.Position = 0
            Using img As Image = Image.FromStream(ms)
                myFrames.Add(New Bitmap(img))
            End Using
        End Using
        myOffsets.Add(New Point(ReadInt(frameHeader, 12), ReadInt(frameHeader, 16)))
        frameData.Clear()
    End Sub

    Private Shared Function ReadInt(b As Byte(), at As Integer) As Integer
        Return (CInt(b(at)) << 24) Or (CInt(b(at + 1)) << 16) Or (CInt(b(at + 2)) << 8) Or b(at + 3)
    End Function

    Private Shared Function WriteChunk(type As String, body As Byte()) As Byte()
        Dim chunk(body.Length + 11) As Byte
        chunk(0) = CByte((body.Length >> 24) And 255) : chunk(1) = CByte((body.Length >> 16) And 255)
        chunk(2) = CByte((body.Length >> 8) And 255) : chunk(3) = CByte(body.Length And 255)
        Text.Encoding.ASCII.GetBytes(type).CopyTo(chunk, 4)
        body.CopyTo(chunk, 8)
        Dim crc As UInteger = &HFFFFFFFFUI
        For i As Integer = 4 To body.Length + 7
            crc = crc Xor chunk(i)
            For k As Integer = 0 To 7
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        crc = Not crc
        For i As Integer = 0 To 3
            chunk(body.Length + 8 + i) = CByte((crc >> (24 - 8 * i)) And 255UI)
        Next
        Return chunk
    End Function
End Class
