<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.AATimer = New System.Windows.Forms.Timer(Me.components)
        Me.MapTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.StatusUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.MapUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.MIBENOPictureBox = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.AudioDelayLabel = New System.Windows.Forms.Label()
        Me.StatusGroupBox = New System.Windows.Forms.GroupBox()
        Me.AppStatusLabel = New System.Windows.Forms.Label()
        Me.LastRXActiveLabel = New System.Windows.Forms.Label()
        Me.LastinUseLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.AudioGroupBox = New System.Windows.Forms.GroupBox()
        Me.GoogleApiCounter = New System.Windows.Forms.Label()
        Me.DisconnectTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.MapTypeGroupBox.SuspendLayout()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIBENOPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusGroupBox.SuspendLayout()
        Me.AudioGroupBox.SuspendLayout()
        Me.ConnectionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.SteelBlue
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(0, 25)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(159, 31)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Connect"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'AATimer
        '
        Me.AATimer.Interval = 1000
        '
        'MapTypeGroupBox
        '
        Me.MapTypeGroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.MapTypeGroupBox.Controls.Add(Me.RadioButton4)
        Me.MapTypeGroupBox.Controls.Add(Me.RadioButton2)
        Me.MapTypeGroupBox.Controls.Add(Me.RadioButton1)
        Me.MapTypeGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MapTypeGroupBox.Location = New System.Drawing.Point(6, 317)
        Me.MapTypeGroupBox.Name = "MapTypeGroupBox"
        Me.MapTypeGroupBox.Size = New System.Drawing.Size(159, 118)
        Me.MapTypeGroupBox.TabIndex = 6
        Me.MapTypeGroupBox.TabStop = False
        Me.MapTypeGroupBox.Text = "Map Type"
        Me.MapTypeGroupBox.Visible = False
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton4.Location = New System.Drawing.Point(6, 80)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "Hybrid"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(6, 50)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(58, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Terrain"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(6, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(71, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Roadmap"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'StatusUpdateTimer
        '
        Me.StatusUpdateTimer.Interval = 1000
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(0, 34)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(159, 35)
        Me.AxWindowsMediaPlayer1.TabIndex = 7
        '
        'MapUpdateTimer
        '
        Me.MapUpdateTimer.Interval = 1000
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(171, 627)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'MIBENOPictureBox
        '
        Me.MIBENOPictureBox.Image = My.Resources.Resources.MIBENO
        Me.MIBENOPictureBox.Location = New System.Drawing.Point(6, 0)
        Me.MIBENOPictureBox.Name = "MIBENOPictureBox"
        Me.MIBENOPictureBox.Size = New System.Drawing.Size(159, 63)
        Me.MIBENOPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.MIBENOPictureBox.TabIndex = 9
        Me.MIBENOPictureBox.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = My.Resources.Resources.Legekaart
        Me.PictureBox1.Location = New System.Drawing.Point(171, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(628, 627)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'AudioDelayLabel
        '
        Me.AudioDelayLabel.AutoSize = True
        Me.AudioDelayLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AudioDelayLabel.Location = New System.Drawing.Point(3, 72)
        Me.AudioDelayLabel.Name = "AudioDelayLabel"
        Me.AudioDelayLabel.Size = New System.Drawing.Size(123, 13)
        Me.AudioDelayLabel.TabIndex = 10
        Me.AudioDelayLabel.Text = "Audio delay: 10 seconds"
        '
        'StatusGroupBox
        '
        Me.StatusGroupBox.Controls.Add(Me.AppStatusLabel)
        Me.StatusGroupBox.Controls.Add(Me.LastRXActiveLabel)
        Me.StatusGroupBox.Controls.Add(Me.LastinUseLabel)
        Me.StatusGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.StatusGroupBox.Location = New System.Drawing.Point(6, 79)
        Me.StatusGroupBox.Name = "StatusGroupBox"
        Me.StatusGroupBox.Size = New System.Drawing.Size(159, 128)
        Me.StatusGroupBox.TabIndex = 11
        Me.StatusGroupBox.TabStop = False
        Me.StatusGroupBox.Text = "Status"
        '
        'AppStatusLabel
        '
        Me.AppStatusLabel.AutoSize = True
        Me.AppStatusLabel.Location = New System.Drawing.Point(3, 30)
        Me.AppStatusLabel.Name = "AppStatusLabel"
        Me.AppStatusLabel.Size = New System.Drawing.Size(98, 13)
        Me.AppStatusLabel.TabIndex = 3
        Me.AppStatusLabel.Text = "App: Disconnected"
        '
        'LastRXActiveLabel
        '
        Me.LastRXActiveLabel.AutoSize = True
        Me.LastRXActiveLabel.Location = New System.Drawing.Point(3, 90)
        Me.LastRXActiveLabel.Name = "LastRXActiveLabel"
        Me.LastRXActiveLabel.Size = New System.Drawing.Size(89, 13)
        Me.LastRXActiveLabel.TabIndex = 1
        Me.LastRXActiveLabel.Text = "Last RX active: --"
        '
        'LastinUseLabel
        '
        Me.LastinUseLabel.AutoSize = True
        Me.LastinUseLabel.Location = New System.Drawing.Point(3, 60)
        Me.LastinUseLabel.Name = "LastinUseLabel"
        Me.LastinUseLabel.Size = New System.Drawing.Size(70, 13)
        Me.LastinUseLabel.TabIndex = 0
        Me.LastinUseLabel.Text = "Last in use: --"
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Location = New System.Drawing.Point(9, 605)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(108, 13)
        Me.VersionLabel.TabIndex = 12
        Me.VersionLabel.Text = "Version 8.1.0.12 beta"
        Me.VersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AudioGroupBox
        '
        Me.AudioGroupBox.Controls.Add(Me.AudioDelayLabel)
        Me.AudioGroupBox.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.AudioGroupBox.Location = New System.Drawing.Point(6, 455)
        Me.AudioGroupBox.Name = "AudioGroupBox"
        Me.AudioGroupBox.Size = New System.Drawing.Size(159, 100)
        Me.AudioGroupBox.TabIndex = 13
        Me.AudioGroupBox.TabStop = False
        Me.AudioGroupBox.Text = "Audio"
        '
        'GoogleApiCounter
        '
        Me.GoogleApiCounter.AutoSize = True
        Me.GoogleApiCounter.Location = New System.Drawing.Point(9, 558)
        Me.GoogleApiCounter.Name = "GoogleApiCounter"
        Me.GoogleApiCounter.Size = New System.Drawing.Size(105, 13)
        Me.GoogleApiCounter.TabIndex = 14
        Me.GoogleApiCounter.Text = "GoogleApiCounter: 0"
        Me.GoogleApiCounter.Visible = False
        '
        'DisconnectTimer
        '
        Me.DisconnectTimer.Interval = 1200000
        '
        'ConnectionGroupBox
        '
        Me.ConnectionGroupBox.Controls.Add(Me.Button1)
        Me.ConnectionGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ConnectionGroupBox.Location = New System.Drawing.Point(6, 223)
        Me.ConnectionGroupBox.Name = "ConnectionGroupBox"
        Me.ConnectionGroupBox.Size = New System.Drawing.Size(159, 76)
        Me.ConnectionGroupBox.TabIndex = 15
        Me.ConnectionGroupBox.TabStop = False
        Me.ConnectionGroupBox.Text = "Connection"
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ErrorLabel.Location = New System.Drawing.Point(9, 581)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(32, 13)
        Me.ErrorLabel.TabIndex = 16
        Me.ErrorLabel.Text = "Error:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(799, 627)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.ConnectionGroupBox)
        Me.Controls.Add(Me.GoogleApiCounter)
        Me.Controls.Add(Me.AudioGroupBox)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.StatusGroupBox)
        Me.Controls.Add(Me.MIBENOPictureBox)
        Me.Controls.Add(Me.MapTypeGroupBox)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Splitter1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "SelroNix.Net"
        Me.MapTypeGroupBox.ResumeLayout(False)
        Me.MapTypeGroupBox.PerformLayout()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIBENOPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusGroupBox.ResumeLayout(False)
        Me.StatusGroupBox.PerformLayout()
        Me.AudioGroupBox.ResumeLayout(False)
        Me.AudioGroupBox.PerformLayout()
        Me.ConnectionGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents AATimer As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MapTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents StatusUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents MapUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents MIBENOPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AudioDelayLabel As System.Windows.Forms.Label
    Friend WithEvents StatusGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AppStatusLabel As System.Windows.Forms.Label
    Friend WithEvents LastRXActiveLabel As System.Windows.Forms.Label
    Friend WithEvents LastinUseLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents AudioGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GoogleApiCounter As System.Windows.Forms.Label
    Private WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents DisconnectTimer As System.Windows.Forms.Timer
    Friend WithEvents ConnectionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label

End Class
