''' <summary>
''' A stand-in for the Kinect sensor and its driver, which this machine lacks. It replays recorded
''' frames from a folder: color*.png are the colour frames and depth*.png the depth frames, each
''' kind in name order, in a loop. A depth PNG is 8-bit gray, and a pixel's value times 16 is its
''' distance in millimetres (0: no reading). Both kinds are 640 x 480.
''' </summary>
Public Class Sensor
    Public Const FrameWidth As Integer = 640
    Public Const FrameHeight As Integer = 480

    ''' <summary>A colour frame: FrameWidth x FrameHeight pixels as B, G, R bytes, rows top down.</summary>
    Public Event NewColorFrame(ByVal pixels() As Byte)
    ''' <summary>A depth frame: FrameWidth x FrameHeight distances in millimetres, 0 where there is no reading.</summary>
    Public Event NewDepthFrame(ByVal distances() As UShort)

    Private o_colors As New List(Of Byte())
    Private o_depths As New List(Of UShort())
    Private o_thread As Thread
    Private b_open As Boolean

    ''' <summary>
    ''' Opens the sensor that config names: "" is the default sensor, whose frames lie in the
    ''' folder that the environment variable KINECT3D_SENSOR names; any other string is such a
    ''' folder. The frames then come from a thread of their own, about 30 a second.
    ''' </summary>
    Public Sub Open(ByVal config As String)
        Dim folder As String = config
        If folder = "" Then folder = Environment.GetEnvironmentVariable("KINECT3D_SENSOR")
        If folder = "" OrElse Not IO.Directory.Exists(folder) Then
            Throw New InvalidOperationException("No Kinect sensor was found.")
        End If
        For Each file As String In Sorted(folder, "color*.png")
            o_colors.Add(ReadFrame(file))
        Next
        For Each file As String In Sorted(folder, "depth*.png")
            Dim gray() As Byte = ReadFrame(file)
            Dim distances(FrameWidth * FrameHeight - 1) As UShort
            For i As Integer = 0 To distances.Length - 1
                distances(i) = CUShort(gray(i * 3 + 1) * 16)
            Next
            o_depths.Add(distances)
        Next
        If o_colors.Count = 0 OrElse o_depths.Count = 0 Then
            Throw New InvalidOperationException("No Kinect sensor was found.")
        End If
        b_open = True
        o_thread = New Thread(AddressOf Replay)
        o_thread.IsBackground = True
        o_thread.Start()
    End Sub

    ''' <summary>Closes the sensor: no frame comes after this returns.</summary>
    Public Sub Close()
        b_open = False
        If o_thread IsNot Nothing AndAlso o_thread IsNot Thread.CurrentThread Then o_thread.Join()
    End Sub

    Private Sub Replay()
        Dim i As Integer
        Do While b_open
            RaiseEvent NewColorFrame(o_colors(i Mod o_colors.Count))
            RaiseEvent NewDepthFrame(o_depths(i Mod o_depths.Count))
            i += 1
            Thread.Sleep(33)
        Loop
    End Sub

    Private Shared Function Sorted(ByVal folder As String, ByVal pattern As String) As String()
        Dim files() As String = IO.Directory.GetFiles(folder, pattern)
        Array.Sort(files, StringComparer.Ordinal)
        Return files
    End Function

    'The picture's pixels as B, G, R bytes, rows top down.
    Private Shared Function ReadFrame(ByVal file As String) As Byte()
        Using bm As New Bitmap(file)
            Dim data As BitmapData = bm.LockBits(New Rectangle(0, 0, FrameWidth, FrameHeight), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim pixels(FrameWidth * FrameHeight * 3 - 1) As Byte
            For j As Integer = 0 To FrameHeight - 1
                Marshal.Copy(data.Scan0 + j * data.Stride, pixels, j * FrameWidth * 3, FrameWidth * 3)
            Next
            bm.UnlockBits(data)
            Return pixels
        End Using
    End Function
End Class
