Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading


''' <summary>
''' Stands between the Kinect sensor and the form. It keeps the 580x435 centre of the sensor's
''' colour and depth frames as 24bpp bitmaps, the depth one gray and averaged over FrameToReport
''' frames, and raises ImageUpdated and DepthUpdated on the thread that called Start.
''' </summary>
Public Class c_Kinect
    '--EVENTS
    Public Event DepthUpdated()
    Public Event ImageUpdated()

    '--MEMBER VARIABLES
    Private Const i_cropwidth As Integer = 580
    Private Const i_cropheight As Integer = 435
    Private Const i_cropleft As Integer = (KinectStandIn.Sensor.FrameWidth - i_cropwidth) \ 2 'the crop is the centre of the sensor's frame
    Private Const i_croptop As Integer = (KinectStandIn.Sensor.FrameHeight - i_cropheight) \ 2
    Private Const i_nearmm As Integer = 800 'depth value 1
    Private Const i_farmm As Integer = 4000 'depth value 255

    Private WithEvents o_sensor As KinectStandIn.Sensor
    Private o_context As SynchronizationContext 'where the events are raised, Nothing to raise them directly
    Private b_started As Boolean

    'output
    Private b_image As Bitmap 'centre of the last colour frame
    Private b_depth As Bitmap 'centre of the last depth map, gray

    Private b_depthcorrection As Boolean = True 'when true, a pixel without reading takes its left neighbour's
    Private b_inverse As Boolean = True 'when true, near is bright
    Private i_frametoreport As Integer = 3 'depth frames averaged into one depth map

    'depth frames summed for the next depth map
    Private i_sum() As Integer
    Private i_count() As Integer
    Private i_frames As Integer
    Private i_report As Integer

    Private i_imageposted As Integer '1 from posting ImageUpdated until it has run
    Private i_depthposted As Integer

    '--BUSINESS METHODS
    Public Sub Start(ByVal config As String)
        o_context = SynchronizationContext.Current
        i_frames = 0
        b_started = True
        o_sensor = New KinectStandIn.Sensor
        o_sensor.Open(config)
    End Sub

    Public Sub [Stop]()
        b_started = False
        If o_sensor IsNot Nothing Then
            o_sensor.Close()
        End If
    End Sub

    '--INTERNAL ROUTINES
    Private Sub o_sensor_NewColorFrame(ByVal pixels() As Byte) Handles o_sensor.NewColorFrame
        ' The bitmap is made and filled before it is shown through OptimazedImage.
        Dim bm As Bitmap = b_image
        If bm Is Nothing Then
            bm = New Bitmap(i_cropwidth, i_cropheight, PixelFormat.Format24bppRgb)
        End If
        Dim j As Integer
        SyncLock bm
            Dim bm_data As BitmapData = bm.LockBits(New Rectangle(0, 0, i_cropwidth, i_cropheight), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            For j = 0 To i_cropheight - 1
                Marshal.Copy(pixels, ((j + i_croptop) * KinectStandIn.Sensor.FrameWidth + i_cropleft) * 3, bm_data.Scan0 + j * bm_data.Stride, i_cropwidth * 3)
            Next
            bm.UnlockBits(bm_data)
        End SyncLock
        b_image = bm
        Post(False)
    End Sub

    Private Sub o_sensor_NewDepthFrame(ByVal distances() As UShort) Handles o_sensor.NewDepthFrame
        Dim j, p, k, mm As Integer
        If i_frames = 0 Then
            i_report = i_frametoreport
            ReDim i_sum(i_cropwidth * i_cropheight - 1)
            ReDim i_count(i_cropwidth * i_cropheight - 1)
        End If
        For j = 0 To i_cropheight - 1
            For p = 0 To i_cropwidth - 1
                mm = distances((j + i_croptop) * KinectStandIn.Sensor.FrameWidth + i_cropleft + p)
                If mm > 0 Then
                    k = j * i_cropwidth + p
                    i_sum(k) += mm
                    i_count(k) += 1
                End If
            Next p
        Next j
        i_frames += 1
        If i_frames < i_report Then
            Return
        End If
        i_frames = 0

        Dim px(i_cropwidth * 3 - 1) As Byte 'one row of the depth map
        Dim dist As Double 'mean distance, 0 for no reading
        Dim bm As Bitmap = b_depth
        If bm Is Nothing Then
            bm = New Bitmap(i_cropwidth, i_cropheight, PixelFormat.Format24bppRgb)
        End If
        SyncLock bm
            Dim bm_data As BitmapData = bm.LockBits(New Rectangle(0, 0, i_cropwidth, i_cropheight), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            For j = 0 To i_cropheight - 1
                dist = 0
                For p = 0 To i_cropwidth - 1
                    k = j * i_cropwidth + p
                    If i_count(k) > 0 Then
                        dist = i_sum(k) / i_count(k)
                    ElseIf Not b_depthcorrection Then
                        dist = 0
                    End If
                    'with depth correcting, dist still holds the nearest reading to the left
                    px(p * 3) = DepthValue(dist)
                    px(p * 3 + 1) = px(p * 3)
                    px(p * 3 + 2) = px(p * 3)
                Next p
                Marshal.Copy(px, 0, bm_data.Scan0 + j * bm_data.Stride, px.Length)
            Next j
            bm.UnlockBits(bm_data)
        End SyncLock
        b_depth = bm
        Post(True)
    End Sub

    'i_nearmm to i_farmm map onto 1..255, near 1; inverse turns that round. No reading is 0.
    Private Function DepthValue(ByVal dist As Double) As Byte
        If dist = 0 Then
            Return 0
        End If
        Dim value As Double = 1 + (dist - i_nearmm) * 254 / (i_farmm - i_nearmm)
        value = Math.Min(255, Math.Max(1, value))
        If b_inverse Then
            value = 256 - value
        End If
        Return CByte(value)
    End Function

    'An event is posted only when the previous one of its kind has run.
    Private Sub Post(ByVal depth As Boolean)
        If depth Then
            If Interlocked.Exchange(i_depthposted, 1) = 1 Then Return
        ElseIf Interlocked.Exchange(i_imageposted, 1) = 1 Then
            Return
        End If
        If o_context Is Nothing Then
            Report(depth)
        Else
            o_context.Post(AddressOf Report, depth)
        End If
    End Sub

    Private Sub Report(ByVal depth As Object)
        Try
            If Not b_started Then
                Return
            ElseIf depth Then
                RaiseEvent DepthUpdated()
            Else
                RaiseEvent ImageUpdated()
            End If
        Finally
            If depth Then
                i_depthposted = 0
            Else
                i_imageposted = 0
            End If
        End Try
    End Sub

    '--PROPERTIES
    Public ReadOnly Property OptimazedImage() As Bitmap
        Get
            Return b_image
        End Get
    End Property

    Public ReadOnly Property OptimazedDepth() As Bitmap
        Get
            Return b_depth
        End Get
    End Property

    Public Property DepthCorrection() As Boolean
        Get
            Return b_depthcorrection
        End Get
        Set(ByVal value As Boolean)
            b_depthcorrection = value
        End Set
    End Property

    Public Property InverseDepth() As Boolean
        Get
            Return b_inverse
        End Get
        Set(ByVal value As Boolean)
            b_inverse = value
        End Set
    End Property

    Public Property FrameToReport() As Integer
        Get
            Return i_frametoreport
        End Get
        Set(ByVal value As Integer)
            i_frametoreport = value
        End Set
    End Property
End Class
