<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hauptfenster
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hauptfenster))
        Me.Label5 = New System.Windows.Forms.Label
        Me.copyquelle_txtbox = New System.Windows.Forms.TextBox
        Me.Copyquelle_lbl = New System.Windows.Forms.Label
        Me.local_system_rb = New System.Windows.Forms.RadioButton
        Me.extern_system_rb = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.restore2_btn = New System.Windows.Forms.Button
        Me.restore_reg_btn = New System.Windows.Forms.Button
        Me.localsys_lbl = New System.Windows.Forms.Label
        Me.backup_reg_btn = New System.Windows.Forms.Button
        Me.drsquelle_btn = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Standard_rb = New System.Windows.Forms.RadioButton
        Me.aggressiv_rb = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.check_btn = New System.Windows.Forms.Button
        Me.start_btn = New System.Windows.Forms.Button
        Me.analyse_btn = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(16, 244)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "3:"
        '
        'copyquelle_txtbox
        '
        Me.copyquelle_txtbox.AllowDrop = True
        Me.copyquelle_txtbox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.copyquelle_txtbox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.copyquelle_txtbox.Location = New System.Drawing.Point(28, 42)
        Me.copyquelle_txtbox.Name = "copyquelle_txtbox"
        Me.copyquelle_txtbox.Size = New System.Drawing.Size(350, 20)
        Me.copyquelle_txtbox.TabIndex = 9
        '
        'Copyquelle_lbl
        '
        Me.Copyquelle_lbl.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Copyquelle_lbl.AutoSize = True
        Me.Copyquelle_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Copyquelle_lbl.Location = New System.Drawing.Point(25, 24)
        Me.Copyquelle_lbl.Name = "Copyquelle_lbl"
        Me.Copyquelle_lbl.Size = New System.Drawing.Size(322, 13)
        Me.Copyquelle_lbl.TabIndex = 7
        Me.Copyquelle_lbl.Text = "Windows path of the external connected device: (e.g. g:\windows)"
        '
        'local_system_rb
        '
        Me.local_system_rb.AutoSize = True
        Me.local_system_rb.Location = New System.Drawing.Point(3, 92)
        Me.local_system_rb.Name = "local_system_rb"
        Me.local_system_rb.Size = New System.Drawing.Size(86, 17)
        Me.local_system_rb.TabIndex = 13
        Me.local_system_rb.Text = "Local system"
        Me.local_system_rb.UseVisualStyleBackColor = True
        '
        'extern_system_rb
        '
        Me.extern_system_rb.AutoSize = True
        Me.extern_system_rb.Checked = True
        Me.extern_system_rb.Location = New System.Drawing.Point(3, 4)
        Me.extern_system_rb.Name = "extern_system_rb"
        Me.extern_system_rb.Size = New System.Drawing.Size(90, 17)
        Me.extern_system_rb.TabIndex = 14
        Me.extern_system_rb.TabStop = True
        Me.extern_system_rb.Text = "Extern system"
        Me.extern_system_rb.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(36, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(414, 42)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Select whether migration to new hardware should be done on  local system or on an " & _
            "additional connected hard drive or ssd or other storage device."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(16, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 20)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "1:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 174)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Migration Method"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(16, 169)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "2:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.restore2_btn)
        Me.Panel1.Controls.Add(Me.restore_reg_btn)
        Me.Panel1.Controls.Add(Me.localsys_lbl)
        Me.Panel1.Controls.Add(Me.backup_reg_btn)
        Me.Panel1.Controls.Add(Me.extern_system_rb)
        Me.Panel1.Controls.Add(Me.local_system_rb)
        Me.Panel1.Controls.Add(Me.copyquelle_txtbox)
        Me.Panel1.Controls.Add(Me.drsquelle_btn)
        Me.Panel1.Controls.Add(Me.Copyquelle_lbl)
        Me.Panel1.Location = New System.Drawing.Point(39, 51)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(408, 119)
        Me.Panel1.TabIndex = 19
        '
        'restore2_btn
        '
        Me.restore2_btn.Location = New System.Drawing.Point(122, 66)
        Me.restore2_btn.Name = "restore2_btn"
        Me.restore2_btn.Size = New System.Drawing.Size(118, 20)
        Me.restore2_btn.TabIndex = 27
        Me.restore2_btn.Text = "Restore Orig. REG"
        Me.restore2_btn.UseVisualStyleBackColor = True
        '
        'restore_reg_btn
        '
        Me.restore_reg_btn.Location = New System.Drawing.Point(29, 66)
        Me.restore_reg_btn.Name = "restore_reg_btn"
        Me.restore_reg_btn.Size = New System.Drawing.Size(84, 20)
        Me.restore_reg_btn.TabIndex = 26
        Me.restore_reg_btn.Text = "Restore REG"
        Me.restore_reg_btn.UseVisualStyleBackColor = True
        '
        'localsys_lbl
        '
        Me.localsys_lbl.AutoSize = True
        Me.localsys_lbl.Location = New System.Drawing.Point(3, 86)
        Me.localsys_lbl.Name = "localsys_lbl"
        Me.localsys_lbl.Size = New System.Drawing.Size(0, 13)
        Me.localsys_lbl.TabIndex = 15
        '
        'backup_reg_btn
        '
        Me.backup_reg_btn.Location = New System.Drawing.Point(104, 92)
        Me.backup_reg_btn.Name = "backup_reg_btn"
        Me.backup_reg_btn.Size = New System.Drawing.Size(87, 20)
        Me.backup_reg_btn.TabIndex = 25
        Me.backup_reg_btn.Text = "Backup REG"
        Me.backup_reg_btn.UseVisualStyleBackColor = True
        '
        'drsquelle_btn
        '
        Me.drsquelle_btn.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.drsquelle_btn.BackgroundImage = CType(resources.GetObject("drsquelle_btn.BackgroundImage"), System.Drawing.Image)
        Me.drsquelle_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.drsquelle_btn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.drsquelle_btn.Location = New System.Drawing.Point(384, 37)
        Me.drsquelle_btn.Name = "drsquelle_btn"
        Me.drsquelle_btn.Size = New System.Drawing.Size(22, 25)
        Me.drsquelle_btn.TabIndex = 10
        Me.drsquelle_btn.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Standard_rb)
        Me.Panel2.Controls.Add(Me.aggressiv_rb)
        Me.Panel2.Location = New System.Drawing.Point(39, 189)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(406, 51)
        Me.Panel2.TabIndex = 20
        '
        'Standard_rb
        '
        Me.Standard_rb.AutoSize = True
        Me.Standard_rb.Checked = True
        Me.Standard_rb.Location = New System.Drawing.Point(3, 3)
        Me.Standard_rb.Name = "Standard_rb"
        Me.Standard_rb.Size = New System.Drawing.Size(287, 17)
        Me.Standard_rb.TabIndex = 14
        Me.Standard_rb.TabStop = True
        Me.Standard_rb.Text = "Standard (currently installed drivers will not be changed)"
        Me.Standard_rb.UseVisualStyleBackColor = True
        '
        'aggressiv_rb
        '
        Me.aggressiv_rb.AutoSize = True
        Me.aggressiv_rb.Location = New System.Drawing.Point(3, 26)
        Me.aggressiv_rb.Name = "aggressiv_rb"
        Me.aggressiv_rb.Size = New System.Drawing.Size(269, 17)
        Me.aggressiv_rb.TabIndex = 13
        Me.aggressiv_rb.Text = "Aggressiv (currently installed drivers will be modified)"
        Me.aggressiv_rb.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(97, 303)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(334, 33)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Check software for driver compatibility inserting the PCI vendor and device id"
        '
        'check_btn
        '
        Me.check_btn.Location = New System.Drawing.Point(20, 303)
        Me.check_btn.Name = "check_btn"
        Me.check_btn.Size = New System.Drawing.Size(75, 23)
        Me.check_btn.TabIndex = 21
        Me.check_btn.Text = "Check"
        Me.check_btn.UseVisualStyleBackColor = True
        '
        'start_btn
        '
        Me.start_btn.BackColor = System.Drawing.Color.LawnGreen
        Me.start_btn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.start_btn.Location = New System.Drawing.Point(39, 244)
        Me.start_btn.Name = "start_btn"
        Me.start_btn.Size = New System.Drawing.Size(111, 23)
        Me.start_btn.TabIndex = 23
        Me.start_btn.Text = "Continue ..."
        Me.start_btn.UseVisualStyleBackColor = False
        '
        'analyse_btn
        '
        Me.analyse_btn.Location = New System.Drawing.Point(20, 274)
        Me.analyse_btn.Name = "analyse_btn"
        Me.analyse_btn.Size = New System.Drawing.Size(75, 23)
        Me.analyse_btn.TabIndex = 24
        Me.analyse_btn.Text = "Analyse"
        Me.analyse_btn.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(97, 279)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(302, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Shows actually installed PCI VENdor && DEVice compatibility list"
        '
        'Hauptfenster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.analyse_btn)
        Me.Controls.Add(Me.start_btn)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.check_btn)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Name = "Hauptfenster"
        Me.Size = New System.Drawing.Size(450, 341)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents copyquelle_txtbox As System.Windows.Forms.TextBox
    Friend WithEvents Copyquelle_lbl As System.Windows.Forms.Label
    Friend WithEvents drsquelle_btn As System.Windows.Forms.Button
    Friend WithEvents local_system_rb As System.Windows.Forms.RadioButton
    Friend WithEvents extern_system_rb As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Standard_rb As System.Windows.Forms.RadioButton
    Friend WithEvents aggressiv_rb As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents check_btn As System.Windows.Forms.Button
    Friend WithEvents localsys_lbl As System.Windows.Forms.Label
    Friend WithEvents start_btn As System.Windows.Forms.Button
    Friend WithEvents analyse_btn As System.Windows.Forms.Button
    Friend WithEvents restore_reg_btn As System.Windows.Forms.Button
    Friend WithEvents backup_reg_btn As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents restore2_btn As System.Windows.Forms.Button
End Class
