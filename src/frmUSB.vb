' Runs a Windows Forms monitor that samples CPU, RAM and one chosen network interface every second
' and writes the figures to an LCD reached as a USB HID device. It also turns two input codes from
' that device into volume key presses. The HID callbacks OnPlugged, OnUnplugged, OnChanged and
' OnRead track the connection, and OnPlugged starts the one-second timer whose Tick samples the
' counters and writes text through Move_cursor and outputString. Every LCD command is built in the
' one shared BufferOut array, so each send replaces only the bytes it sets and the rest carry over
' from the previous command. The chosen interface and the custom message are read from settings on
' load and saved on close.
Imports System.Text
Imports LCD_Monitor.HIDDLLInterface

Public Class frmUSB

    ''' <summary>
    ''' Win32 keybd_event, used by OnRead to send a key press followed by a matching key-up.
    ''' </summary>
    Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Int32, ByVal dwExtraInfo As Int32)
    Private Const VendorID As Integer = 1240
    Private Const ProductID As Integer = 129

    '  Buffers
    Private Const BufferInSize As Byte = 64
    Private Const BufferOutSize As Byte = 64
    ''' <summary>
    ''' VB array bounds are inclusive, so each buffer has 65 elements (indices 0 to 64), with byte 0
    ''' holding the report ID.
    ''' </summary>
    Private BufferIn(BufferInSize) As Byte
    Private BufferOut(BufferOutSize) As Byte


    ''' <summary>
    ''' Rebuilt by Network_NIC_Name each time an interface is chosen; Timer1_Tick reads the two
    ''' counters only while Network_card_selected is True.
    ''' </summary>
    Private m_performanceCounterCategory As PerformanceCounterCategory
    Private Download_performanceCounter As PerformanceCounter
    Private Upload_performanceCounter As PerformanceCounter
    Dim timer1 As New Timer


    ''' <summary>
    ''' Integer fields, so the Double results assigned in Timer1_Tick are rounded to whole numbers
    ''' here.
    ''' </summary>
    Private Download_kb As Integer
    Private Upload_kb As Integer
    Private CPU_Info, RAM_Info As Integer

    Private NIC_instances As String()
    Private Network_card_selected As Boolean
    Private NIC_instances_name As String
    Private saved_nic_instance_name As String

    Private Const KEYEVENTF_KEYUP As Int64 = 2
    ''' <summary>
    ''' One encoder and one byte array are reused by every outputString call.
    ''' </summary>
    Private enc_string_Text As New UTF8Encoding()
    Private bt_string_Text() As Byte


    Private Sub frmUSB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Network_card_listing runs before ConnectToHID, so the counters and the selection flag
        ' are set before any plug event can start the timer.
        ContextMenuStrip1.Enabled = True
        Message_TextBox.Text = My.Settings.Custom_message
        Netword_card_listing()

        ' Start the communication
        ConnectToHID(Me)
    End Sub


    Private Sub frmUSB_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Minimizing hides the form and leaves only the tray icon; a double-click on the icon or
        ' the Show menu item brings it back.
        If Me.WindowState = FormWindowState.Minimized Then
            NotifyIcon1.Visible = True
            Me.Hide()
        End If
    End Sub
    Public Sub frmUSB_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are saved before the HID link is closed.
        My.Settings.Network_card_selected = NIC_instances_name
        My.Settings.Custom_message = Message_TextBox.Text
        My.Settings.Save()

        ' Disconnect from the HID device
        DisconnectFromHID()
    End Sub
    Public Sub OnPlugged(ByVal pHandle As Integer)
        ' Check if plugged device is MyUSB - Virtual Serial Port
        ' If yes, send the first command
        If (hidGetVendorID(pHandle) = VendorID And hidGetProductID(pHandle) = ProductID) Then
            Set_LCD_Label()
            timer1.Interval = 1000
            timer1.Enabled = True
            ' Removing the handler before adding it keeps a single Tick subscription when the
            ' device is plugged in more than once.
            RemoveHandler timer1.Tick, AddressOf Me.Timer1_Tick
            AddHandler timer1.Tick, AddressOf Me.Timer1_Tick


            USB_Status_box.ForeColor = Color.Green
            USB_Status_box.Text = "USB connected"
        Else
            USB_Status_box.ForeColor = Color.Red
            USB_Status_box.Text = "NOT CONNECTED!"
        End If
    End Sub
    Public Sub OnUnplugged(ByVal pHandle As Integer)
        ' Check if unpluged device is MyUSB - Virtual Serial Port
        If (hidGetVendorID(pHandle) = VendorID And hidGetProductID(pHandle) = ProductID) Then
            ' Read notification is switched off here and switched back on in OnChanged.
            hidSetReadNotify(hidGetHandle(VendorID, ProductID), False)
            USB_Status_box.ForeColor = Color.Red
            USB_Status_box.Text = "NOT CONNECTED!"
        End If
    End Sub
    Public Sub OnChanged()
        ' A device was plugged or removed
        ' Check connection with the device and update the form's caption
        Dim hHandle As Integer

        hHandle = hidGetHandle(VendorID, ProductID)
        ' Read notification is enabled before the handle is checked, so it is requested even when
        ' no matching device answers.
        hidSetReadNotify(hidGetHandle(VendorID, ProductID), True)

        If (hidGetVendorID(hHandle) = VendorID And hidGetProductID(hHandle) = ProductID) Then
            USB_Status_box.ForeColor = Color.Green
            USB_Status_box.Text = "USB connected"

        Else
            USB_Status_box.ForeColor = Color.Red
            USB_Status_box.Text = "NOT CONNECTED!"
        End If
    End Sub

    Public Sub OnRead(ByVal pHandle As Integer)

        ' Try to read our device. 
        ' If we read something, do what we need with this input
        If hidRead(pHandle, BufferIn(0)) Then
            Try
                ' Byte 2 of the report carries the code; 45 and 46 are the only codes acted on,
                ' and any other value is ignored.
                If BufferIn(2) = 45 Then
                    'Volume up
                    timer1.Enabled = False
                    ' The timer is turned off around the press and release pair and then turned on
                    ' again, which restarts its 1000 ms count.
                    keybd_event(&HAF, &H0, &H0, &H0)
                    keybd_event(&HAF, &H0, KEYEVENTF_KEYUP, &H0)
                    timer1.Enabled = True
                End If
            Catch ex As Exception

            End Try
            Try
                If BufferIn(2) = 46 Then
                    'Volume down
                    timer1.Enabled = False
                    keybd_event(&HAE, &H0, &H0, &H0)
                    keybd_event(&HAE, &H0, KEYEVENTF_KEYUP, &H0)
                    timer1.Enabled = True
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' The 1000 ms interval sets the sample period.
    ''' </summary>
    Public Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Row 0 holds CPU from column 0 and RAM from column 8; the two trailing spaces wipe digits
        ' left over from a longer earlier value.
        CPU_Info = Performance_CPU_Counter.NextValue()
        Progress_CPU_Bar.Value = CPU_Info
        CPU_label.Text = CPU_Info.ToString & " %"
        Move_cursor(0, 0)
        outputString("CPU:" & Convert.ToString(CPU_Info) & "%  ")

        ' Used share of physical memory, for example 8 GiB total with 2 GiB available gives (8 -
        ' 2) / 8 * 100 = 75.
        RAM_Info = ((My.Computer.Info.TotalPhysicalMemory - (My.Computer.Info.AvailablePhysicalMemory)) / My.Computer.Info.TotalPhysicalMemory) * 100
        Progress_Ram_bar.Value = RAM_Info
        Memory_label.Text = RAM_Info.ToString & " %"
        Move_cursor(8, 0)
        outputString("RAM:" & Convert.ToString(RAM_Info) & "%  ")

        If (Network_card_selected = True) Then

            ' Bytes per second divided by 1024 gives KB/s, for example 51200 B/s gives 50. A zero
            ' leaves the label showing its previous text.
            Download_kb = CType(Download_performanceCounter.NextValue.ToString(), Double) / 1024
            Upload_kb = CType(Upload_performanceCounter.NextValue.ToString(), Double) / 1024

            If Download_kb > 0 Then
                Download_kb = Math.Round(Download_kb, 3)
                Download_label.Text = Download_kb.ToString & " KO/s"
            End If

            If Upload_kb > 0 Then
                Upload_kb = Math.Round(Upload_kb, 3)
                Upload_label.Text = Upload_kb.ToString & " KO/s"
            End If
            Write_bandwidht_to_lcd()
        End If

    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' The timer stops first so that no tick writes figures over the disconnected message.
        timer1.Stop()
        NotifyIcon1.Visible = False
        LCD_Host_disconnected_label()
        Me.Close()
    End Sub
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub
    Private Sub ShowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToolStripMenuItem.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub Set_LCD_Label()
        Clear_Display()
        ' Fixed legends for row 1: download values go after "D:" at column 2, upload values after
        ' "U:" at column 10, and "Ko" stays at column 14.
        Move_cursor(0, 1)
        outputString("D:")
        Move_cursor(8, 1)
        outputString("U:")
        Move_cursor(14, 1)
        outputString("Ko")


    End Sub
    Private Sub LCD_Host_disconnected_label()
        Clear_Display()
        If Message_CheckBox.Checked = True Then
            ' The scroll command is sent only while the message option is checked, before the
            ' disconnect text is written.
            Scrolling()
        End If
        Move_cursor(4, 0)
        outputString("LCD HOST")
        Move_cursor(2, 1)
        outputString("DISCONNECTED")
    End Sub

    Private Sub Netword_card_listing()
        Dim nic_category As New PerformanceCounterCategory("Network Interface")
        NIC_instances = nic_category.GetInstanceNames()

        Dim i As Integer
        ' Items are added in the same order as NIC_instances, so a combo index is also an index
        ' into that array.
        For i = 0 To NIC_instances.Length - 1
            NIC_SELECT_COMBO_BOX.Items.Add(NIC_instances(i))
        Next

        Dim value As String
        saved_nic_instance_name = My.Settings.Network_card_selected
        ' A saved name that is no longer among the current instances leaves the flag False, and
        ' the first instance is used instead.
        For Each value In NIC_instances
            If value = saved_nic_instance_name Then
                Network_card_selected = True
                ' Setting SelectedItem raises SelectedIndexChanged, which also calls
                ' Network_NIC_Name for the same instance.
                NIC_SELECT_COMBO_BOX.SelectedItem = saved_nic_instance_name
            End If
        Next
        If Network_card_selected = True Then
            NIC_instances_name = saved_nic_instance_name
            Network_NIC_Name()
        Else
            If NIC_instances Is Nothing OrElse NIC_instances.Length = 0 Then
                Network_card_selected = False
                MsgBox("Aucune carte réseau détecté")
            Else
                NIC_instances_name = NIC_instances(0)
                NIC_SELECT_COMBO_BOX.SelectedItem = NIC_instances_name 'Ask to user...
                Network_NIC_Name()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Packet layout: byte 0 is report ID 0, byte 1 is the text command &amp;H81 (the others are
    ''' &amp;H80, &amp;H82 and &amp;H84), byte 2 is the byte count, text from byte 3. UTF-8 text past
    ''' 62 bytes is cut off to fit the buffer.
    ''' </summary>
    Public Sub outputString(ByVal LCD_STRING_OUTPUT As Object)
        bt_string_Text = enc_string_Text.GetBytes(LCD_STRING_OUTPUT)
        ' For example, "CPU:12%  " is 9 bytes, so byte 2 becomes 9 and the text fills bytes 3 to
        ' 11.
        If bt_string_Text.Length > BufferOutSize - 2 Then ReDim Preserve bt_string_Text(BufferOutSize - 3)
        BufferOut(0) = 0        ' 0
        BufferOut(1) = &H81
        BufferOut(2) = bt_string_Text.Length
        For i As Byte = 0 To bt_string_Text.Length - 1
            BufferOut(3 + i) = bt_string_Text(i)
        Next i
        ' Send the output buffer to the device
        hidWriteEx(VendorID, ProductID, BufferOut(0))
    End Sub
    Public Sub Clear_Display()
        BufferOut(0) = 0        ' 0
        ' Only the command byte is set; bytes 2 onward keep what the previous command left there.
        BufferOut(1) = &H80
        ' Send the output buffer to the device
        hidWriteEx(VendorID, ProductID, BufferOut(0))
    End Sub

    Public Sub Scrolling()
        BufferOut(0) = 0        ' 0
        BufferOut(1) = &H84
        ' The length is the message's character count, not its UTF-8 byte count.
        BufferOut(2) = Message_TextBox.Text.Length
        ' Send the output buffer to the device
        hidWriteEx(VendorID, ProductID, BufferOut(0))
    End Sub

    Public Sub Write_bandwidht_to_lcd()
        Move_cursor(2, 1)
        ' Each case pads the download value to 6 characters, which fills columns 2 to 7. For
        ' example, 42 has 2 characters, so it gets 4 spaces. Values from 1000 to 99999 are shown
        ' in MB with one decimal, so 2048 becomes "2M ".
        Select Case Download_kb.ToString.Length - 1 ' - 1 parce que on part 0
            Case 0
                outputString(Download_kb & "     ")
            Case 1
                outputString(Download_kb & "    ")
            Case 2
                outputString(Download_kb & "   ")
            Case 3
                outputString(Math.Round((Download_kb / 1024), 1) & "M ")
            Case 4
                outputString(Math.Round((Download_kb / 1024), 1) & "M ")
        End Select

        Move_cursor(10, 1)
        ' Upload values are padded to 4 characters, which fills columns 10 to 13 up to "Ko". A
        ' value of 5 or more characters matches no case, so nothing is written after the cursor
        ' move.
        Select Case Upload_kb.ToString.Length - 1 ' - 1 parce que on part 0
            Case 0
                outputString(Upload_kb & "   ")
            Case 1
                outputString(Upload_kb & "  ")
            Case 2
                outputString(Upload_kb & " ")
            Case 3
                outputString(Upload_kb)
        End Select
    End Sub
    Public Sub Move_cursor(ByVal x As Short, ByVal y As Short)
        BufferOut(0) = 0        ' 0 for Windows
        BufferOut(1) = &H82     ' Command
        ' Convert.ToByte throws OverflowException for values below 0 or above 255.
        BufferOut(2) = Convert.ToByte(x)    ' x    
        BufferOut(3) = Convert.ToByte(y)    ' y
        hidWriteEx(VendorID, ProductID, BufferOut(0))
    End Sub

    Public Sub Network_NIC_Name()
        m_performanceCounterCategory = New PerformanceCounterCategory("Network Interface")
        ' An instance name that the Network Interface category no longer lists throws an exception
        ' before the existing counters are replaced.
        If Not m_performanceCounterCategory.GetInstanceNames().Contains(NIC_instances_name) Then
            Throw New ArgumentException("The specified instance doesn't exists")
        End If
        Download_performanceCounter = New PerformanceCounter("Network Interface", "Bytes Received/sec", NIC_instances_name)
        Upload_performanceCounter = New PerformanceCounter("Network Interface", "Bytes Sent/sec", NIC_instances_name)
        Network_card_selected = True
    End Sub

    Private Sub NIC_SELECT_COMBO_BOX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NIC_SELECT_COMBO_BOX.SelectedIndexChanged
        ' Only indices 0 to 4 pick an interface; -1 or higher indices leave the current counters
        ' in place.
        Select Case NIC_SELECT_COMBO_BOX.SelectedIndex
            Case 0
                NIC_instances_name = NIC_instances(0)
                Network_NIC_Name()
            Case 1
                NIC_instances_name = NIC_instances(1)
                Network_NIC_Name()
            Case 2
                NIC_instances_name = NIC_instances(2)
                Network_NIC_Name()
            Case 3
                NIC_instances_name = NIC_instances(3)
                Network_NIC_Name()
            Case 4
                NIC_instances_name = NIC_instances(4)
                Network_NIC_Name()
        End Select
    End Sub

    Private Sub Message_CheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Message_CheckBox.Click
        ' The timer stays stopped while the message is shown, and also when the text is empty and
        ' only the warning box appears.
        timer1.Stop()
        If Message_CheckBox.Checked = True Then
            If String.IsNullOrEmpty(Message_TextBox.Text) Then
                MsgBox("Aucun text détecté!")
            Else
                Clear_Display()
                Move_cursor(0, 0)
                outputString(Message_TextBox.Text)
                Scrolling()
            End If
        End If

        If Message_CheckBox.Checked = False Then
            ' Unchecking sends the scroll command again, then redraws the legends and restarts the
            ' sampling timer.
            Scrolling()
            Clear_Display()
            Set_LCD_Label()
            timer1.Start()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
        Application.Exit()
    End Sub
End Class
