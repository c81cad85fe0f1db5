<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUSB
    Inherits System.Windows.Forms.Form

    'Form replaces Dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUSB))
        Me.Progress_CPU_Bar = New System.Windows.Forms.ProgressBar()
        Me.CPU_label = New System.Windows.Forms.Label()
        Me.Progress_Ram_bar = New System.Windows.Forms.ProgressBar()
        Me.Memory_label = New System.Windows.Forms.Label()
        Me.Performance_CPU_Counter = New System.Diagnostics.PerformanceCounter()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Bandwidht_label_2 = New System.Windows.Forms.Label()
        Me.Download_label = New System.Windows.Forms.Label()
        Me.USB_Status_box = New System.Windows.Forms.TextBox()
        Me.USB_Status_label = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NIC_SELECT_COMBO_BOX = New System.Windows.Forms.ComboBox()
        Me.Upload_label = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Message_TextBox = New System.Windows.Forms.TextBox()
        Me.Message_label = New System.Windows.Forms.Label()
        Me.Message_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.Performance_CPU_Counter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Progress_CPU_Bar
        '
        Me.Progress_CPU_Bar.Location = New System.Drawing.Point(137, 12)
        Me.Progress_CPU_Bar.Name = "Progress_CPU_Bar"
        Me.Progress_CPU_Bar.Size = New System.Drawing.Size(212, 23)
        Me.Progress_CPU_Bar.TabIndex = 4
        '
        'CPU_label
        '
        Me.CPU_label.AutoSize = True
        Me.CPU_label.Location = New System.Drawing.Point(104, 12)
        Me.CPU_label.Name = "CPU_label"
        Me.CPU_label.Size = New System.Drawing.Size(30, 13)
        Me.CPU_label.TabIndex = 5
        Me.CPU_label.Text = "00 %"
        '
        'Progress_Ram_bar
        '
        Me.Progress_Ram_bar.Location = New System.Drawing.Point(137, 45)
        Me.Progress_Ram_bar.Name = "Progress_Ram_bar"
        Me.Progress_Ram_bar.Size = New System.Drawing.Size(212, 23)
        Me.Progress_Ram_bar.TabIndex = 6
        '
        'Memory_label
        '
        Me.Memory_label.AutoSize = True
        Me.Memory_label.Location = New System.Drawing.Point(104, 45)
        Me.Memory_label.Name = "Memory_label"
        Me.Memory_label.Size = New System.Drawing.Size(30, 13)
        Me.Memory_label.TabIndex = 7
        Me.Memory_label.Text = "00 %"
        '
        'Performance_CPU_Counter
        '
        Me.Performance_CPU_Counter.CategoryName = "Processor"
        Me.Performance_CPU_Counter.CounterName = "% Processor Time"
        Me.Performance_CPU_Counter.InstanceName = "_Total"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Memory:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(64, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "CPU:"
        '
        'Bandwidht_label_2
        '
        Me.Bandwidht_label_2.AutoSize = True
        Me.Bandwidht_label_2.Location = New System.Drawing.Point(37, 84)
        Me.Bandwidht_label_2.Name = "Bandwidht_label_2"
        Me.Bandwidht_label_2.Size = New System.Drawing.Size(60, 13)
        Me.Bandwidht_label_2.TabIndex = 12
        Me.Bandwidht_label_2.Text = "Bandwidht:"
        '
        'Download_label
        '
        Me.Download_label.AutoSize = True
        Me.Download_label.Location = New System.Drawing.Point(151, 84)
        Me.Download_label.Name = "Download_label"
        Me.Download_label.Size = New System.Drawing.Size(47, 13)
        Me.Download_label.TabIndex = 11
        Me.Download_label.Text = "00 KO/s"
        '
        'USB_Status_box
        '
        Me.USB_Status_box.Location = New System.Drawing.Point(83, 57)
        Me.USB_Status_box.Name = "USB_Status_box"
        Me.USB_Status_box.Size = New System.Drawing.Size(98, 20)
        Me.USB_Status_box.TabIndex = 13
        '
        'USB_Status_label
        '
        Me.USB_Status_label.AutoSize = True
        Me.USB_Status_label.Location = New System.Drawing.Point(9, 64)
        Me.USB_Status_label.Name = "USB_Status_label"
        Me.USB_Status_label.Size = New System.Drawing.Size(68, 13)
        Me.USB_Status_label.TabIndex = 14
        Me.USB_Status_label.Text = "USB_Status:"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(104, 48)
        '
        'ShowToolStripMenuItem
        '
        Me.ShowToolStripMenuItem.Name = "ShowToolStripMenuItem"
        Me.ShowToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.ShowToolStripMenuItem.Text = "Show"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Selmenex's LCD Monitor"
        Me.NotifyIcon1.Visible = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NIC_SELECT_COMBO_BOX)
        Me.GroupBox1.Controls.Add(Me.USB_Status_label)
        Me.GroupBox1.Controls.Add(Me.USB_Status_box)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(349, 90)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Network card:"
        '
        'NIC_SELECT_COMBO_BOX
        '
        Me.NIC_SELECT_COMBO_BOX.AccessibleName = ""
        Me.NIC_SELECT_COMBO_BOX.FormattingEnabled = True
        Me.NIC_SELECT_COMBO_BOX.Location = New System.Drawing.Point(12, 26)
        Me.NIC_SELECT_COMBO_BOX.Name = "NIC_SELECT_COMBO_BOX"
        Me.NIC_SELECT_COMBO_BOX.Size = New System.Drawing.Size(325, 21)
        Me.NIC_SELECT_COMBO_BOX.TabIndex = 0
        Me.NIC_SELECT_COMBO_BOX.Tag = ""
        '
        'Upload_label
        '
        Me.Upload_label.AutoSize = True
        Me.Upload_label.Location = New System.Drawing.Point(250, 84)
        Me.Upload_label.Name = "Upload_label"
        Me.Upload_label.Size = New System.Drawing.Size(47, 13)
        Me.Upload_label.TabIndex = 22
        Me.Upload_label.Text = "00 KO/s"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(218, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "UP:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(102, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Down:"
        '
        'Message_TextBox
        '
        Me.Message_TextBox.Location = New System.Drawing.Point(92, 219)
        Me.Message_TextBox.MaxLength = 40
        Me.Message_TextBox.Name = "Message_TextBox"
        Me.Message_TextBox.Size = New System.Drawing.Size(254, 20)
        Me.Message_TextBox.TabIndex = 25
        '
        'Message_label
        '
        Me.Message_label.AutoSize = True
        Me.Message_label.Location = New System.Drawing.Point(18, 222)
        Me.Message_label.Name = "Message_label"
        Me.Message_label.Size = New System.Drawing.Size(53, 13)
        Me.Message_label.TabIndex = 15
        Me.Message_label.Text = "Message:"
        '
        'Message_CheckBox
        '
        Me.Message_CheckBox.AutoSize = True
        Me.Message_CheckBox.Location = New System.Drawing.Point(364, 222)
        Me.Message_CheckBox.Name = "Message_CheckBox"
        Me.Message_CheckBox.Size = New System.Drawing.Size(15, 14)
        Me.Message_CheckBox.TabIndex = 26
        Me.Message_CheckBox.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(332, 79)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmUSB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkOliveGreen
        Me.ClientSize = New System.Drawing.Size(410, 261)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Message_CheckBox)
        Me.Controls.Add(Me.Message_label)
        Me.Controls.Add(Me.Message_TextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Upload_label)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Bandwidht_label_2)
        Me.Controls.Add(Me.Download_label)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Memory_label)
        Me.Controls.Add(Me.Progress_Ram_bar)
        Me.Controls.Add(Me.CPU_label)
        Me.Controls.Add(Me.Progress_CPU_Bar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(416, 289)
        Me.Name = "frmUSB"
        Me.ShowInTaskbar = False
        Me.Text = "LCD Monitor PIC18"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.Performance_CPU_Counter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Progress_CPU_Bar As System.Windows.Forms.ProgressBar
    Friend WithEvents CPU_label As System.Windows.Forms.Label
    Friend WithEvents Progress_Ram_bar As System.Windows.Forms.ProgressBar
    Friend WithEvents Memory_label As System.Windows.Forms.Label
    Friend WithEvents Performance_CPU_Counter As System.Diagnostics.PerformanceCounter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Bandwidht_label_2 As System.Windows.Forms.Label
    Friend WithEvents Download_label As System.Windows.Forms.Label
    Friend WithEvents USB_Status_box As System.Windows.Forms.TextBox
    Friend WithEvents USB_Status_label As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NIC_SELECT_COMBO_BOX As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Upload_label As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Message_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Message_label As System.Windows.Forms.Label
    Friend WithEvents Message_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
