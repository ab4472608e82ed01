''' <summary>
''' The rules that capturing and saving rest on, at c_3D's level: one coloured pixel on a
''' black picture, moved by its depth.
''' </summary>
Public Class c_3DTests
    ''' <summary>
    ''' Spot sits mid-row, so a shift of up to 9 pixels either way stays inside the 40 pixels: from
    ''' 11 to 29.
    ''' </summary>
    Private Const Width As Integer = 40 '24bpp rows of 120 bytes, no padding
    Private Const Spot As Integer = 20
    Private Shared ReadOnly SpotColor As Color = Color.FromArgb(200, 100, 50)

    'c_3D of width x height without smoothing, Displace Scale 9, Max Depth 240 and minDepth.
    Private Shared Function Displace(ByVal width As Integer, ByVal height As Integer, ByVal minDepth As Byte) As c_3D
        Dim _3d As New c_3D(width, height)
        _3d.MaxDepthPixel = 9
        _3d.MinDepth = minDepth
        _3d.MaxDepth = 240
        Return _3d
    End Function

    'Displace after a request on a black picture with SpotColor at Spot, whose depth is depth, and
    'depth 0 elsewhere.
    Private Shared Function Request(ByVal stereo As Boolean, ByVal minDepth As Byte, ByVal depth As Byte) As c_3D
        Dim _3d As c_3D = Displace(Width, 1, minDepth)
        Dim image As Bitmap = Picture(Width, 1, Function(x, y) If(x = Spot, SpotColor, Color.Black))
        ' The depth is written to all three channels, so the depth picture is gray.
        Dim depthmap As Bitmap = Picture(Width, 1, Function(x, y) If(x = Spot, Color.FromArgb(depth, depth, depth), Color.Black))
        If stereo Then
            ' Each request returns a Boolean, and asserting it makes a refused request fail the
            ' test before any pixel is read.
            Assert.True(_3d.RequestStereoscopic(image, depthmap))
        Else
            Assert.True(_3d.RequestAnaglyph(image, depthmap))
        End If
        Return _3d
    End Function

    <Fact>
    Public Sub AnaglyphMovesRedLeftAndCyanRightByTheShift()
        '(200 - 10) * 9 / (240 - 10) = 7 px
        Dim anaglyph As Bitmap = Request(False, 10, 200).Anaglyph
        ' Red keeps SpotColor's 200 seven pixels to the left, green keeps its 100 at Spot, and
        ' blue keeps its 50 seven pixels to the right, so each channel is found where its shift
        ' puts it.
        Assert.Equal(200, anaglyph.GetPixel(Spot - 7, 0).R)
        Assert.Equal(100, anaglyph.GetPixel(Spot, 0).G)
        Assert.Equal(50, anaglyph.GetPixel(Spot + 7, 0).B)
    End Sub

    <Fact>
    Public Sub AnaglyphWithMinDepthRaisedShiftsNoFurtherThanMaxDepthPixel()
        Dim last As Integer = 0
        ' MinDepth is 100 here, and the depths run past MaxDepth 240 up to 255, so the loop also
        ' covers depths above the top of the range.
        For Each depth As Byte In {101, 150, 200, 239, 240, 255}
            Dim anaglyph As Bitmap = Request(False, 100, depth).Anaglyph
            ' First throws if no pixel has red 200, so a spot pushed out of the row fails the test
            ' here.
            Dim shift As Integer = Enumerable.Range(0, Width).First(Function(x) anaglyph.GetPixel(x, 0).R = 200)
            ' Turns the red pixel's x into its distance left of Spot, so a move to the left counts
            ' as positive.
            shift = Spot - shift
            ' InRange from the previous shift up to 9 requires the shift never to shrink as depth
            ' rises and never to pass Displace Scale 9, even at 255.
            Assert.InRange(shift, last, 9)
            last = shift
        Next
        ' A uniform 100 x 4 picture with depth 150 everywhere checks a request of several rows in
        ' which every pixel lies between MinDepth and MaxDepth.
        Assert.True(Displace(100, 4, 100).RequestAnaglyph(Picture(100, 4, Function(x, y) SpotColor), Picture(100, 4, Function(x, y) Color.FromArgb(150, 150, 150))))
    End Sub

    <Fact>
    Public Sub StereoscopicMovesTheLeftViewLeftAndTheRightViewRight()
        '200 * 9 / 255 = 7 px
        Dim _3d As c_3D = Request(True, 10, 200)
        Assert.Equal(SpotColor.ToArgb(), _3d.Stereoscopic_LeftChannel.GetPixel(Spot - 7, 0).ToArgb())
        Assert.Equal(SpotColor.ToArgb(), _3d.Stereoscopic_RightChannel.GetPixel(Spot + 7, 0).ToArgb())
        Dim pair As Bitmap = _3d.Stereoscopic_DoubleChannel
        ' In the side-by-side pair the right view starts at x = Width, so the right view's shifted
        ' spot lands at Width + Spot + 7.
        Assert.Equal(SpotColor.ToArgb(), pair.GetPixel(Width + Spot + 7, 0).ToArgb())
    End Sub

    'c_3D holding an anaglyph and a stereoscopic pair of a busy picture, which JPEG quality shows in.
    Private Shared Function Busy() As c_3D
        Dim _3d As c_3D = Displace(Width, Width, 10)
        ' The channels come from different formulas, so neighbouring pixels differ and JPEG file
        ' size depends on the quality chosen.
        Dim image As Bitmap = Picture(Width, Width, Function(x, y) Color.FromArgb((x * 37 + y * 91) Mod 256, (x * x + y * 7) Mod 256, (x * y) Mod 256))
        ' The depth varies only along x, as (x * 13) Mod 256, and is carried in the green channel
        ' alone.
        Dim depthmap As Bitmap = Picture(Width, Width, Function(x, y) Color.FromArgb(0, (x * 13) Mod 256, 0))
        Assert.True(_3d.RequestAnaglyph(image, depthmap))
        Assert.True(_3d.RequestStereoscopic(image, depthmap))
        Return _3d
    End Function

    Private Shared Function Head(ByVal file As String, ByVal count As Integer) As String
        ' BitConverter.ToString writes bytes as hyphen-separated hex pairs, so n bytes give 3n - 1
        ' characters.
        Return BitConverter.ToString(IO.File.ReadAllBytes(file), 0, count)
    End Function

    <Fact>
    Public Sub SaveAnaglyphWritesTheFormatAskedForAndJpegAtTheQualityGiven()
        Dim _3d As c_3D = Busy()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim file As String = IO.Path.Combine(folder, "a")
        Dim formats = {Tuple.Create(ImageFormat.Png, "89-50-4E-47"), Tuple.Create(ImageFormat.Bmp, "42-4D"),
                       Tuple.Create(ImageFormat.Gif, "47-49-46"), Tuple.Create(ImageFormat.Tiff, "49-49"), Tuple.Create(ImageFormat.Jpeg, "FF-D8")}
        For Each saved In formats
            ' The same extensionless path is overwritten for every format, so the header shows
            ' that the format follows the ImageFormat argument and not the file name.
            Assert.True(_3d.SaveAnaglyph(file, saved.Item1, 80))
            ' Length \ 3 + 1 recovers the byte count from the expected text: "89-50-4E-47" has 11
            ' characters, 11 \ 3 + 1 = 4 bytes, and "42-4D" has 5 characters, giving 2 bytes.
            Assert.Equal(saved.Item2, Head(file, saved.Item2.Length \ 3 + 1))
        Next
        Assert.True(_3d.SaveAnaglyph(file & "5", ImageFormat.Jpeg, 5))
        Assert.True(_3d.SaveAnaglyph(file & "95", ImageFormat.Jpeg, 95))
        ' The same busy picture at quality 5 must give a smaller file than at 95, which shows that
        ' the quality argument reaches the encoder.
        Assert.True(New IO.FileInfo(file & "5").Length < New IO.FileInfo(file & "95").Length)
    End Sub

    <Fact>
    Public Sub SaveStereoscopicWritesJpegAtTheQualityGiven()
        Dim _3d As c_3D = Busy()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Assert.True(_3d.SaveStereoscopic(file & "5.jps", 5))
        Assert.True(_3d.SaveStereoscopic(file & "95.jps", 95))
        ' The .jps file must still open with the JPEG start bytes.
        Assert.Equal("FF-D8", Head(file & "5.jps", 2))
        Assert.True(New IO.FileInfo(file & "5.jps").Length < New IO.FileInfo(file & "95.jps").Length)
    End Sub

    <Fact>
    Public Sub SavesAnswerFalseWhereTheyCannotWrite()
        Dim _3d As c_3D = Busy()
        ' The GUID folder is never created, so the parent "missing" does not exist; each save must
        ' return False, because an exception would fail the test instead.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "missing", "a")
        Assert.False(_3d.SaveAnaglyph(file & ".png", ImageFormat.Png))
        Assert.False(_3d.SaveAnaglyph(file & ".jpg", ImageFormat.Jpeg))
        Assert.False(_3d.SaveStereoscopic(file & ".jps"))
    End Sub
End Class
