<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class USBtiny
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(USBtiny))
        Me.startavrdudebutton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Hexbutton = New System.Windows.Forms.Button()
        Me.consolenoutput = New System.Windows.Forms.RichTextBox()
        Me.topcheckbox = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.partselect = New System.Windows.Forms.ComboBox()
        Me.progressbar1 = New System.Windows.Forms.ProgressBar()
        Me.datnamfeld = New System.Windows.Forms.TextBox()
        Me.Flashbox = New System.Windows.Forms.GroupBox()
        Me.sigbutton = New System.Windows.Forms.Button()
        Me.Fusebox = New System.Windows.Forms.GroupBox()
        Me.lockcheck = New System.Windows.Forms.CheckBox()
        Me.lockfusefeld = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.excheck = New System.Windows.Forms.CheckBox()
        Me.locheck = New System.Windows.Forms.CheckBox()
        Me.hicheck = New System.Windows.Forms.CheckBox()
        Me.readfusebutton = New System.Windows.Forms.Button()
        Me.writefusebutton = New System.Windows.Forms.Button()
        Me.efusefeld = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lofusefeld = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.hfusefeld = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Flashbox.SuspendLayout()
        Me.Fusebox.SuspendLayout()
        Me.SuspendLayout()
        '
        'startavrdudebutton
        '
        Me.startavrdudebutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.startavrdudebutton.Location = New System.Drawing.Point(6, 85)
        Me.startavrdudebutton.Name = "startavrdudebutton"
        Me.startavrdudebutton.Size = New System.Drawing.Size(84, 25)
        Me.startavrdudebutton.TabIndex = 0
        Me.startavrdudebutton.Text = "Upload"
        Me.startavrdudebutton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Datei:"
        '
        'Hexbutton
        '
        Me.Hexbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hexbutton.Location = New System.Drawing.Point(6, 15)
        Me.Hexbutton.Name = "Hexbutton"
        Me.Hexbutton.Size = New System.Drawing.Size(84, 23)
        Me.Hexbutton.TabIndex = 6
        Me.Hexbutton.Text = "Hex-File"
        Me.Hexbutton.UseVisualStyleBackColor = True
        '
        'consolenoutput
        '
        Me.consolenoutput.Location = New System.Drawing.Point(10, 25)
        Me.consolenoutput.Name = "consolenoutput"
        Me.consolenoutput.Size = New System.Drawing.Size(215, 157)
        Me.consolenoutput.TabIndex = 7
        Me.consolenoutput.Text = "AVRDUDE" & Global.Microsoft.VisualBasic.ChrW(10) & "USBtiny - ISP Uploader v 0.1" & Global.Microsoft.VisualBasic.ChrW(10) & "GUI (c) 2013 by R." & _
            " Obnelia" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'topcheckbox
        '
        Me.topcheckbox.AutoSize = True
        Me.topcheckbox.Checked = True
        Me.topcheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.topcheckbox.Location = New System.Drawing.Point(358, 5)
        Me.topcheckbox.Name = "topcheckbox"
        Me.topcheckbox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.topcheckbox.Size = New System.Drawing.Size(84, 17)
        Me.topcheckbox.TabIndex = 12
        Me.topcheckbox.Text = "Vordergrund"
        Me.topcheckbox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(23, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Target"
        '
        'partselect
        '
        Me.partselect.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "comsetting", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.partselect.DropDownHeight = 140
        Me.partselect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.partselect.FormattingEnabled = True
        Me.partselect.IntegralHeight = False
        Me.partselect.Location = New System.Drawing.Point(6, 57)
        Me.partselect.Name = "partselect"
        Me.partselect.Size = New System.Drawing.Size(84, 21)
        Me.partselect.TabIndex = 11
        Me.partselect.Text = My.MySettings.Default.comsetting
        '
        'progressbar1
        '
        Me.progressbar1.Location = New System.Drawing.Point(230, 173)
        Me.progressbar1.Name = "progressbar1"
        Me.progressbar1.Size = New System.Drawing.Size(209, 13)
        Me.progressbar1.TabIndex = 14
        '
        'datnamfeld
        '
        Me.datnamfeld.Enabled = False
        Me.datnamfeld.Location = New System.Drawing.Point(49, 4)
        Me.datnamfeld.MaxLength = 50
        Me.datnamfeld.Name = "datnamfeld"
        Me.datnamfeld.ReadOnly = True
        Me.datnamfeld.Size = New System.Drawing.Size(307, 20)
        Me.datnamfeld.TabIndex = 15
        '
        'Flashbox
        '
        Me.Flashbox.Controls.Add(Me.sigbutton)
        Me.Flashbox.Controls.Add(Me.Hexbutton)
        Me.Flashbox.Controls.Add(Me.Label2)
        Me.Flashbox.Controls.Add(Me.partselect)
        Me.Flashbox.Controls.Add(Me.startavrdudebutton)
        Me.Flashbox.Location = New System.Drawing.Point(348, 29)
        Me.Flashbox.Name = "Flashbox"
        Me.Flashbox.Size = New System.Drawing.Size(97, 143)
        Me.Flashbox.TabIndex = 16
        Me.Flashbox.TabStop = False
        Me.Flashbox.Text = "Flash"
        '
        'sigbutton
        '
        Me.sigbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sigbutton.Location = New System.Drawing.Point(6, 114)
        Me.sigbutton.Name = "sigbutton"
        Me.sigbutton.Size = New System.Drawing.Size(84, 23)
        Me.sigbutton.TabIndex = 18
        Me.sigbutton.Text = "Signature"
        Me.sigbutton.UseVisualStyleBackColor = True
        '
        'Fusebox
        '
        Me.Fusebox.Controls.Add(Me.lockcheck)
        Me.Fusebox.Controls.Add(Me.lockfusefeld)
        Me.Fusebox.Controls.Add(Me.Label6)
        Me.Fusebox.Controls.Add(Me.excheck)
        Me.Fusebox.Controls.Add(Me.locheck)
        Me.Fusebox.Controls.Add(Me.hicheck)
        Me.Fusebox.Controls.Add(Me.readfusebutton)
        Me.Fusebox.Controls.Add(Me.writefusebutton)
        Me.Fusebox.Controls.Add(Me.efusefeld)
        Me.Fusebox.Controls.Add(Me.Label4)
        Me.Fusebox.Controls.Add(Me.lofusefeld)
        Me.Fusebox.Controls.Add(Me.Label5)
        Me.Fusebox.Controls.Add(Me.hfusefeld)
        Me.Fusebox.Controls.Add(Me.Label3)
        Me.Fusebox.Location = New System.Drawing.Point(230, 29)
        Me.Fusebox.Margin = New System.Windows.Forms.Padding(2)
        Me.Fusebox.Name = "Fusebox"
        Me.Fusebox.Padding = New System.Windows.Forms.Padding(2)
        Me.Fusebox.Size = New System.Drawing.Size(116, 143)
        Me.Fusebox.TabIndex = 17
        Me.Fusebox.TabStop = False
        Me.Fusebox.Text = "Fuses"
        '
        'lockcheck
        '
        Me.lockcheck.AutoSize = True
        Me.lockcheck.Location = New System.Drawing.Point(9, 94)
        Me.lockcheck.Name = "lockcheck"
        Me.lockcheck.Size = New System.Drawing.Size(15, 14)
        Me.lockcheck.TabIndex = 16
        Me.lockcheck.UseVisualStyleBackColor = True
        '
        'lockfusefeld
        '
        Me.lockfusefeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lockfusefeld.Location = New System.Drawing.Point(78, 89)
        Me.lockfusefeld.Name = "lockfusefeld"
        Me.lockfusefeld.Size = New System.Drawing.Size(29, 21)
        Me.lockfusefeld.TabIndex = 15
        Me.lockfusefeld.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(34, 93)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 15)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Lock"
        '
        'excheck
        '
        Me.excheck.AutoSize = True
        Me.excheck.Location = New System.Drawing.Point(9, 69)
        Me.excheck.Name = "excheck"
        Me.excheck.Size = New System.Drawing.Size(15, 14)
        Me.excheck.TabIndex = 13
        Me.excheck.UseVisualStyleBackColor = True
        '
        'locheck
        '
        Me.locheck.AutoSize = True
        Me.locheck.Location = New System.Drawing.Point(9, 21)
        Me.locheck.Name = "locheck"
        Me.locheck.Size = New System.Drawing.Size(15, 14)
        Me.locheck.TabIndex = 12
        Me.locheck.UseVisualStyleBackColor = True
        '
        'hicheck
        '
        Me.hicheck.AutoSize = True
        Me.hicheck.Location = New System.Drawing.Point(9, 46)
        Me.hicheck.Name = "hicheck"
        Me.hicheck.Size = New System.Drawing.Size(15, 14)
        Me.hicheck.TabIndex = 11
        Me.hicheck.UseVisualStyleBackColor = True
        '
        'readfusebutton
        '
        Me.readfusebutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.readfusebutton.Location = New System.Drawing.Point(61, 114)
        Me.readfusebutton.Name = "readfusebutton"
        Me.readfusebutton.Size = New System.Drawing.Size(48, 23)
        Me.readfusebutton.TabIndex = 10
        Me.readfusebutton.Text = "Read"
        Me.readfusebutton.UseVisualStyleBackColor = True
        '
        'writefusebutton
        '
        Me.writefusebutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.writefusebutton.Location = New System.Drawing.Point(7, 114)
        Me.writefusebutton.Name = "writefusebutton"
        Me.writefusebutton.Size = New System.Drawing.Size(52, 23)
        Me.writefusebutton.TabIndex = 9
        Me.writefusebutton.Text = "Write"
        Me.writefusebutton.UseVisualStyleBackColor = True
        '
        'efusefeld
        '
        Me.efusefeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.efusefeld.Location = New System.Drawing.Point(78, 64)
        Me.efusefeld.Name = "efusefeld"
        Me.efusefeld.Size = New System.Drawing.Size(29, 21)
        Me.efusefeld.TabIndex = 7
        Me.efusefeld.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(34, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(21, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Lo"
        '
        'lofusefeld
        '
        Me.lofusefeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lofusefeld.Location = New System.Drawing.Point(78, 15)
        Me.lofusefeld.Name = "lofusefeld"
        Me.lofusefeld.Size = New System.Drawing.Size(29, 21)
        Me.lofusefeld.TabIndex = 4
        Me.lofusefeld.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(34, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Ex"
        '
        'hfusefeld
        '
        Me.hfusefeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hfusefeld.Location = New System.Drawing.Point(78, 39)
        Me.hfusefeld.Name = "hfusefeld"
        Me.hfusefeld.Size = New System.Drawing.Size(29, 21)
        Me.hfusefeld.TabIndex = 1
        Me.hfusefeld.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(34, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Hi"
        '
        'USBtiny
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 188)
        Me.Controls.Add(Me.Fusebox)
        Me.Controls.Add(Me.Flashbox)
        Me.Controls.Add(Me.datnamfeld)
        Me.Controls.Add(Me.progressbar1)
        Me.Controls.Add(Me.topcheckbox)
        Me.Controls.Add(Me.consolenoutput)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "USBtiny"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "USBtinyISP"
        Me.TopMost = True
        Me.Flashbox.ResumeLayout(False)
        Me.Flashbox.PerformLayout()
        Me.Fusebox.ResumeLayout(False)
        Me.Fusebox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents startavrdudebutton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Hexbutton As System.Windows.Forms.Button
    Friend WithEvents consolenoutput As System.Windows.Forms.RichTextBox
    Friend WithEvents partselect As System.Windows.Forms.ComboBox
    Friend WithEvents topcheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents progressbar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents datnamfeld As System.Windows.Forms.TextBox
    Friend WithEvents Flashbox As System.Windows.Forms.GroupBox
    Friend WithEvents Fusebox As System.Windows.Forms.GroupBox
    Friend WithEvents hfusefeld As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents writefusebutton As System.Windows.Forms.Button
    Friend WithEvents efusefeld As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lofusefeld As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents sigbutton As System.Windows.Forms.Button
    Friend WithEvents readfusebutton As System.Windows.Forms.Button
    Friend WithEvents excheck As System.Windows.Forms.CheckBox
    Friend WithEvents locheck As System.Windows.Forms.CheckBox
    Friend WithEvents hicheck As System.Windows.Forms.CheckBox
    Friend WithEvents lockcheck As System.Windows.Forms.CheckBox
    Friend WithEvents lockfusefeld As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
