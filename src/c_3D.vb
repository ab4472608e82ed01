' Builds stereo output from a color image and a depth map by shifting each pixel sideways in
' proportion to the depth read from its depth-map pixel. RequestAnaglyph puts the unshifted green,
' left-shifted red and right-shifted blue into one bitmap. RequestStereoscopic copies whole pixels
' into separate left and right bitmaps. Both requests read the MaxDepthPixel, MinDepth, MaxDepth
' and Smoothing settings and write into bitmaps allocated once by the constructor. A scratch
' bitmap rebuilt on every request keeps one depth per byte, so that where shifted pixels collide
' the one with equal or greater depth stays. Results are read through the bitmap properties or
' written to disk by the Save methods, which report failure as False.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices


''' <summary>
''' Instances are sized once, and every request writes into the same output bitmaps, so each request
''' overwrites the previous result.
''' </summary>
Public Class c_3D
    '--MEMBER VARIABLES
    Private i_hscale As Integer 'image depth value*i_hscale = horizontal px displacement
    ''' <summary>
    ''' Depths at or below this value get no shift in either request.
    ''' </summary>
    Private b_minp As Byte 'maximum depth (value zero)
    ''' <summary>
    ''' Depths at or above this value get the full MaxDepthPixel shift, and depths in between scale
    ''' linearly below it.
    ''' </summary>
    Private b_maxp As Byte 'minimum depth (value 255)

    'output
    Private b_anag As Bitmap 'saving anaglyph
    ''' <summary>
    ''' Each rectangle covers its whole bitmap and is the area passed to LockBits.
    ''' </summary>
    Private r_anag As Rectangle
    ''' <summary>
    ''' During a request its three bytes per pixel act as separate depth buffers: green holds each
    ''' pixel's own depth, red guards left-shifted targets and blue guards right-shifted targets.
    ''' </summary>
    Private b_3ddm As Bitmap 'buffer map for generation, used to create anaglyph
    Private r_3ddm As Rectangle
    Private b_chleft As Bitmap 'stereoscopic parallel image, left channel
    Private r_chleft As Rectangle
    Private b_chright As Bitmap 'stereoscopic parallel image, right channel
    Private r_chright As Rectangle

    Private b_smoothing As Boolean 'when true, fill black dots to obtain a full image
    ''' <summary>
    ''' Row length in bytes from the constructor width; every pixel offset in the inputs and outputs
    ''' is built from it.
    ''' </summary>
    Private i_width As Integer

    ''' <summary>
    ''' All outputs use 24bpp, so each pixel takes three bytes stored as blue, green, red.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        b_anag = New Bitmap(width, height, PixelFormat.Format24bppRgb)
        r_anag = New Rectangle(0, 0, width, height)
        b_3ddm = New Bitmap(width, height, PixelFormat.Format24bppRgb)
        r_3ddm = New Rectangle(0, 0, width, height)
        b_chleft = New Bitmap(width, height, PixelFormat.Format24bppRgb)
        r_chleft = New Rectangle(0, 0, width, height)
        b_chright = New Bitmap(width, height, PixelFormat.Format24bppRgb)
        r_chright = New Rectangle(0, 0, width, height)
        'length in bytes of one 24bpp row
        i_width = width * 3
    End Sub

    '--BUSINESS METHODS (Requests)
    Public Function RequestAnaglyph(ByVal image As Bitmap, ByVal depthmap As Bitmap) As Boolean
        Try
            ' MaxDepth must stay above MinDepth. Example: MaxDepthPixel 20, MinDepth 10 and
            ' MaxDepth 210 give 0.1, so a depth of 100 shifts by 9 pixels.
            Dim hfactor As Double = i_hscale / (b_maxp - b_minp) 'data conversion factor

            ' Both inputs are locked in the order image, then depth map, which serializes requests
            ' that share either bitmap object.
            SyncLock (image)
                SyncLock (depthmap)

                    ' The loops walk the depth map's size, but the same byte offset addresses the
                    ' image and the outputs, so all of them need to share the constructor width.
                    Dim rect_dm As New Rectangle(0, 0, depthmap.Width, depthmap.Height) '3d Depth Map

                    Dim bm_dm As BitmapData = depthmap.LockBits(rect_dm, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)

                    Dim rect_sm As New Rectangle(0, 0, image.Width, image.Height)

                    Dim bm_sm As BitmapData = image.LockBits(rect_sm, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                    Dim bm_anag As BitmapData = b_anag.LockBits(r_anag, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

                    ' A new bitmap starts with every byte zero, so the first write to any target
                    ' always passes the depth comparisons below.
                    b_3ddm = New Bitmap(b_3ddm.Width, b_3ddm.Height)
                    Dim bm_3ddm As BitmapData = b_3ddm.LockBits(r_3ddm, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

                    Dim j, p, q As Integer
                    Dim depth As Byte
                    Dim px_addr As IntPtr 'Pixel Address
                    Dim i_Disp As Integer 'Calculated Displacement
                    Dim px_sm() As Byte
                    Dim mRp, mGp As Double

                    ' The row start skips MaxDepthPixel pixels, matching the first column of the
                    ' inner loop.
                    For j = 0 To depthmap.Height - 1
                        'begin from white
                        px_addr = j * i_width + i_hscale * 3

                        ' Skipping MaxDepthPixel columns at each edge keeps every shifted write
                        ' inside the row. When MaxDepthPixel exceeds half the width, no column is
                        ' processed.
                        For p = i_hscale To depthmap.Width - 1 - i_hscale

                            ' Only the green byte of the depth map is read as the depth.
                            depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 1)

                            i_Disp = 0
                            If depth <= b_minp Then
                                i_Disp = 0
                            ElseIf depth >= b_maxp Then
                                i_Disp = i_hscale
                            Else
                                ' Depth is offset by MinDepth, and the Double result is
                                ' rounded when stored as an Integer.
                                i_Disp = (depth - b_minp) * hfactor
                            End If

                            ReDim px_sm(2)
                            ' Copies the source pixel as blue, green, red.
                            Marshal.Copy(bm_sm.Scan0 + px_addr, px_sm, 0, 3)
                            ' Green is never shifted, so the anaglyph keeps the source green at
                            ' its own position.
                            Marshal.WriteByte(bm_anag.Scan0 + px_addr + 1, px_sm(1))
                            Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + 1, depth)

                            'write px_sm(2) to image, channel 1 (cyanic, left)
                            'the depthmap channel 2 will be written only if there is no object (priority to the most far one)
                            If Marshal.ReadByte(bm_3ddm.Scan0 + px_addr - (i_Disp * 3) + 2) <= depth Then
                                ' Red goes i_Disp pixels to the left, but only when the red depth
                                ' buffer at that target holds no greater depth. Ties overwrite, so
                                ' a later pixel of equal depth wins.
                                Marshal.WriteByte(bm_anag.Scan0 + px_addr - (i_Disp * 3) + 2, px_sm(2))
                                Marshal.WriteByte(bm_3ddm.Scan0 + px_addr - (i_Disp * 3) + 2, depth)
                            End If

                            If Marshal.ReadByte(bm_3ddm.Scan0 + px_addr + (i_Disp * 3)) <= depth Then
                                ' Blue goes i_Disp pixels to the right, using the blue depth
                                ' buffer the same way.
                                Marshal.WriteByte(bm_anag.Scan0 + px_addr + (i_Disp * 3), px_sm(0))
                                Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (i_Disp * 3), depth)
                            End If

                            'mRp is the slope of the right side, mGp the left one
                            ' Only a shift uses them, and only a shift keeps both neighbours inside
                            ' the row margin.
                            If i_Disp Then
                                ' Example: the current blue is 100, the next pixel's blue is 160
                                ' and the shift is 2, so mRp = 60/3 = 20. Dividing by i_Disp+1
                                ' keeps every filled value strictly between the two colors, so the
                                ' Byte writes cannot overflow.
                                mRp = (CInt(Marshal.ReadByte(bm_sm.Scan0 + px_addr + 3)) - px_sm(0)) / (i_Disp + 1)
                                mGp = (CInt(Marshal.ReadByte(bm_sm.Scan0 + px_addr - 3 + 2)) - px_sm(2)) / (i_Disp + 1)
                            End If

                            ' The fill covers the gap between a pixel's own position and its
                            ' shifted copies. It writes without checking the depth buffers.
                            If b_smoothing Then
                                'write the basecolor value until it reach the right side color value
                                'write the last Green dot
                                If i_Disp Then
                                    For q = 0 To i_Disp - 1
                                        ' This reads the next pixel's depth, so it is the same on
                                        ' every pass of the loop.
                                        depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 3 + 1)

                                        ' The blue fill is skipped when the next pixel has depth
                                        ' zero.
                                        If depth > 0 Then
                                            'green channel, right side goes in the middle mR/G
                                            Marshal.WriteByte(bm_anag.Scan0 + px_addr + (q * 3), px_sm(0) + (q * mRp))
                                            ' With the example above, q=0 writes 100 at the
                                            ' pixel's own position and q=1 writes 120 one pixel
                                            ' right, just short of the shifted blue at two pixels.
                                            Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (q * 3), depth)
                                        End If

                                        depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 3 + 1)
                                        'chan blue, left side goes in the middle mG/B
                                        Marshal.WriteByte(bm_anag.Scan0 + px_addr + (-q * 3) + 2, px_sm(2) + ((i_Disp - q) * mGp))
                                        ' The red fill steps left from the pixel's own position.
                                        ' With a current red of 50, a previous red of 80 and a
                                        ' shift of 2, mGp is 10, so it writes 70 here and then 60
                                        ' one pixel left.
                                        Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (-q * 3) + 2, depth)
                                    Next q
                                End If
                            End If

                            ' Moves one pixel right within the row.
                            px_addr += 3

                        Next p
                    Next j

                    'UNLOCK SECTION
                    depthmap.UnlockBits(bm_dm)
                    ' Unlocking writes the pixel changes back into the bitmaps.
                    image.UnlockBits(bm_sm)
                    b_anag.UnlockBits(bm_anag)
                    b_3ddm.UnlockBits(bm_3ddm)
                End SyncLock
            End SyncLock
            Return True
        Catch ex As Exception
            ' Any exception, including a size mismatch or an invalid lock, is reported only as
            ' False.
            Return False
        End Try
    End Function

    Public Function RequestStereoscopic(ByVal image As Bitmap, ByVal depthmap As Bitmap) As Boolean
        Try
            ' Unlike the anaglyph, the depth is scaled from zero, not from MinDepth. With
            ' MaxDepthPixel 20 and MinDepth 50, a depth of 51 already shifts by 51*20/255 = 4
            ' pixels.
            Dim hfactor As Double = i_hscale / 255 'data conversion factor

            SyncLock (image)
                SyncLock (depthmap)

                    Dim rect_dm As New Rectangle(0, 0, depthmap.Width, depthmap.Height) '3d Depth Map
                    Dim bm_dm As BitmapData = depthmap.LockBits(rect_dm, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)

                    Dim rect_sm As New Rectangle(0, 0, image.Width, image.Height)
                    Dim bm_sm As BitmapData = image.LockBits(rect_sm, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)

                    Dim bm_cl As BitmapData = b_chleft.LockBits(r_chleft, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
                    Dim bm_cr As BitmapData = b_chright.LockBits(r_chright, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

                    ' A fresh zeroed depth buffer per call, so occupancy from an earlier request
                    ' never blocks writes.
                    b_3ddm = New Bitmap(b_3ddm.Width, b_3ddm.Height)
                    Dim bm_3ddm As BitmapData = b_3ddm.LockBits(r_3ddm, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

                    Dim j, p, q As Integer
                    Dim depth As Byte
                    Dim px_addr As IntPtr 'Pixel Address
                    Dim i_Disp As Integer 'Calculated Displacement
                    Dim px_sm() As Byte
                    Dim mB, mG, mR As Double
                    Dim lR, lG, lB As Double
                    Dim px_buff() As Byte

                    For j = 0 To depthmap.Height - 1
                        'begin from white
                        px_addr = j * i_width + i_hscale * 3

                        For p = i_hscale To depthmap.Width - 1 - i_hscale

                            ' Depth comes from the green byte, as in RequestAnaglyph.
                            depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 1)

                            i_Disp = 0
                            If depth <= b_minp Then
                                i_Disp = 0
                            ElseIf depth >= b_maxp Then
                                i_Disp = i_hscale
                            Else
                                ' Because depth stays below MaxDepth here, the result is below
                                ' MaxDepthPixel. For example, 128*20/255 = 10.04, which is stored
                                ' as 10.
                                i_Disp = depth * hfactor
                            End If

                            ReDim px_sm(2)
                            Marshal.Copy(bm_sm.Scan0 + px_addr, px_sm, 0, 3)

                            ' Only the depth buffer gets the unshifted value, because neither
                            ' channel image shows the pixel at its own position.
                            Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + 1, depth)

                            'simply overwrite for the special (unsupported) BACKGROUND case
                            If Marshal.ReadByte(bm_3ddm.Scan0 + px_addr - (i_Disp * 3) + 2) <= depth Then
                                ' All three color bytes go to the left image i_Disp pixels left,
                                ' guarded by the red depth buffer.
                                Marshal.Copy(px_sm, 0, bm_cl.Scan0 + px_addr - (i_Disp * 3), 3)
                                Marshal.WriteByte(bm_3ddm.Scan0 + px_addr - (i_Disp * 3) + 2, depth)
                            End If

                            If Marshal.ReadByte(bm_3ddm.Scan0 + px_addr + (i_Disp * 3)) <= depth Then
                                ' All three color bytes go to the right image i_Disp pixels right,
                                ' guarded by the blue depth buffer.
                                Marshal.Copy(px_sm, 0, bm_cr.Scan0 + px_addr + (i_Disp * 3), 3)
                                Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (i_Disp * 3), depth)
                            End If

                            ReDim px_buff(2)
                            ' The m values step toward the previous pixel for the left fill; the l
                            ' values step toward the next pixel for the right fill. Only a shift uses
                            ' them, and only a shift keeps both neighbours inside the row margin.
                            If i_Disp Then
                                ' Reads the previous pixel, which feeds the left-image fill.
                                Marshal.Copy(bm_sm.Scan0 + px_addr - 3, px_buff, 0, 3)

                                mR = (CInt(px_buff(2)) - px_sm(2)) / (i_Disp + 1)
                                mG = (CInt(px_buff(1)) - px_sm(1)) / (i_Disp + 1)
                                mB = (CInt(px_buff(0)) - px_sm(0)) / (i_Disp + 1)

                                'the next one
                                Marshal.Copy(bm_sm.Scan0 + px_addr + 3, px_buff, 0, 3)
                                ' Reads the next pixel, which feeds the right-image fill.
                                lR = (CInt(px_buff(2)) - px_sm(2)) / (i_Disp + 1)
                                lG = (CInt(px_buff(1)) - px_sm(1)) / (i_Disp + 1)
                                lB = (CInt(px_buff(0)) - px_sm(0)) / (i_Disp + 1)
                            End If

                            If b_smoothing Then
                                'write the basecolor value until it reach the right side color value
                                'write the last Green dot
                                If i_Disp Then
                                    ' Each pass q fills one pixel to the right in the right image
                                    ' and one pixel to the left in the left image, covering the
                                    ' i_Disp-pixel gap next to each shifted copy.
                                    For q = 0 To i_Disp - 1
                                        depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 3 + 1)

                                        If depth > 0 Then
                                            ' Each channel is interpolated toward the next pixel,
                                            ' so q=0 writes the source color unchanged, and each
                                            ' value stays between the two colors.
                                            px_buff(0) = px_sm(0) + (q * lB)
                                            px_buff(1) = px_sm(1) + (q * lG)
                                            px_buff(2) = px_sm(2) + (q * lR)
                                            Marshal.Copy(px_buff, 0, bm_cr.Scan0 + px_addr + (q * 3), 3)
                                            Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (q * 3), depth)
                                        End If

                                        depth = Marshal.ReadByte(bm_dm.Scan0 + px_addr + 3 + 1)

                                        ' The left fill runs from the previous pixel's color
                                        ' toward the source color. The weight
                                        ' (i_Disp-q)/(i_Disp+1) is below one, so each value stays
                                        ' within Byte range.
                                        px_buff(0) = px_sm(0) + ((i_Disp - q) * mB)
                                        px_buff(1) = px_sm(1) + ((i_Disp - q) * mG)
                                        px_buff(2) = px_sm(2) + ((i_Disp - q) * mR)
                                        Marshal.Copy(px_buff, 0, bm_cl.Scan0 + px_addr + (-q * 3), 3)
                                        ' Left-image fills record their depth in the red buffer,
                                        ' matching the guard used for left-shifted copies.
                                        Marshal.WriteByte(bm_3ddm.Scan0 + px_addr + (-q * 3) + 2, depth)
                                    Next q
                                End If
                            End If
                            px_addr += 3
                        Next p
                    Next j

                    'UNLOCK SECTION
                    depthmap.UnlockBits(bm_dm)
                    image.UnlockBits(bm_sm)
                    b_chleft.UnlockBits(bm_cl)
                    b_chright.UnlockBits(bm_cr)
                    b_3ddm.UnlockBits(bm_3ddm)
                End SyncLock
            End SyncLock
            ' True means both channel images were fully rewritten, apart from the skipped edge
            ' margins.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' JPEG output uses jpgq as the encoder quality, while any other format is saved with that
    ''' format's default settings.
    ''' </summary>
    Public Function SaveAnaglyph(ByVal filename As String, _
    ByVal format As ImageFormat, Optional ByVal jpgq As Integer = 80) As Boolean
        Try
            If format Is ImageFormat.Jpeg Then
                Dim myImageCodecInfo As ImageCodecInfo
                myImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)
                Dim myEncoderParameters As New EncoderParameters(1)
                myEncoderParameters.Param(0) = _
                    New EncoderParameter(Encoder.Quality, jpgq)
                b_anag.Save(filename, myImageCodecInfo, myEncoderParameters)
            Else
                b_anag.Save(filename, format)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Always saves as JPEG. It joins the left and right images side by side into a temporary
    ''' bitmap, which Using disposes after the save.
    ''' </summary>
    Public Function SaveStereoscopic(ByVal filename As String, Optional ByVal q As Integer = 80) As Boolean
        Try
            ' If the double-channel property returns Nothing, the call to Save throws and the
            ' method returns False.
            Using bm As Bitmap = Stereoscopic_DoubleChannel
                Dim myImageCodecInfo As ImageCodecInfo
                myImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)
                Dim myEncoderParameters As New EncoderParameters(1)
                myEncoderParameters.Param(0) = _
                    New EncoderParameter(Encoder.Quality, q)
                bm.Save(filename, myImageCodecInfo, myEncoderParameters)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '--INTERNAL ROUTINES
    Private Shared Function GetEncoderInfo(ByVal format As ImageFormat) As ImageCodecInfo
        ' Searches the installed GDI+ encoders linearly for one whose FormatID equals the format's
        ' Guid.
        Dim j As Integer
        Dim encoders() As ImageCodecInfo
        encoders = ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).FormatID = format.Guid Then
                Return encoders(j)
            End If
        Next
        ' Returns Nothing when no installed encoder matches.
        Return Nothing
    End Function

    '--PROPERTIES
    Public ReadOnly Property Anaglyph() As Bitmap
        Get
            ' Returns the internal bitmap itself, so later requests change what the caller holds.
            Return b_anag
        End Get
    End Property

    Public ReadOnly Property Stereoscopic_RightChannel() As Bitmap
        Get
            Return b_chright
        End Get
    End Property

    Public ReadOnly Property Stereoscopic_LeftChannel() As Bitmap
        Get
            Return b_chleft
        End Get
    End Property

    ''' <summary>
    ''' Builds a new bitmap on each get, which the caller must dispose.
    ''' </summary>
    Public ReadOnly Property Stereoscopic_DoubleChannel() As Bitmap
        Get
            Try
                ' Twice the left image's width. The right image is drawn from its midpoint, so
                ' both halves come out the same size.
                Dim bm As New Bitmap(Stereoscopic_LeftChannel.Width * 2, Stereoscopic_LeftChannel.Height)
                Dim g As Graphics = Graphics.FromImage(bm)
                'Draws the left channel at X = 0 and the right channel
                'at the horizontal center of the double-width image.
                g.DrawImage(Me.Stereoscopic_LeftChannel, New Point(0, 0))
                g.DrawImage(Me.Stereoscopic_RightChannel, _
                    New Point(bm.Width / 2, 0))
                g.Dispose()
                ' The Graphics object is already disposed. Only the bitmap outlives the property.
                Return bm
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property DepthMap_3D() As Bitmap
        Get
            ' Each request replaces this bitmap, so a reference taken earlier keeps the older
            ' depth buffer.
            Return b_3ddm
        End Get
    End Property

    ''' <summary>
    ''' Sets both the largest shift in pixels and the margin skipped at each row edge.
    ''' </summary>
    Public Property MaxDepthPixel() As Integer
        Get
            Return i_hscale
        End Get
        Set(ByVal value As Integer)
            i_hscale = value
        End Set
    End Property

    ''' <summary>
    ''' Read on every pixel of both requests. When True, the gaps left by shifting are filled by
    ''' interpolation.
    ''' </summary>
    Public Property Smoothing() As Boolean
        Get
            Return b_smoothing
        End Get
        Set(ByVal value As Boolean)
            b_smoothing = value
        End Set
    End Property


    ''' <summary>
    ''' Not checked against MaxDepth. RequestAnaglyph divides by the difference between them.
    ''' </summary>
    Public Property MinDepth() As Byte
        Get
            Return b_minp
        End Get
        Set(ByVal value As Byte)
            b_minp = value
        End Set
    End Property

    ''' <summary>
    ''' Depths at or above this value get the full shift in both requests.
    ''' </summary>
    Public Property MaxDepth() As Byte
        Get
            Return b_maxp
        End Get
        Set(ByVal value As Byte)
            b_maxp = value
        End Set
    End Property
End Class
