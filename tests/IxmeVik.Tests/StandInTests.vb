''' <summary>
''' Builds a tiny two-frame animated PNG by hand and checks that clsGifAnimator reads both frames.
''' It also feeds a framed byte stream to clsDynRTD through the console plug-in and checks that the
''' payload is split into fields. EncodeFrame has GDI+ render a solid 4x3 bitmap as PNG and pulls
''' out its IHDR body and its image data. FrameControl builds the fcTL bodies, and WriteChunk wraps
''' each body in length, type and CRC. Both frames are 4x3, so the IHDR from the second EncodeFrame
''' call replaces the first with identical bytes.
''' </summary>
Public Class StandInTests

    ' A PNG chunk: length, type, body, CRC-32 of type and body.
    Private Shared Sub WriteChunk(ms As Stream, sType As String, body As Byte())
        Dim chunk As New List(Of Byte)
        chunk.AddRange(Text.Encoding.ASCII.GetBytes(sType))
        chunk.AddRange(body)
        ' CRC-32 with the reflected polynomial: start from all ones, fold in each bit and invert
        ' at the end, covering the type and body but not the length.
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In chunk
            crc = crc Xor b
            For k As Integer = 0 To 7
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        crc = Not crc
        ' The length field counts only the body, so a 13-byte IHDR is written as {0,0,0,13}.
        ms.Write(BigEndian(body.Length), 0, 4)
        ms.Write(chunk.ToArray, 0, chunk.Count)
        ms.Write({CByte(crc >> 24), CByte((crc >> 16) And 255UI), CByte((crc >> 8) And 255UI), CByte(crc And 255UI)}, 0, 4)
    End Sub

    ''' <summary>
    ''' Most significant byte first, so 2 becomes {0,0,0,2}.
    ''' </summary>
    Private Shared Function BigEndian(i As Integer) As Byte()
        Return {CByte((i >> 24) And 255), CByte((i >> 16) And 255), CByte((i >> 8) And 255), CByte(i And 255)}
    End Function

    ' The IHDR body and the image data of a one-colour PNG.
    Private Shared Sub EncodeFrame(c As Color, ByRef ihdr As Byte(), ByRef idat As Byte())
        Dim data As Byte()
        Using bmp As New Bitmap(4, 3), ms As New MemoryStream
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(c)
            End Using
            bmp.Save(ms, Imaging.ImageFormat.Png)
            data = ms.ToArray
        End Using
        Dim parts As New List(Of Byte)
        ' Start after the 8-byte signature. Each chunk spans a 4-byte length, 4-byte type, body
        ' and 4-byte CRC, hence the 12 + len step: a 13-byte IHDR at 8 puts the next chunk at 33.
        Dim pos As Integer = 8
        While pos < data.Length
            Dim len As Integer = (CInt(data(pos)) << 24) Or (CInt(data(pos + 1)) << 16) Or (CInt(data(pos + 2)) << 8) Or data(pos + 3)
            Dim sType As String = Text.Encoding.ASCII.GetString(data, pos + 4, 4)
            If sType = "IHDR" Then ihdr = data.Skip(pos + 8).Take(len).ToArray
            ' The encoder may split image data over several IDAT chunks, and joined in order they
            ' form one compressed stream.
            If sType = "IDAT" Then parts.AddRange(data.Skip(pos + 8).Take(len))
            pos += 12 + len
        End While
        idat = parts.ToArray
    End Sub

    Private Shared Function FrameControl(seq As Integer) As Byte()
        Dim fc As New List(Of Byte)
        ' Sequence number, width 4, height 3 and x and y offsets of 0.
        For Each v As Integer In {seq, 4, 3, 0, 0}
            fc.AddRange(BigEndian(v))
        Next
        fc.AddRange({0, 1, 0, 10, 0, 0}) ' delay 1/10 s, no dispose, source blend
        Return fc.ToArray
    End Function

    <Fact>
    Public Sub GifAnimatorLoadsTheFramesOfAnApng()
        Dim ihdr As Byte() = Nothing, red As Byte() = Nothing, blue As Byte() = Nothing
        EncodeFrame(Color.Red, ihdr, red)
        EncodeFrame(Color.Blue, ihdr, blue)
        Dim sPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".apng")
        Using fs As New FileStream(sPath, FileMode.Create)
            fs.Write({137, 80, 78, 71, 13, 10, 26, 10}, 0, 8)
            WriteChunk(fs, "IHDR", ihdr)
            ' Two frames, and 0 plays, which APNG reads as looping forever.
            WriteChunk(fs, "acTL", BigEndian(2).Concat(BigEndian(0)).ToArray)
            ' fcTL and fdAT share one sequence: 0, 1, 2 in file order.
            WriteChunk(fs, "fcTL", FrameControl(0))
            WriteChunk(fs, "IDAT", red)
            WriteChunk(fs, "fcTL", FrameControl(1))
            ' An fdAT body is its sequence number (2) followed by the same kind of compressed data
            ' an IDAT holds.
            WriteChunk(fs, "fdAT", BigEndian(2).Concat(blue).ToArray)
            WriteChunk(fs, "IEND", {})
        End Using

        Dim gif As New clsGifAnimator
        gif.GIFPath = sPath
        Assert.True(gif.LoadGif())
        Assert.Equal(2, gif.NumberOfFrames)
        Dim frame As New Bitmap(4, 3)
        ' Pixel (2,1) lies inside the 4x3 frame; grabbing frame 1 before frame 0 also checks going
        ' back to an earlier frame.
        Assert.True(gif.GrabFrameNumber(frame, 1))
        Assert.Equal(Color.Blue.ToArgb, frame.GetPixel(2, 1).ToArgb)
        Assert.True(gif.GrabFrameNumber(frame, 0))
        Assert.Equal(Color.Red.ToArgb, frame.GetPixel(2, 1).ToArgb)
    End Sub

    <Fact>
    Public Sub DynRtdGetsDataFieldsFromTheConsolePlugIn()
        Dim rtd As New clsDynRTD
        Dim fields As String() = Nothing
        AddHandler rtd.Data_Ready, Sub(f As String()) fields = f
        Dim sDll As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScoreboardConsole.dll")
        Assert.True(rtd.LoadDLL(sDll))
        Assert.Equal({"Clock", "Period", "Home Score", "Guest Score"}, rtd.AvailableDataFieldsDescription)
        Assert.True(rtd.WrapPayloadInSTXETX)

        ' STX (2) and ETX (3) frame the comma-separated payload, which is passed one byte at a
        ' time; the Data_Ready handler keeps the last fields raised.
        For Each b As Byte In {CByte(2)}.Concat(Text.Encoding.ASCII.GetBytes("12:00,1,3,2")).Concat({CByte(3)})
            rtd.PassByte(b)
        Next
        Assert.Equal({"12:00", "1", "3", "2"}, fields)
    End Sub
End Class
