<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class selectosbox
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(selectosbox))
        Me.ok_btn = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.xp_32_rb = New System.Windows.Forms.RadioButton
        Me.abort_btn = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.vista_32_rb = New System.Windows.Forms.RadioButton
        Me.w7_32_rb = New System.Windows.Forms.RadioButton
        Me.w8_64_rb = New System.Windows.Forms.RadioButton
        Me.w8_32_rb = New System.Windows.Forms.RadioButton
        Me.w7_64_rb = New System.Windows.Forms.RadioButton
        Me.vista_64_rb = New System.Windows.Forms.RadioButton
        Me.xp_64_rb = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.iastor_cb = New System.Windows.Forms.CheckBox
        Me.intelide_cb = New System.Windows.Forms.CheckBox
        Me.pciide_cb = New System.Windows.Forms.CheckBox
        Me.viamraid_cb = New System.Windows.Forms.CheckBox
        Me.marvell_cb = New System.Windows.Forms.CheckBox
        Me.jraid_cb = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.amd_sata_cb = New System.Windows.Forms.CheckBox
        Me.ahcix_cb = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ok_btn
        '
        Me.ok_btn.Location = New System.Drawing.Point(39, 425)
        Me.ok_btn.Name = "ok_btn"
        Me.ok_btn.Size = New System.Drawing.Size(75, 23)
        Me.ok_btn.TabIndex = 0
        Me.ok_btn.Text = "OK"
        Me.ok_btn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Windows XP / Server 2003"
        '
        'xp_32_rb
        '
        Me.xp_32_rb.AutoSize = True
        Me.xp_32_rb.Location = New System.Drawing.Point(9, 32)
        Me.xp_32_rb.Name = "xp_32_rb"
        Me.xp_32_rb.Size = New System.Drawing.Size(52, 17)
        Me.xp_32_rb.TabIndex = 2
        Me.xp_32_rb.TabStop = True
        Me.xp_32_rb.Text = "32 Bit"
        Me.xp_32_rb.UseVisualStyleBackColor = True
        '
        'abort_btn
        '
        Me.abort_btn.Location = New System.Drawing.Point(120, 425)
        Me.abort_btn.Name = "abort_btn"
        Me.abort_btn.Size = New System.Drawing.Size(75, 23)
        Me.abort_btn.TabIndex = 3
        Me.abort_btn.Text = "Abort"
        Me.abort_btn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(154, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Windows VISTA / Server 2008"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 110)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(146, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Windows 7 / Server 2008 R2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Windows 8 / Server 2012"
        '
        'vista_32_rb
        '
        Me.vista_32_rb.AutoSize = True
        Me.vista_32_rb.Location = New System.Drawing.Point(9, 79)
        Me.vista_32_rb.Name = "vista_32_rb"
        Me.vista_32_rb.Size = New System.Drawing.Size(52, 17)
        Me.vista_32_rb.TabIndex = 7
        Me.vista_32_rb.TabStop = True
        Me.vista_32_rb.Text = "32 Bit"
        Me.vista_32_rb.UseVisualStyleBackColor = True
        '
        'w7_32_rb
        '
        Me.w7_32_rb.AutoSize = True
        Me.w7_32_rb.Location = New System.Drawing.Point(9, 126)
        Me.w7_32_rb.Name = "w7_32_rb"
        Me.w7_32_rb.Size = New System.Drawing.Size(52, 17)
        Me.w7_32_rb.TabIndex = 8
        Me.w7_32_rb.TabStop = True
        Me.w7_32_rb.Text = "32 Bit"
        Me.w7_32_rb.UseVisualStyleBackColor = True
        '
        'w8_64_rb
        '
        Me.w8_64_rb.AutoSize = True
        Me.w8_64_rb.Enabled = False
        Me.w8_64_rb.Location = New System.Drawing.Point(97, 173)
        Me.w8_64_rb.Name = "w8_64_rb"
        Me.w8_64_rb.Size = New System.Drawing.Size(52, 17)
        Me.w8_64_rb.TabIndex = 9
        Me.w8_64_rb.TabStop = True
        Me.w8_64_rb.Text = "64 Bit"
        Me.w8_64_rb.UseVisualStyleBackColor = True
        '
        'w8_32_rb
        '
        Me.w8_32_rb.AutoSize = True
        Me.w8_32_rb.Enabled = False
        Me.w8_32_rb.Location = New System.Drawing.Point(9, 173)
        Me.w8_32_rb.Name = "w8_32_rb"
        Me.w8_32_rb.Size = New System.Drawing.Size(52, 17)
        Me.w8_32_rb.TabIndex = 10
        Me.w8_32_rb.TabStop = True
        Me.w8_32_rb.Text = "32 Bit"
        Me.w8_32_rb.UseVisualStyleBackColor = True
        '
        'w7_64_rb
        '
        Me.w7_64_rb.AutoSize = True
        Me.w7_64_rb.Location = New System.Drawing.Point(97, 126)
        Me.w7_64_rb.Name = "w7_64_rb"
        Me.w7_64_rb.Size = New System.Drawing.Size(52, 17)
        Me.w7_64_rb.TabIndex = 11
        Me.w7_64_rb.TabStop = True
        Me.w7_64_rb.Text = "64 Bit"
        Me.w7_64_rb.UseVisualStyleBackColor = True
        '
        'vista_64_rb
        '
        Me.vista_64_rb.AutoSize = True
        Me.vista_64_rb.Location = New System.Drawing.Point(97, 79)
        Me.vista_64_rb.Name = "vista_64_rb"
        Me.vista_64_rb.Size = New System.Drawing.Size(52, 17)
        Me.vista_64_rb.TabIndex = 12
        Me.vista_64_rb.TabStop = True
        Me.vista_64_rb.Text = "64 Bit"
        Me.vista_64_rb.UseVisualStyleBackColor = True
        '
        'xp_64_rb
        '
        Me.xp_64_rb.AutoSize = True
        Me.xp_64_rb.Location = New System.Drawing.Point(97, 32)
        Me.xp_64_rb.Name = "xp_64_rb"
        Me.xp_64_rb.Size = New System.Drawing.Size(52, 17)
        Me.xp_64_rb.TabIndex = 13
        Me.xp_64_rb.TabStop = True
        Me.xp_64_rb.Text = "64 Bit"
        Me.xp_64_rb.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(199, 44)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "We suggest to select only one driver to be modified or added to reduce boot up fa" & _
            "ilures!"
        '
        'iastor_cb
        '
        Me.iastor_cb.AutoSize = True
        Me.iastor_cb.Location = New System.Drawing.Point(9, 59)
        Me.iastor_cb.Name = "iastor_cb"
        Me.iastor_cb.Size = New System.Drawing.Size(69, 17)
        Me.iastor_cb.TabIndex = 15
        Me.iastor_cb.Text = "iastor.sys"
        Me.iastor_cb.UseVisualStyleBackColor = True
        '
        'intelide_cb
        '
        Me.intelide_cb.AutoSize = True
        Me.intelide_cb.Location = New System.Drawing.Point(9, 75)
        Me.intelide_cb.Name = "intelide_cb"
        Me.intelide_cb.Size = New System.Drawing.Size(77, 17)
        Me.intelide_cb.TabIndex = 16
        Me.intelide_cb.Text = "intelide.sys"
        Me.intelide_cb.UseVisualStyleBackColor = True
        '
        'pciide_cb
        '
        Me.pciide_cb.AutoSize = True
        Me.pciide_cb.Location = New System.Drawing.Point(9, 91)
        Me.pciide_cb.Name = "pciide_cb"
        Me.pciide_cb.Size = New System.Drawing.Size(72, 17)
        Me.pciide_cb.TabIndex = 17
        Me.pciide_cb.Text = "pciide.sys"
        Me.pciide_cb.UseVisualStyleBackColor = True
        '
        'viamraid_cb
        '
        Me.viamraid_cb.AutoSize = True
        Me.viamraid_cb.Location = New System.Drawing.Point(9, 107)
        Me.viamraid_cb.Name = "viamraid_cb"
        Me.viamraid_cb.Size = New System.Drawing.Size(83, 17)
        Me.viamraid_cb.TabIndex = 18
        Me.viamraid_cb.Text = "viamraid.sys"
        Me.viamraid_cb.UseVisualStyleBackColor = True
        '
        'marvell_cb
        '
        Me.marvell_cb.AutoSize = True
        Me.marvell_cb.Location = New System.Drawing.Point(9, 123)
        Me.marvell_cb.Name = "marvell_cb"
        Me.marvell_cb.Size = New System.Drawing.Size(85, 17)
        Me.marvell_cb.TabIndex = 19
        Me.marvell_cb.Text = "mvs91xx.sys"
        Me.marvell_cb.UseVisualStyleBackColor = True
        '
        'jraid_cb
        '
        Me.jraid_cb.AutoSize = True
        Me.jraid_cb.Location = New System.Drawing.Point(9, 170)
        Me.jraid_cb.Name = "jraid_cb"
        Me.jraid_cb.Size = New System.Drawing.Size(63, 17)
        Me.jraid_cb.TabIndex = 20
        Me.jraid_cb.Text = "jraid.sys"
        Me.jraid_cb.UseVisualStyleBackColor = True
        Me.jraid_cb.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.xp_32_rb)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.vista_32_rb)
        Me.GroupBox1.Controls.Add(Me.w7_32_rb)
        Me.GroupBox1.Controls.Add(Me.w8_64_rb)
        Me.GroupBox1.Controls.Add(Me.xp_64_rb)
        Me.GroupBox1.Controls.Add(Me.w8_32_rb)
        Me.GroupBox1.Controls.Add(Me.vista_64_rb)
        Me.GroupBox1.Controls.Add(Me.w7_64_rb)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 198)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DETECTED OS"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.amd_sata_cb)
        Me.GroupBox2.Controls.Add(Me.ahcix_cb)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.iastor_cb)
        Me.GroupBox2.Controls.Add(Me.jraid_cb)
        Me.GroupBox2.Controls.Add(Me.intelide_cb)
        Me.GroupBox2.Controls.Add(Me.marvell_cb)
        Me.GroupBox2.Controls.Add(Me.pciide_cb)
        Me.GroupBox2.Controls.Add(Me.viamraid_cb)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 228)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 191)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Driver to be modified or added"
        '
        'amd_sata_cb
        '
        Me.amd_sata_cb.AutoSize = True
        Me.amd_sata_cb.Location = New System.Drawing.Point(9, 154)
        Me.amd_sata_cb.Name = "amd_sata_cb"
        Me.amd_sata_cb.Size = New System.Drawing.Size(90, 17)
        Me.amd_sata_cb.TabIndex = 22
        Me.amd_sata_cb.Text = "amd_sata.sys"
        Me.amd_sata_cb.UseVisualStyleBackColor = True
        '
        'ahcix_cb
        '
        Me.ahcix_cb.AutoSize = True
        Me.ahcix_cb.Location = New System.Drawing.Point(9, 138)
        Me.ahcix_cb.Name = "ahcix_cb"
        Me.ahcix_cb.Size = New System.Drawing.Size(69, 17)
        Me.ahcix_cb.TabIndex = 21
        Me.ahcix_cb.Text = "ahcix.sys"
        Me.ahcix_cb.UseVisualStyleBackColor = True
        '
        'selectosbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(238, 455)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.abort_btn)
        Me.Controls.Add(Me.ok_btn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(246, 493)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(246, 493)
        Me.Name = "selectosbox"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DRATEREX-HwMig Select OS"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ok_btn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xp_32_rb As System.Windows.Forms.RadioButton
    Friend WithEvents abort_btn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents vista_32_rb As System.Windows.Forms.RadioButton
    Friend WithEvents w7_32_rb As System.Windows.Forms.RadioButton
    Friend WithEvents w8_64_rb As System.Windows.Forms.RadioButton
    Friend WithEvents w8_32_rb As System.Windows.Forms.RadioButton
    Friend WithEvents w7_64_rb As System.Windows.Forms.RadioButton
    Friend WithEvents vista_64_rb As System.Windows.Forms.RadioButton
    Friend WithEvents xp_64_rb As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents iastor_cb As System.Windows.Forms.CheckBox
    Friend WithEvents intelide_cb As System.Windows.Forms.CheckBox
    Friend WithEvents pciide_cb As System.Windows.Forms.CheckBox
    Friend WithEvents viamraid_cb As System.Windows.Forms.CheckBox
    Friend WithEvents marvell_cb As System.Windows.Forms.CheckBox
    Friend WithEvents jraid_cb As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents amd_sata_cb As System.Windows.Forms.CheckBox
    Friend WithEvents ahcix_cb As System.Windows.Forms.CheckBox
End Class
