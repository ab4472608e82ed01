<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Main))
        Me.pb_image = New System.Windows.Forms.PictureBox
        Me.pb_depth = New System.Windows.Forms.PictureBox
        Me.pb_3d = New System.Windows.Forms.PictureBox
        Me.cb_softdisplace = New System.Windows.Forms.CheckBox
        Me.nud_displacescale = New System.Windows.Forms.NumericUpDown
        Me.nud_mindepth = New System.Windows.Forms.NumericUpDown
        Me.pb_3ddepth = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.nud_maxdepth = New System.Windows.Forms.NumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.nud_jpegquality = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.bt_save = New System.Windows.Forms.Button
        Me.bt_capture = New System.Windows.Forms.Button
        Me.rb_stereo = New System.Windows.Forms.RadioButton
        Me.rb_anag = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cb_inverse = New System.Windows.Forms.CheckBox
        Me.cb_depthcorrection = New System.Windows.Forms.CheckBox
        Me.nud_captureconfidence = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.lbl_fps = New System.Windows.Forms.Label
        Me.cb_realtime = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lbl_sf = New System.Windows.Forms.LinkLabel
        Me.lbl_kd = New System.Windows.Forms.LinkLabel
        CType(Me.pb_image, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_depth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_3d, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_displacescale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_mindepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_3ddepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nud_maxdepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nud_jpegquality, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nud_captureconfidence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pb_image
        '
        Me.pb_image.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_image.Location = New System.Drawing.Point(12, 12)
        Me.pb_image.Name = "pb_image"
        Me.pb_image.Size = New System.Drawing.Size(189, 142)
        Me.pb_image.TabIndex = 0
        Me.pb_image.TabStop = False
        '
        'pb_depth
        '
        Me.pb_depth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_depth.Location = New System.Drawing.Point(208, 12)
        Me.pb_depth.Name = "pb_depth"
        Me.pb_depth.Size = New System.Drawing.Size(189, 142)
        Me.pb_depth.TabIndex = 1
        Me.pb_depth.TabStop = False
        '
        'pb_3d
        '
        Me.pb_3d.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pb_3d.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_3d.Location = New System.Drawing.Point(12, 160)
        Me.pb_3d.Name = "pb_3d"
        Me.pb_3d.Size = New System.Drawing.Size(581, 435)
        Me.pb_3d.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb_3d.TabIndex = 4
        Me.pb_3d.TabStop = False
        '
        'cb_softdisplace
        '
        Me.cb_softdisplace.AutoSize = True
        Me.cb_softdisplace.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_softdisplace.Checked = True
        Me.cb_softdisplace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_softdisplace.Location = New System.Drawing.Point(5, 19)
        Me.cb_softdisplace.Name = "cb_softdisplace"
        Me.cb_softdisplace.Size = New System.Drawing.Size(117, 17)
        Me.cb_softdisplace.TabIndex = 0
        Me.cb_softdisplace.Text = "Smooth Displacing:"
        Me.cb_softdisplace.UseVisualStyleBackColor = True
        '
        'nud_displacescale
        '
        Me.nud_displacescale.Location = New System.Drawing.Point(171, 40)
        Me.nud_displacescale.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nud_displacescale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_displacescale.Name = "nud_displacescale"
        Me.nud_displacescale.Size = New System.Drawing.Size(120, 20)
        Me.nud_displacescale.TabIndex = 1
        Me.nud_displacescale.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'nud_mindepth
        '
        Me.nud_mindepth.Location = New System.Drawing.Point(171, 66)
        Me.nud_mindepth.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.nud_mindepth.Name = "nud_mindepth"
        Me.nud_mindepth.Size = New System.Drawing.Size(120, 20)
        Me.nud_mindepth.TabIndex = 2
        Me.nud_mindepth.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'pb_3ddepth
        '
        Me.pb_3ddepth.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pb_3ddepth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_3ddepth.Location = New System.Drawing.Point(404, 12)
        Me.pb_3ddepth.Name = "pb_3ddepth"
        Me.pb_3ddepth.Size = New System.Drawing.Size(189, 142)
        Me.pb_3ddepth.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb_3ddepth.TabIndex = 11
        Me.pb_3ddepth.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.nud_maxdepth)
        Me.GroupBox1.Controls.Add(Me.cb_softdisplace)
        Me.GroupBox1.Controls.Add(Me.nud_displacescale)
        Me.GroupBox1.Controls.Add(Me.nud_mindepth)
        Me.GroupBox1.Location = New System.Drawing.Point(599, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(297, 120)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Displace"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Max Depth (1-255):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Min Depth (0-254):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Displace Scale (Pixel):"
        '
        'nud_maxdepth
        '
        Me.nud_maxdepth.Location = New System.Drawing.Point(171, 92)
        Me.nud_maxdepth.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nud_maxdepth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_maxdepth.Name = "nud_maxdepth"
        Me.nud_maxdepth.Size = New System.Drawing.Size(120, 20)
        Me.nud_maxdepth.TabIndex = 3
        Me.nud_maxdepth.Value = New Decimal(New Integer() {240, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.nud_jpegquality)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.bt_save)
        Me.GroupBox2.Controls.Add(Me.bt_capture)
        Me.GroupBox2.Controls.Add(Me.rb_stereo)
        Me.GroupBox2.Controls.Add(Me.rb_anag)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(599, 239)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(297, 114)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "3D"
        '
        'nud_jpegquality
        '
        Me.nud_jpegquality.Location = New System.Drawing.Point(252, 86)
        Me.nud_jpegquality.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_jpegquality.Name = "nud_jpegquality"
        Me.nud_jpegquality.Size = New System.Drawing.Size(39, 20)
        Me.nud_jpegquality.TabIndex = 11
        Me.nud_jpegquality.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(174, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "JPEG Quality:"
        '
        'bt_save
        '
        Me.bt_save.Location = New System.Drawing.Point(93, 83)
        Me.bt_save.Name = "bt_save"
        Me.bt_save.Size = New System.Drawing.Size(75, 23)
        Me.bt_save.TabIndex = 10
        Me.bt_save.Text = "Save as file"
        Me.bt_save.UseVisualStyleBackColor = True
        '
        'bt_capture
        '
        Me.bt_capture.Location = New System.Drawing.Point(12, 83)
        Me.bt_capture.Name = "bt_capture"
        Me.bt_capture.Size = New System.Drawing.Size(75, 23)
        Me.bt_capture.TabIndex = 9
        Me.bt_capture.Text = "Capture"
        Me.bt_capture.UseVisualStyleBackColor = True
        '
        'rb_stereo
        '
        Me.rb_stereo.AutoSize = True
        Me.rb_stereo.Location = New System.Drawing.Point(28, 60)
        Me.rb_stereo.Name = "rb_stereo"
        Me.rb_stereo.Size = New System.Drawing.Size(87, 17)
        Me.rb_stereo.TabIndex = 8
        Me.rb_stereo.Text = "Stereoscopic"
        Me.rb_stereo.UseVisualStyleBackColor = True
        '
        'rb_anag
        '
        Me.rb_anag.AutoSize = True
        Me.rb_anag.Checked = True
        Me.rb_anag.Location = New System.Drawing.Point(28, 36)
        Me.rb_anag.Name = "rb_anag"
        Me.rb_anag.Size = New System.Drawing.Size(127, 17)
        Me.rb_anag.TabIndex = 7
        Me.rb_anag.TabStop = True
        Me.rb_anag.Text = "Anaglyph (Red/Cyan)"
        Me.rb_anag.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Type:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cb_inverse)
        Me.GroupBox3.Controls.Add(Me.cb_depthcorrection)
        Me.GroupBox3.Controls.Add(Me.nud_captureconfidence)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(599, 137)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(297, 96)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Depth"
        '
        'cb_inverse
        '
        Me.cb_inverse.AutoSize = True
        Me.cb_inverse.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_inverse.Checked = True
        Me.cb_inverse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_inverse.Location = New System.Drawing.Point(5, 42)
        Me.cb_inverse.Name = "cb_inverse"
        Me.cb_inverse.Size = New System.Drawing.Size(64, 17)
        Me.cb_inverse.TabIndex = 5
        Me.cb_inverse.Text = "Inverse:"
        Me.cb_inverse.UseVisualStyleBackColor = True
        '
        'cb_depthcorrection
        '
        Me.cb_depthcorrection.AutoSize = True
        Me.cb_depthcorrection.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_depthcorrection.Checked = True
        Me.cb_depthcorrection.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_depthcorrection.Location = New System.Drawing.Point(4, 19)
        Me.cb_depthcorrection.Name = "cb_depthcorrection"
        Me.cb_depthcorrection.Size = New System.Drawing.Size(108, 17)
        Me.cb_depthcorrection.TabIndex = 4
        Me.cb_depthcorrection.Text = "Depth correcting:"
        Me.cb_depthcorrection.UseVisualStyleBackColor = True
        '
        'nud_captureconfidence
        '
        Me.nud_captureconfidence.Location = New System.Drawing.Point(171, 65)
        Me.nud_captureconfidence.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nud_captureconfidence.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_captureconfidence.Name = "nud_captureconfidence"
        Me.nud_captureconfidence.Size = New System.Drawing.Size(120, 20)
        Me.nud_captureconfidence.TabIndex = 6
        Me.nud_captureconfidence.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(141, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Capture confidence (Frame):"
        '
        'lbl_fps
        '
        Me.lbl_fps.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_fps.AutoSize = True
        Me.lbl_fps.Location = New System.Drawing.Point(856, 546)
        Me.lbl_fps.Name = "lbl_fps"
        Me.lbl_fps.Size = New System.Drawing.Size(34, 13)
        Me.lbl_fps.TabIndex = 15
        Me.lbl_fps.Text = "10.55"
        Me.lbl_fps.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cb_realtime
        '
        Me.cb_realtime.AutoSize = True
        Me.cb_realtime.BackColor = System.Drawing.Color.Transparent
        Me.cb_realtime.Location = New System.Drawing.Point(599, 545)
        Me.cb_realtime.Name = "cb_realtime"
        Me.cb_realtime.Size = New System.Drawing.Size(67, 17)
        Me.cb_realtime.TabIndex = 16
        Me.cb_realtime.Text = "Realtime"
        Me.cb_realtime.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(596, 490)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(303, 52)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Generating anaglyph pictures need 3-30MB ram read/write, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Stereoscopi" & _
            "c proccess also need 5-60MB read/write. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Depending to scale value " & _
            "and environment.  It is why we can't " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "do it fast. "
        '
        'lbl_sf
        '
        Me.lbl_sf.AutoSize = True
        Me.lbl_sf.Location = New System.Drawing.Point(600, 582)
        Me.lbl_sf.Name = "lbl_sf"
        Me.lbl_sf.Size = New System.Drawing.Size(86, 13)
        Me.lbl_sf.TabIndex = 18
        Me.lbl_sf.TabStop = True
        Me.lbl_sf.Text = "Alex Morgan"
        '
        'lbl_kd
        '
        Me.lbl_kd.AutoSize = True
        Me.lbl_kd.Location = New System.Drawing.Point(689, 582)
        Me.lbl_kd.Name = "lbl_kd"
        Me.lbl_kd.Size = New System.Drawing.Size(68, 13)
        Me.lbl_kd.TabIndex = 19
        Me.lbl_kd.TabStop = True
        Me.lbl_kd.Text = "(DevSite)"
        '
        'frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 606)
        Me.Controls.Add(Me.lbl_kd)
        Me.Controls.Add(Me.lbl_sf)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cb_realtime)
        Me.Controls.Add(Me.lbl_fps)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pb_3ddepth)
        Me.Controls.Add(Me.pb_3d)
        Me.Controls.Add(Me.pb_depth)
        Me.Controls.Add(Me.pb_image)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Main"
        Me.Text = "Kinect 3D Photo Capture Tool (K3DPCT)"
        CType(Me.pb_image, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_depth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_3d, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_displacescale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_mindepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_3ddepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nud_maxdepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nud_jpegquality, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nud_captureconfidence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pb_image As System.Windows.Forms.PictureBox
    Friend WithEvents pb_depth As System.Windows.Forms.PictureBox
    Friend WithEvents pb_3d As System.Windows.Forms.PictureBox
    Friend WithEvents cb_softdisplace As System.Windows.Forms.CheckBox
    Friend WithEvents nud_displacescale As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_mindepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents pb_3ddepth As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents nud_maxdepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rb_stereo As System.Windows.Forms.RadioButton
    Friend WithEvents rb_anag As System.Windows.Forms.RadioButton
    Friend WithEvents bt_capture As System.Windows.Forms.Button
    Friend WithEvents bt_save As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nud_captureconfidence As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_depthcorrection As System.Windows.Forms.CheckBox
    Friend WithEvents cb_inverse As System.Windows.Forms.CheckBox
    Friend WithEvents nud_jpegquality As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl_fps As System.Windows.Forms.Label
    Friend WithEvents cb_realtime As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lbl_sf As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl_kd As System.Windows.Forms.LinkLabel

End Class
