Imports System.IO
Imports System.Reflection
Imports LCD_Monitor

''' <summary>
''' The program at work through frmUSB, HIDDLLInterface and the stand-ins of stubs/: board
''' events go into MCHID_EVENTS, the LCD and the keys come back from MCHID_LCD and USER32_KEYS.
''' </summary>
Public Class frmUSBTests
    ''' <summary>
    ''' Each test process gets its own folder, keyed by process id, so parallel runs never share the
    ''' events, LCD or key files.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "lcdmonitor-tests-" & Process.GetCurrentProcess().Id)
    Private Shared ReadOnly EventsFile As String = Path.Combine(Folder, "events")
    Private Shared ReadOnly LcdFile As String = Path.Combine(Folder, "lcd")
    Private Shared ReadOnly KeysFile As String = Path.Combine(Folder, "keys")
    ''' <summary>
    ''' The card names are read once here. Tests compare the combo box to this array in the same
    ''' order.
    ''' </summary>
    Private Shared ReadOnly Cards As String() = New PerformanceCounterCategory("Network Interface").GetInstanceNames()
    ''' <summary>
    ''' This is the index of the last card among the first five: 3 cards give 2, 8 cards give 4, and
    ''' no cards give -1.
    ''' </summary>
    Private Shared ReadOnly LastCard As Integer = Math.Min(Cards.Length, 5) - 1
    ''' <summary>
    ''' This is the shared default settings object. Tests write to it before StartForm, so the new
    ''' form starts from those values.
    ''' </summary>
    Private Shared ReadOnly Settings As Global.LCD_Monitor.My.MySettings = Global.LCD_Monitor.My.MySettings.Default

    ''' <summary>
    ''' The shared constructor runs before any test creates a form. Every HID and key call the form
    ''' makes therefore finds these paths, and the events file starts empty, with no lines left over
    ''' from earlier runs.
    ''' </summary>
    Shared Sub New()
        Directory.CreateDirectory(Folder)
        File.WriteAllText(EventsFile, "")
        Environment.SetEnvironmentVariable("MCHID_EVENTS", EventsFile)
        Environment.SetEnvironmentVariable("MCHID_LCD", LcdFile)
        Environment.SetEnvironmentVariable("USER32_KEYS", KeysFile)
    End Sub

    ''' <summary>
    ''' Polls every 20 ms and pumps the message queue with DoEvents, so the form's timer ticks and
    ''' the HID window messages are handled on this test thread while it waits. It returns a last
    ''' check of the condition, so one that turns true right at the deadline still passes. Called
    ''' with a condition that is always false, it just pumps for the given time.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 5) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' Before anything has written the LCD file, this gives an empty array rather than throwing.
    ''' </summary>
    Private Shared Function Lcd() As String()
        Return If(File.Exists(LcdFile), File.ReadAllLines(LcdFile), New String() {})
    End Function

    Private Shared Function LcdRow(ByVal row As Integer) As String
        Dim rows = Lcd()
        ' Padding to 16 characters lets callers take fixed-column substrings without throwing. A
        ' missing row comes back as 16 spaces.
        Return If(row < rows.Length, rows(row), "").PadRight(16)
    End Function

    Private Shared Sub Board(ByVal line As String)
        ' Each board event is one line ending in a line feed, appended after the earlier ones.
        File.AppendAllText(EventsFile, line & vbLf)
    End Sub

    Private Shared Function Member(ByVal name As String) As FieldInfo
        ' Reads a private instance field of frmUSB by name. A wrong name gives Nothing, and the
        ' GetValue or SetValue that follows then throws.
        Return GetType(frmUSB).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    Private Shared Sub ClickMessageCheckBox(ByVal form As frmUSB)
        ' Calls the protected OnClick, which raises Click as a user's click would. Setting Checked
        ' directly does not raise Click, so the form's Click handler would not run.
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Message_CheckBox, {EventArgs.Empty})
    End Sub

    ''' <summary>Shows the form as the program does and waits for the board's labels.</summary>
    Private Shared Function StartForm() As frmUSB
        Dim form As New frmUSB()
        form.Show()
        ' The form counts as started once the status box says connected and LCD row 1 holds the
        ' bandwidth line beginning with "D:".
        Assert.True(WaitFor(Function() form.USB_Status_box.Text = "USB connected" AndAlso LcdRow(1).StartsWith("D:")))
        Return form
    End Function

    <Fact>
    Public Sub StartRestoresTheMessageListsTheCardsAndConnects()
        ' These values are set before the form exists, because the form reads them as it starts.
        Settings.Custom_message = "Bonjour"
        Settings.Network_card_selected = ""
        Dim form = StartForm()
        Try
            Assert.Equal(FormWindowState.Minimized, form.WindowState)
            Assert.False(form.ShowInTaskbar)
            Assert.True(form.NotifyIcon1.Visible)
            Assert.Equal("Bonjour", form.Message_TextBox.Text)
            Assert.Equal(Cards, form.NIC_SELECT_COMBO_BOX.Items.Cast(Of String)())
            ' With no saved card, the first card is taken.
            Assert.Equal(0, form.NIC_SELECT_COMBO_BOX.SelectedIndex)
        Finally
            ' Exiting in Finally means a failed assertion still closes the form, so the next
            ' test's StartForm begins from a closed form.
            form.ExitToolStripMenuItem.PerformClick()
        End Try

        ' The program itself: My.Application opens frmUSB, which connects and ticks.
        Dim programLcd = Path.Combine(Folder, "program-lcd")
        ' The built program runs under mono as a separate process and inherits this process's
        ' environment. MCHID_LCD is pointed at its own file so its output never mixes with this
        ' process's LCD file.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LCDMonitor.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("MCHID_LCD") = programLcd
        ' With MCHID_EVENTS removed, the child program does not read the board events the tests
        ' write.
        start.EnvironmentVariables.Remove("MCHID_EVENTS")
        Using program = Process.Start(start)
            Try
                ' Start-up of a separate process gets 30 seconds rather than the default 5.
                Assert.True(WaitFor(Function() File.Exists(programLcd) AndAlso File.ReadAllText(programLcd).StartsWith("CPU:"), 30))
            Finally
                ' The program does not end by itself, so it is killed in Finally even when the
                ' wait fails.
                program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BoardPluggedUnpluggedAndPluggedAgain()
        Dim form = StartForm()
        Try
            Dim row = LcdRow(1)
            ' On the 16-column row, "D:" sits at column 0, "U:" at column 8 and "Ko" at column 14.
            Assert.Equal({"D:", "U:", "Ko"}, {row.Substring(0, 2), row.Substring(8, 2), row.Substring(14, 2)})
            Assert.Equal(Color.Green, form.USB_Status_box.ForeColor)
            Board("unplug")
            Assert.True(WaitFor(Function() form.USB_Status_box.Text = "NOT CONNECTED!"))
            Assert.Equal(Color.Red, form.USB_Status_box.ForeColor)
            Board("plug")
            Assert.True(WaitFor(Function() form.USB_Status_box.Text = "USB connected"))
            Assert.Equal(Color.Green, form.USB_Status_box.ForeColor)
            ' The second plug leaves a single tick handler: one tick a second.
            Dim timer = Member("timer1").GetValue(form)
            ' Reads the private Tick field of the timer and expects the invocation list stored
            ' there to hold exactly one handler.
            Dim tick As EventHandler = GetType(Timer).GetField("Tick", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(timer)
            Assert.Single(tick.GetInvocationList())
        Finally
            form.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub EachSecondShowsCpuRamAndBandwidth()
        Dim form = StartForm()
        ' A spinning thread on each processor: the CPU figure rises.
        Dim spinning = True
        ' One busy loop runs per processor. Each lambda captures the same local spinning, so
        ' setting it False in Finally stops them all.
        For i = 1 To Environment.ProcessorCount
            Threading.Tasks.Task.Run(Sub()
                                         Do While spinning
                                         Loop
                                     End Sub)
        Next
        Try
            Dim figures As Text.RegularExpressions.Match = Nothing
            Assert.True(WaitFor(Function()
                                    ' Assigning figures inside the lambda leaves it holding the
                                    ' last match once WaitFor returns, and the asserts below reuse
                                    ' its groups.
                                    figures = Text.RegularExpressions.Regex.Match(LcdRow(0), "^CPU:(\d+)% *RAM:(\d+)%")
                                    Return figures.Success AndAlso CInt(figures.Groups(1).Value) >= 50
                                End Function))
            Assert.Equal("RAM:", LcdRow(0).Substring(8, 4))
            ' The label shows the same number as the LCD, followed by a space and a percent sign.
            Assert.Equal(figures.Groups(1).Value & " %", form.CPU_label.Text)
            Assert.Equal(CInt(figures.Groups(1).Value), form.Progress_CPU_Bar.Value)
            Assert.Equal(figures.Groups(2).Value & " %", form.Memory_label.Text)
            Assert.Equal(CInt(figures.Groups(2).Value), form.Progress_Ram_bar.Value)
            ' The download figure may be plain digits or carry one decimal and an M. The upload
            ' figure is digits only.
            Assert.Matches("^D:\d+(\.\d)?M? *U:\d+ *Ko", LcdRow(1))
        Finally
            spinning = False
            form.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub BandwidthFieldsArePaddedAndLargeDownloadsShownInMegabytes()
        ' The form is never shown, so only the direct calls below write the LCD.
        Using form As New frmUSB()
            Dim fields = Function(download As Integer, upload As Integer)
                             Member("Download_kb").SetValue(form, download)
                             Member("Upload_kb").SetValue(form, upload)
                             form.Write_bandwidht_to_lcd()
                             ' The download field is columns 2 to 7, six characters. The upload
                             ' field is columns 10 to 13, four characters.
                             Return LcdRow(1).Substring(2, 6) & "|" & LcdRow(1).Substring(10, 4)
                         End Function
            Assert.Equal("7     |42  ", fields(7, 42))
            ' 1536 divided by 1024 is 1.5, shown with an M. In the next case, 12345 divided by
            ' 1024 is about 12.06, shown as 12.1M.
            Assert.Equal("1.5M  |1234", fields(1536, 1234))
            Assert.Equal("12.1M |999 ", fields(12345, 999))
            ' Six digits match no case: the download field keeps its last value.
            Assert.Equal("12.1M |5   ", fields(123456, 5))
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingACardSwitchesTheCounters()
        Dim form = StartForm()
        Try
            ' Setting SelectedIndex raises the change event. Both private counters must then point
            ' at the chosen card.
            form.NIC_SELECT_COMBO_BOX.SelectedIndex = LastCard
            Assert.Equal(Cards(LastCard), CType(Member("Download_performanceCounter").GetValue(form), PerformanceCounter).InstanceName)
            Assert.Equal(Cards(LastCard), CType(Member("Upload_performanceCounter").GetValue(form), PerformanceCounter).InstanceName)
        Finally
            form.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub CustomMessageStopsTheTickAndScrolls()
        Dim form = StartForm()
        Try
            form.Message_TextBox.Text = "Bonjour le monde"
            ClickMessageCheckBox(form)
            ' Ticking the box writes three lines: the message, an empty row and the scrolling
            ' command.
            Assert.Equal({"Bonjour le monde", "", "scrolling"}, Lcd())
            ' The tick is stopped: nothing overwrites the message.
            WaitFor(Function() False, 1.5)
            Assert.Equal("Bonjour le monde", Lcd()(0))
            ClickMessageCheckBox(form)
            ' Unticking writes two lines again, the second being the bandwidth row.
            Assert.Equal(2, Lcd().Length)
            Assert.StartsWith("D:", LcdRow(1))
            ' 34 letters in 63 UTF-8 bytes: the report holds 62, the rest is cut off.
            form.Message_TextBox.Text = "Встреча завтра в девять часов утра"
            ClickMessageCheckBox(form)
            Assert.StartsWith("Встреча", Lcd()(0))
            Assert.Equal("scrolling", Lcd()(2))
            ClickMessageCheckBox(form)
            Assert.True(WaitFor(Function() LcdRow(0).StartsWith("CPU:")))

            ' With no text, a box tells so (closed here by a timer) and the LCD is left alone.
            Dim told As String = Nothing
            ' The message box blocks inside ClickMessageCheckBox. This timer's ticks still fire in
            ' the box's message loop: the closer finds each open form other than the tested one,
            ' reads its private msgbox_text and closes it.
            Using closer As New Timer With {.Interval = 200, .Enabled = True}
                AddHandler closer.Tick, Sub()
                                            For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                                told = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                                                box.Close()
                                            Next
                                        End Sub
                form.Message_TextBox.Text = ""
                ClickMessageCheckBox(form)
            End Using
            Assert.Equal("Aucun text détecté!", told)
            Assert.Equal(2, Lcd().Length)
            Assert.StartsWith("CPU:", LcdRow(0))
            form.Message_CheckBox.Checked = False ' unticked without a click: Exit sends no scrolling command
        Finally
            form.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub BoardButtonsPressTheVolumeKeys()
        ' The key file is deleted so that only this test's presses are counted.
        File.Delete(KeysFile)
        Dim form = StartForm()
        Try
            ' 7 is no button code: it presses nothing.
            Board("button 7")
            Board("button 45")
            Board("button 46")
            ' Each valid button writes two lines, so the two valid buttons give four. "button 7"
            ' adds none.
            Assert.True(WaitFor(Function() File.Exists(KeysFile) AndAlso File.ReadAllLines(KeysFile).Length = 4))
            Assert.Equal({"AF 0", "AF 2", "AE 0", "AE 2"}, File.ReadAllLines(KeysFile))
        Finally
            form.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub TrayHidesShowsAndExits()
        ' Minimized (as it starts: Xvfb has no window manager to minimize it), the form hides.
        Dim form = StartForm()
        Assert.True(WaitFor(Function() Not form.Visible))
        form.ShowToolStripMenuItem.PerformClick()
        Assert.True(form.Visible)
        Assert.Equal(FormWindowState.Normal, form.WindowState)

        form.Message_TextBox.Text = "Bonjour"
        ClickMessageCheckBox(form)
        ' The message is still ticked when Exit is clicked. The final LCD check shows Exit leaves
        ' only the two disconnect lines.
        form.ExitToolStripMenuItem.PerformClick()
        Assert.False(form.NotifyIcon1.Visible)
        Assert.True(form.IsDisposed)
        ' The leading spaces place each word within the 16 columns.
        Assert.Equal({"    LCD HOST", "  DISCONNECTED"}, Lcd())
    End Sub

    <Fact>
    Public Sub ClosingSavesTheCardAndMessageForTheNextStart()
        Settings.Network_card_selected = ""
        Dim form = StartForm()
        form.NIC_SELECT_COMBO_BOX.SelectedIndex = LastCard
        form.Message_TextBox.Text = "A demain"
        ' Button1 is clicked in the shown window; the program ends with it, here only its tick is stopped.
        form.ShowToolStripMenuItem.PerformClick()
        form.Button1.PerformClick()
        ' The timer is stopped so its ticks do not run against the disposed form during the rest
        ' of the test.
        CType(Member("timer1").GetValue(form), Timer).Stop()
        Assert.True(form.IsDisposed)

        ' Reload drops the values held in memory and reads the saved ones. The second form
        ' therefore sees what Button1 saved, not what the test set.
        Settings.Reload()
        Dim again = StartForm()
        Try
            Assert.Equal("A demain", again.Message_TextBox.Text)
            Assert.Equal(Cards(LastCard), again.NIC_SELECT_COMBO_BOX.SelectedItem)
        Finally
            again.ExitToolStripMenuItem.PerformClick()
        End Try
    End Sub
End Class
