Imports System.Runtime.InteropServices

''' <summary>
''' What the tests share: sensor folders written as the sensor stand-in reads them, pictures
''' to feed c_3D, and a message loop for the window.
''' </summary>
Friend Module Scene
    'A new folder with one colour frame, pixel(x, y), and a depth frame for each depths(i)(x, y), a
    'value that times 16 is the distance in millimetres.
    Friend Function SensorFolder(ByVal pixel As Func(Of Integer, Integer, Color), ByVal ParamArray depths() As Func(Of Integer, Integer, Integer)) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "k3d-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Picture(KinectStandIn.Sensor.FrameWidth, KinectStandIn.Sensor.FrameHeight, pixel).Save(IO.Path.Combine(folder, "color.png"), ImageFormat.Png)
        For i As Integer = 0 To depths.Length - 1
            Dim depth As Func(Of Integer, Integer, Integer) = depths(i)
            Picture(KinectStandIn.Sensor.FrameWidth, KinectStandIn.Sensor.FrameHeight, Function(x, y) Color.FromArgb(depth(x, y), depth(x, y), depth(x, y))).Save(IO.Path.Combine(folder, "depth" & i & ".png"), ImageFormat.Png)
        Next
        Return folder
    End Function

    'A 24bpp picture of pixel(x, y).
    Friend Function Picture(ByVal width As Integer, ByVal height As Integer, ByVal pixel As Func(Of Integer, Integer, Color)) As Bitmap
        Dim bm As New Bitmap(width, height, PixelFormat.Format24bppRgb)
        Dim data As BitmapData = bm.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Dim row(width * 3 - 1) As Byte
        For y As Integer = 0 To height - 1
            For x As Integer = 0 To width - 1
                Dim c As Color = pixel(x, y)
                row(x * 3) = c.B
                row(x * 3 + 1) = c.G
                row(x * 3 + 2) = c.R
            Next
            Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, row.Length)
        Next
        bm.UnlockBits(data)
        Return bm
    End Function

    'Runs the thread's messages until done() holds; False after 10 seconds.
    Friend Function PumpUntil(ByVal done As Func(Of Boolean)) As Boolean
        Dim limit As Date = Date.Now.AddSeconds(10)
        Do Until done()
            If Date.Now > limit Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function
End Module
