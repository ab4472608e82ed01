''' <summary>
''' The Depth settings through c_Kinect and the sensor stand-in. Started where there is no
''' synchronization context, c_Kinect raises its events on the sensor's thread as the frames come.
''' </summary>
Public Class c_KinectTests
    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so every test gets its own c_Kinect, counters
    ''' and list.
    ''' </summary>
    Private ReadOnly kinect As New c_Kinect
    Private images, depths As Integer
    Private imagesAtDepth As New List(Of Integer) 'ImageUpdated count at each DepthUpdated

    Private Sub Start(ByVal folder As String)
        ' With no context, the handlers run on the sensor's replay thread while the test thread
        ' reads the counters, hence Interlocked.
        AddHandler kinect.ImageUpdated, Sub() Interlocked.Increment(images)
        AddHandler kinect.DepthUpdated, Sub()
                                            SyncLock imagesAtDepth
                                                ' This records how many ImageUpdated events came
                                                ' before each depth map; the lock keeps the list
                                                ' whole against reads from the test thread.
                                                imagesAtDepth.Add(images)
                                            End SyncLock
                                            Interlocked.Increment(depths)
                                        End Sub
        ' Start captures SynchronizationContext.Current, so clearing it makes Post call Report
        ' directly on the sensor's thread.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        kinect.Start(folder)
    End Sub

    'Waits for count more depth maps.
    Private Sub WaitForDepth(ByVal count As Integer)
        ' The target counts from the current total, so a second wait counts only maps made after
        ' the first wait.
        Dim target As Integer = depths + count
        Assert.True(SpinWait.SpinUntil(Function() depths >= target, 10000))
    End Sub

    Private Function DepthAt(ByVal x As Integer) As Integer
        Dim bm As Bitmap = kinect.OptimazedDepth
        ' This takes the same lock c_Kinect holds while writing the bitmap, so a read never sees a
        ' half-written map.
        SyncLock bm
            Dim c As Color = bm.GetPixel(x, 200)
            Assert.True(c.R = c.G AndAlso c.G = c.B)
            Return c.G
        End SyncLock
    End Function

    <Fact>
    Public Sub ImageIsTheCentreOfTheColourFrame()
        ' The crop's top-left corner is sensor pixel (30, 22), so it reads R 30, G 22, B 0; the
        ' bottom-right corner (579, 434) is sensor (609, 456), whose blue is 2 * 16 + 1 = 33.
        Start(SensorFolder(Function(x, y) Color.FromArgb(x Mod 256, y Mod 256, (x \ 256) * 16 + y \ 256), Function(x, y) 100))
        WaitForDepth(1)
        kinect.Stop()
        Dim image As Bitmap = kinect.OptimazedImage
        Assert.Equal(New Size(580, 435), image.Size)
        Assert.Equal(PixelFormat.Format24bppRgb, image.PixelFormat)
        Assert.Equal(Color.FromArgb(30, 22, 0).ToArgb(), image.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.FromArgb(609 Mod 256, 456 Mod 256, 2 * 16 + 1).ToArgb(), image.GetPixel(579, 434).ToArgb())
    End Sub

    <Fact>
    Public Sub DepthIsTheMeanOverFrameToReportFramesWithOneMapEachFrameToReportFrames()
        ' These are set before Start, because FrameToReport is read only when a new sum begins.
        kinect.FrameToReport = 2
        kinect.DepthCorrection = False
        kinect.InverseDepth = False
        'centre x 0-99: 1600 and 3200 mm; 100-199: 2400 mm and none; 200 on: none
        Start(SensorFolder(Function(x, y) Color.Gray,
                           Function(x, y) If(x < 130, 100, If(x < 230, 150, 0)),
                           Function(x, y) If(x < 130, 200, 0)))
        WaitForDepth(3)
        kinect.Stop()
        '2400 mm: 1 + (2400 - 800) * 254 / 3200 = 128
        Assert.Equal(128, DepthAt(50))
        ' At x 150 only depth0 reads 2400 mm; depth1's 0 is not counted, so the mean is 2400 and
        ' not 1200.
        Assert.Equal(128, DepthAt(150))
        Assert.Equal(0, DepthAt(300))
        ' Replay sends a colour frame before each depth frame, and two depth frames make each map,
        ' so the maps arrive after 2, 4 and 6 images.
        Assert.Equal({2, 4, 6}, imagesAtDepth.Take(3))
    End Sub

    <Fact>
    Public Sub DepthCorrectingFillsFromTheLeftAndInverseMakesNearBright()
        kinect.FrameToReport = 1
        'centre x 0-9: none; 10-99: 800 mm; 100-199: none; 200 on: 4000 mm
        Start(SensorFolder(Function(x, y) Color.Gray, Function(x, y) If(x < 40, 0, If(x < 130, 50, If(x < 230, 0, 250)))))
        WaitForDepth(1)
        ' At x 5 there is no reading and nothing to its left, so the value stays 0; 800 mm maps to
        ' 1, which inverts to 255 and is carried right to x 150; 4000 mm maps to 255, which
        ' inverts to 1.
        Assert.Equal({0, 255, 255, 1}, {DepthAt(5), DepthAt(50), DepthAt(150), DepthAt(300)})

        kinect.DepthCorrection = False
        kinect.InverseDepth = False
        ' Two more maps are awaited because the map being built when the settings changed may mix
        ' old and new settings.
        WaitForDepth(2)
        kinect.Stop()
        Assert.Equal({0, 1, 0, 255}, {DepthAt(5), DepthAt(50), DepthAt(150), DepthAt(300)})
    End Sub

    <Fact>
    Public Sub StartWithNoSensorThrowsTheSensorsMessage()
        Dim missing As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' A folder that does not exist, then an existing empty one, must both fail in the sensor's
        ' Open.
        Assert.Contains("No Kinect sensor", Assert.ThrowsAny(Of Exception)(Sub() kinect.Start(missing)).Message)
        IO.Directory.CreateDirectory(missing)
        Assert.Contains("No Kinect sensor", Assert.ThrowsAny(Of Exception)(Sub() kinect.Start(missing)).Message)
    End Sub
End Class
