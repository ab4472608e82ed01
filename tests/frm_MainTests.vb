Imports System.Reflection

''' <summary>
''' What the window does, run as the program runs it: frm_Main starts the sensor stand-in on a
''' scene of a white square near the sensor in front of a black wall.
''' </summary>
Public Class frm_MainTests
    'The square in the 580x435 centre that c_Kinect keeps: the sensor frame's x 230-409, y 122-361.
    Private Const SquareLeft As Integer = 200
    ''' <summary>
    ''' Taking away the crop offset of 30 and 22 puts the square at x 200-379 and y 100-339 of the
    ''' kept picture, so this row crosses it.
    ''' </summary>
    Private Const Row As Integer = 217

    Private Shared Function Square(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return x >= 230 AndAlso x < 410 AndAlso y >= 122 AndAlso y < 362
    End Function

    'Shows frm_Main, as My.Application does, on a sensor folder of the scene, waits for the first
    'depth map, runs job and closes the window.
    Private Shared Sub WithWindow(ByVal job As Action(Of frm_Main))
        ' The square is 75 * 16 = 1200 mm away and the wall 219 * 16 = 3504 mm.
        Environment.SetEnvironmentVariable("KINECT3D_SENSOR", SensorFolder(
            Function(x, y) If(Square(x, y), Color.White, Color.Black),
            Function(x, y) If(Square(x, y), 75, 219)))
        ' This context is installed before the form exists, so c_Kinect's Start picks it up and
        ' its events run on this thread, only while PumpUntil pumps messages.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New frm_Main
        Try
            form.Show()
            Assert.True(PumpUntil(Function() Sensor(form).OptimazedDepth IsNot Nothing))
            job(form)
        Finally
            ' The form is closed even when job fails, so the next test does not inherit a running
            ' sensor.
            form.Close()
        End Try
    End Sub

    Private Shared Function Sensor(ByVal form As frm_Main) As c_Kinect
        ' The c_Kinect is read through reflection from the form's non-public instance property
        ' "kinect".
        Return GetType(frm_Main).GetProperty("kinect", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    'The x of the first pixel in the row whose channel (0 blue, 1 green, 2 red) is bright.
    Private Shared Function FirstBright(ByVal bm As Bitmap, ByVal from As Integer, ByVal channel As Integer) As Integer
        For x As Integer = from To bm.Width - 1
            Dim c As Color = bm.GetPixel(x, Row)
            ' The array is ordered B, G, R to match the channel numbers; the loop answers -1 when
            ' no pixel in the row is brighter than 128.
            If {c.B, c.G, c.R}(channel) > 128 Then Return x
        Next
        Return -1
    End Function

    <Fact>
    Public Sub StartShowsTheLivePicturesAndCloseStopsTheSensor()
        WithWindow(Sub(form)
                       Dim kinect As c_Kinect = Sensor(form)
                       Assert.True(PumpUntil(Function() form.lbl_fps.Text <> "10.55"))
                       Assert.True(Double.Parse(form.lbl_fps.Text) > 0)
                       Dim preview As New Bitmap(form.pb_image.Width, form.pb_image.Height)
                       form.pb_image.DrawToBitmap(preview, New Rectangle(Point.Empty, preview.Size))
                       Assert.Equal(Color.White.ToArgb(), preview.GetPixel(95, 71).ToArgb())
                       Assert.Equal(Color.Black.ToArgb(), preview.GetPixel(20, 20).ToArgb())
                       form.pb_depth.DrawToBitmap(preview, New Rectangle(Point.Empty, preview.Size))
                       ' For 1200 mm with inverse on, DepthValue gives 256 - (1 + 400 * 254 /
                       ' 3200) = 223.25, and CByte rounds that to 223.
                       Assert.Equal(223, preview.GetPixel(95, 71).G)

                       Dim frames As Integer
                       AddHandler kinect.ImageUpdated, Sub() frames += 1
                       Assert.True(PumpUntil(Function() frames > 0))
                       form.Close()
                       Dim closed As Integer = frames
                       Dim wait As Date = Date.Now.AddMilliseconds(300)
                       ' PumpUntil serves only as a pumping delay here, so its result is ignored.
                       PumpUntil(Function() Date.Now > wait)
                       ' Report raises nothing once b_started is False, so after Close the count
                       ' must stay put through 300 ms of pumping.
                       Assert.Equal(closed, frames)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CaptureAnaglyphShiftsRedLeftOfGreenByTheDisplace()
        WithWindow(Sub(form)
                       form.cb_softdisplace.Checked = False
                       form.bt_capture.PerformClick()
                       Dim anaglyph As Bitmap = form.pb_3d.Image
                       Assert.Equal(New Size(580, 435), anaglyph.Size)
                       'near: 1200 mm is 223 inverse, (223 - MinDepth 10) * Displace Scale 9 / (240 - 10) = 8 px
                       Assert.Equal(SquareLeft, FirstBright(anaglyph, 0, 1))
                       Assert.Equal(SquareLeft - 8, FirstBright(anaglyph, 0, 2))
                       ' x 290 lies inside the square, so the depth shown there is the square's
                       ' 223.
                       Assert.Equal(223, CType(form.pb_3ddepth.Image, Bitmap).GetPixel(290, Row).G)

                       form.nud_displacescale.Value = 20 '(223 - 10) * 20 / 230 = 19 px
                       form.bt_capture.PerformClick()
                       Assert.Equal(SquareLeft - 19, FirstBright(form.pb_3d.Image, 0, 2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub CaptureStereoscopicShowsLeftAndRightViewsSideBySide()
        WithWindow(Sub(form)
                       form.cb_softdisplace.Checked = False
                       form.rb_stereo.Checked = True
                       form.bt_capture.PerformClick()
                       Dim pair As Bitmap = form.pb_3d.Image
                       ' The left and right views, 580 wide each, sit side by side.
                       Assert.Equal(New Size(1160, 435), pair.Size)
                       Assert.True(FirstBright(pair, 0, 1) < SquareLeft)
                       ' The search starts at 580, the right view's left edge, so the square must
                       ' lie further right there than in the image.
                       Assert.True(FirstBright(pair, 580, 1) > 580 + SquareLeft)
                   End Sub)
    End Sub

    <Fact>
    Public Sub RealtimeRebuildsThePictureOnEachDepthMapAndDisablesSave()
        WithWindow(Sub(form)
                       form.cb_realtime.Checked = True
                       Assert.False(form.bt_save.Enabled)
                       Assert.True(PumpUntil(Function() form.pb_3d.Image IsNot Nothing))
                       Dim first As Image = form.pb_3ddepth.Image
                       ' IsNot compares references, so this waits for a new depth image object,
                       ' showing that the picture was rebuilt on a later depth map.
                       Assert.True(PumpUntil(Function() form.pb_3ddepth.Image IsNot first))
                       form.cb_realtime.Checked = False
                       Assert.True(form.bt_save.Enabled)
                   End Sub)
    End Sub
End Class
