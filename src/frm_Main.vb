''' <summary>
''' Drives a window that shows live color and depth previews from the kinect object, turns them into
''' a 3D image through the _3d object, and saves the result. The kinect events only invalidate the
''' preview boxes, and the Paint handlers then draw the current bitmaps. In realtime mode, each
''' depth update also runs the capture handler. Control changes push settings straight into _3d or
''' kinect, and the two depth bounds keep each other apart. Capture should run before saving, since
''' bt_save compares the shown image with _3d.Anaglyph to pick how to save, and the device is
''' started when the form is first shown and stopped when it closes.
''' </summary>
Public Class frm_Main
#Region "Vars"
    ''' <summary>
    ''' Constructed with 580 and 435, the same source size that the Paint handlers cut from the
    ''' preview bitmaps.
    ''' </summary>
    Private _3d As New c_3D(580, 435)
    '--Kinect--
    Private WithEvents kinect As New c_Kinect
    Private Sub kinect_DepthUpdated() Handles kinect.DepthUpdated
        Try
            ' Invalidating only queues a repaint, and pb_depth_Paint does the drawing; the capture
            ' handler is reused with Nothing arguments because it reads neither.
            pb_depth.Invalidate()
            If cb_realtime.Checked Then
                bt_capture_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Time of the previous image event, kept to measure the gap for the frame rate label.
    ''' </summary>
    Dim lastimagetime As Date
    Private Sub kinect_ImageUpdated() Handles kinect.ImageUpdated
        Try
            Dim interval As TimeSpan = Date.Now - lastimagetime
            ' Frames per second from the gap since the last image, e.g. an interval of 0 s 40 ms
            ' gives 1000 / 40 = 25.
            lbl_fps.Text = Math.Round(1000 / (interval.Seconds * 1000 + interval.Milliseconds), 2)
            lastimagetime = Date.Now
            pb_image.Invalidate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub pb_image_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pb_image.Paint
        If kinect.OptimazedImage Is Nothing Then
            Return
        End If
        ' Reading the property once into a local means the lock and the draw both use the same
        ' bitmap reference.
        Dim _temp As Bitmap = kinect.OptimazedImage
        SyncLock _temp
            ' Scales the 580 by 435 source area down into a 189 by 142 preview while holding the
            ' lock on that bitmap.
            e.Graphics.DrawImage(_temp, New Rectangle(0, 0, 189, 142), New Rectangle(0, 0, 580, 435), GraphicsUnit.Pixel)
        End SyncLock
    End Sub
    Private Sub pb_depth_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pb_depth.Paint
        If kinect.OptimazedDepth Is Nothing Then
            Return
        End If
        Dim _temp As Bitmap = kinect.OptimazedDepth
        SyncLock _temp
            ' Same scaling and locking as the image preview, applied to the depth bitmap.
            e.Graphics.DrawImage(_temp, New Rectangle(0, 0, 189, 142), New Rectangle(0, 0, 580, 435), GraphicsUnit.Pixel)
        End SyncLock
    End Sub
#End Region
#Region "Changes"
    Private Sub cb_softdisplace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_softdisplace.CheckedChanged
        _3d.Smoothing = cb_softdisplace.Checked
    End Sub
    Private Sub nud_displacescale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nud_displacescale.ValueChanged
        _3d.MaxDepthPixel = nud_displacescale.Value
    End Sub
    Private Sub nud_mindepth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nud_mindepth.ValueChanged
        _3d.MinDepth = nud_mindepth.Value
        ' Keeps max above min: a min of 500 makes 501 the lowest allowed max, and NumericUpDown
        ' raises a smaller max to that floor, which fires nud_maxdepth_ValueChanged in turn.
        nud_maxdepth.Minimum = nud_mindepth.Value + 1
    End Sub
    Private Sub nud_maxdepth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nud_maxdepth.ValueChanged
        _3d.MaxDepth = nud_maxdepth.Value
        ' Mirror rule: a max of 800 caps min at 799.
        nud_mindepth.Maximum = nud_maxdepth.Value - 1
    End Sub
    Private Sub cb_depthcorrection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_depthcorrection.CheckedChanged
        kinect.DepthCorrection = cb_depthcorrection.Checked
    End Sub
    Private Sub cb_inverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_inverse.CheckedChanged
        kinect.InverseDepth = cb_inverse.Checked
    End Sub
    Private Sub nud_captureconfidence_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nud_captureconfidence.ValueChanged
        kinect.FrameToReport = nud_captureconfidence.Value
    End Sub
#End Region
    Private Sub bt_capture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_capture.Click
        Try
            ' Only the checked mode runs; with neither radio button checked, nothing is captured
            ' and both boxes keep their images.
            If rb_anag.Checked = True Then
                _3d.RequestAnaglyph(kinect.OptimazedImage, kinect.OptimazedDepth)
                pb_3ddepth.Image = _3d.DepthMap_3D
                pb_3d.Image = _3d.Anaglyph
            ElseIf rb_stereo.Checked = True Then
                _3d.RequestStereoscopic(kinect.OptimazedImage, kinect.OptimazedDepth)
                pb_3ddepth.Image = _3d.DepthMap_3D
                pb_3d.Image = _3d.Stereoscopic_DoubleChannel
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub bt_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_save.Click
        Try
            Dim sav As New SaveFileDialog
            sav.CheckPathExists = True
            sav.Title = "Save File"
            ' The branch rests on the shown image being the very object _3d.Anaglyph returns, so
            ' it follows whichever mode was captured last; two Nothing values also count as equal
            ' here.
            If Object.Equals(pb_3d.Image, _3d.Anaglyph) Then
                sav.Filter = "JPEG|*.jpg|PNG|*.png|BMP|*.bmp|GIF|*.gif|TIFF|*.tif"
                If sav.ShowDialog() = DialogResult.OK Then
                    Dim format As Imaging.ImageFormat
                    ' The format follows the typed extension, case-insensitively: "Out.PNG" gives
                    ' Png, while ".jpeg" or no extension falls through to Jpeg.
                    Select Case System.IO.Path.GetExtension(sav.FileName).ToLower.Trim
                        Case ".png"
                            format = Imaging.ImageFormat.Png
                        Case ".bmp"
                            format = Imaging.ImageFormat.Bmp
                        Case ".gif"
                            format = Imaging.ImageFormat.Gif
                        Case ".tif"
                            format = Imaging.ImageFormat.Tiff
                        Case Else
                            format = Imaging.ImageFormat.Jpeg
                    End Select
                    ' A False return is reported as a save error, and the quality value is passed
                    ' whatever format was picked.
                    If _3d.SaveAnaglyph(sav.FileName, format, nud_jpegquality.Value) = False Then
                        MessageBox.Show("Can not save file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show("Image saved to " & sav.FileName, "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                ' Any shown image other than the anaglyph is offered only as a stereo pair in the
                ' .jps format.
                sav.Filter = "Stereoscopic JPEG|*.jps"
                If sav.ShowDialog() = DialogResult.OK Then
                    If _3d.SaveStereoscopic(sav.FileName, nud_jpegquality.Value) = False Then
                        MessageBox.Show("Can not save file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show("Image saved to " & sav.FileName, "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub frm_Main_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Errors while stopping are swallowed so they never interrupt closing.
            kinect.Stop()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frm_Main_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            kinect.Start("")
        Catch ex As Exception
            ' Retry re-runs this handler, so the user can retry any number of times; Cancel
            ' disables every top-level control except link labels, which stay usable.
            If MessageBox.Show(ex.Message, "Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then
                frm_Main_Shown(Nothing, Nothing)
            Else
                For Each ctl As Control In Controls
                    If Not TypeOf ctl Is LinkLabel Then
                        ctl.Enabled = False
                    End If
                Next
            End If
        End Try
    End Sub

    Private Sub cb_realtime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_realtime.CheckedChanged
        ' Saving is turned off while realtime capture keeps replacing the shown images.
        bt_save.Enabled = Not cb_realtime.Checked
    End Sub

    Private Sub lbl_sf_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbl_sf.LinkClicked
        Try
            ' If the link cannot be opened, its target is shown in a message box instead.
            Process.Start("mailto:author@contact.example")
        Catch ex As Exception
            MessageBox.Show("author@contact.example")
        End Try
    End Sub

    Private Sub lbl_kd_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbl_kd.LinkClicked
        Try
            ' Same fallback as the other link: the target is shown when it cannot be opened.
            Process.Start("http://devsite.example")
        Catch ex As Exception
            MessageBox.Show("http://devsite.example")
        End Try
    End Sub
End Class
