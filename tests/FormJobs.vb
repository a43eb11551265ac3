''' <summary>
''' The jobs of Form1 as the program runs them: the window shown, its timers and serial port live,
''' against the controller stand-in on /dev/ttyUSB0, whose lines tests/run keeps in $PIC_LOG.
''' </summary>
Public Class FormJobs
    Const Port As String = "/dev/ttyUSB0"

    Private Shared Function ControllerLines() As String()
        ' The whole log is read on every call. A line count taken before an action therefore marks
        ' where that action's lines begin, and FramesSince and MoveAndReconnect both depend on
        ' this.
        Return IO.File.ReadAllLines(Environment.GetEnvironmentVariable("PIC_LOG"))
    End Function

    Private Shared Function FramesSince(lineCount As Integer) As String()
        ' Only lines printed after the first lineCount lines are kept, and only "frame: " lines
        ' among them. An empty result means no frame reached the controller.
        Return ControllerLines().Skip(lineCount).Where(Function(line) line.StartsWith("frame: ")).ToArray()
    End Function

    ' Sends the bytes to the program as the controller does, from the far end of the serial line.
    Private Shared Sub Reply(ParamArray bytes() As Byte)
        ' Each call opens its own write-only stream on the "pic" file beside the log. The Using
        ' block disposes the stream, which flushes the bytes before Reply returns.
        Using far As New IO.FileStream(IO.Path.Combine(IO.Path.GetDirectoryName(Environment.GetEnvironmentVariable("PIC_LOG")), "pic"), IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
            far.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Private Shared Sub Pause(seconds As Double)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        ' Pause goes through WaitFor, so the window's timers keep running during the pause.
        ' Because WaitFor has a 5-second deadline, a pause longer than that fails the test.
        WaitFor(Function() Date.Now > until, seconds & " s")
    End Sub

    Private Shared Function ControllerPosition() As Integer
        Dim answer As String = ControllerLines().Last(Function(line) line.StartsWith("answer: "))
        Return CInt(answer.Split("("c)(1).Replace("position ", "").TrimEnd(")"c))
    End Function

    ' Runs the window's message loop, and so its timers, until the condition holds.
    Private Shared Sub WaitFor(condition As Func(Of Boolean), what As String)
        ' Every wait, Pause included, gets 5 seconds from its start.
        Dim deadline As Date = Date.Now.AddSeconds(5)
        Do Until condition()
            Assert.True(Date.Now < deadline, "timed out waiting for " & what)
            ' DoEvents handles the pending messages of this thread. That is how the form's timers
            ' and handlers run while the test waits; without it the form's state would never
            ' change.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function Started() As Form1
        ' The setting is written before the form is built, because the form opens the saved port
        ' during Load.
        Webcam_step_motor.My.MySettings.Default.Com_Selected = Port
        Dim form As New Form1()
        ' Show raises Load, which opens the port and, off Windows, starts the DataReceived
        ' watcher.
        form.Show()
        Return form
    End Function

    Private Shared Function Connected() As Form1
        Dim form As Form1 = Started()
        ' The answer box reads "Pic Ready" once the connection exchange with the controller is
        ' done.
        WaitFor(Function() form.PIC_Answer_Box.Text = "Pic Ready", "Pic Ready")
        Return form
    End Function

    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        ' The protected On… method is called by reflection so the control raises its event as if
        ' the user had caused it.
        control.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    ' Drags the slider to the target and releases it, as the mouse does.
    Private Shared Sub Drag(form As Form1, target As Integer)
        form.TrackBar1.Value = target
        ' The order is value, then scroll, then release, as with a mouse. The form sends its frame
        ' on the release.
        Raise(form.TrackBar1, "OnScroll", EventArgs.Empty)
        Raise(form.TrackBar1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Private Shared Sub MoveAndReconnect(form As Form1, target As Integer, command As Integer, distance As Integer)
        ' The count is taken before the drag, so only this move's frames are checked.
        Dim lineCount As Integer = ControllerLines().Length
        Drag(form, target)
        WaitFor(Function() form.PIC_Answer_Box.Text = "Last step received", "the controller's answer 3")
        ' From a start of 1 with target 41, the expected line is "frame: 40 0 1 41 0 (command 1)".
        ' A target of 300 would split into 44 and 1. The distance's high byte is expected to be 0,
        ' so distances must stay below 256.
        Assert.Equal({$"frame: {distance} 0 {command} {target Mod 256} {target \ 256} (command {command})"}, FramesSince(lineCount))
        Assert.Equal(target, ControllerPosition())
        ' After answer 3 the slider stays disabled until Connect is pressed again.
        Assert.False(form.TrackBar1.Enabled)
        form.Connect_button.PerformClick()
        WaitFor(Function() form.PIC_Answer_Box.Text = "Pic Ready", "Pic Ready after Connect")
        ' Reconnecting reads the controller's position back, and that position should equal the
        ' target.
        Assert.Equal(target.ToString(), form.Degree_TextBox.Text)
        Assert.True(form.TrackBar1.Enabled)
    End Sub

    <Fact>
    Sub Start_shows_the_art_lists_the_ports_and_opens_the_saved_one()
        Using form As Form1 = Started()
            Assert.NotNull(form.BackgroundImage)
            Assert.NotNull(form.Icon)
            Assert.NotNull(form.LED_rouge.Image)
            Assert.NotNull(form.LED_Verte.Image)
            Assert.True(form.LED_rouge.Visible)
            ' The box must list the system's ports, and in the same order.
            Assert.Equal(IO.Ports.SerialPort.GetPortNames(), form.COM_Select_Box.Items.Cast(Of String)())
            Assert.Contains(Port, form.COM_Select_Box.Items.Cast(Of String)())
            Assert.True(form.SerialPort.IsOpen)
            Assert.Equal(Port, form.SerialPort.PortName)
        End Using
    End Sub

    <Fact>
    Sub Connect_shows_the_controllers_position_with_the_green_LED()
        Using form As Form1 = Connected()
            Dim position As Integer = ControllerPosition()
            Assert.Equal(position.ToString(), form.Degree_TextBox.Text)
            Assert.Equal(position, form.TrackBar1.Value)
            Assert.Equal(position, form.ProgressBar1.Value)
            Assert.True(form.LED_Verte.Visible)
            Assert.False(form.LED_rouge.Visible)
            Assert.True(form.TrackBar1.Enabled)
            ' A reply split across two receive events is taken whole: {44, 1, 3} is 300 with answer 3.
            Reply(44)
            ' The half-second gap makes the first byte arrive in an earlier receive event than the
            ' other two.
            Pause(0.5)
            Reply(1, 3)
            WaitFor(Function() form.PIC_Answer_Box.Text = "Last step received", "the split answer 3")
            form.Connect_button.PerformClick()
            WaitFor(Function() form.PIC_Answer_Box.Text = "Pic Ready", "Pic Ready")
            Assert.Equal("300", form.Degree_TextBox.Text)
            ' Connect with the port closed throws nothing in the timer.
            Dim thrown As Exception = Nothing
            ' ThreadException gathers exceptions that go unhandled on the UI thread while DoEvents
            ' runs the timer.
            Dim record As Threading.ThreadExceptionEventHandler = Sub(sender, e) thrown = e.Exception
            AddHandler Application.ThreadException, record
            form.SerialPort.Close()
            form.Connect_button.PerformClick()
            ' The pause keeps the message loop going so the timer ticks at least once with the
            ' port closed.
            Pause(1)
            RemoveHandler Application.ThreadException, record
            Assert.Null(thrown)
        End Using
    End Sub

    <Fact>
    Sub Moving_up_then_down_sends_the_frames_and_the_controller_follows()
        Using form As Form1 = Connected()
            Dim start As Integer = form.TrackBar1.Value
            ' The first move goes up 40 with command 1. The second goes down 30 with command 2,
            ' because the distance is measured from the previous position.
            MoveAndReconnect(form, start + 40, 1, 40)
            MoveAndReconnect(form, start + 10, 2, 30)
            ' A reply taken in while the slider is held (here the home answer) leaves the target as dragged.
            form.Home_Pos.PerformClick()
            form.TrackBar1.Value = 50
            Raise(form.TrackBar1, "OnScroll", EventArgs.Empty)
            WaitFor(Function() form.PIC_Answer_Box.Text = "Home set", "Home set")
            Dim lineCount As Integer = ControllerLines().Length
            Raise(form.TrackBar1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            WaitFor(Function() form.PIC_Answer_Box.Text = "Last step received", "the controller's answer 3")
            ' The target is 50 and home left the position at 1, so the distance is 49.
            Assert.Equal({"frame: 49 0 1 50 0 (command 1)"}, FramesSince(lineCount))
        End Using
    End Sub

    <Fact>
    Sub Releasing_at_the_same_position_sends_nothing()
        Using form As Form1 = Connected()
            Dim lineCount As Integer = ControllerLines().Length
            ' Releasing at the slider's current value leaves the distance at zero.
            Drag(form, form.TrackBar1.Value)
            Pause(1)
            Assert.Empty(FramesSince(lineCount))
            Assert.True(form.TrackBar1.Enabled)
        End Using
    End Sub

    <Fact>
    Sub Set_home_sends_command_4_and_resets_to_1()
        Using form As Form1 = Connected()
            form.TrackBar1.Value = 250
            ' The slider is scrolled without a release, so home has a value other than 1 to reset.
            Raise(form.TrackBar1, "OnScroll", EventArgs.Empty)
            Dim lineCount As Integer = ControllerLines().Length
            form.Home_Pos.PerformClick()
            ' These checks run before any wait, so the display resets on the click itself, not on
            ' the controller's answer.
            Assert.Equal("1", form.Degree_TextBox.Text)
            Assert.Equal(1, form.TrackBar1.Value)
            Assert.Equal(1, form.ProgressBar1.Value)
            WaitFor(Function() form.PIC_Answer_Box.Text = "Home set" AndAlso form.TrackBar1.Enabled, "Home set")
            Assert.Equal({"frame: 1 0 4 1 0 (command 4)"}, FramesSince(lineCount))
            Assert.Equal(1, ControllerPosition())
        End Using
    End Sub

    <Fact>
    Sub Turning_off_the_step_motor_sends_command_6_and_disables_the_slider()
        Using form As Form1 = Connected()
            Dim lineCount As Integer = ControllerLines().Length
            form.Turn_off_step_motor.PerformClick()
            WaitFor(Function() form.PIC_Answer_Box.Text = "Driver disabled", "Driver disabled")
            ' Apart from the command byte, the command 6 frame is all zeros.
            Assert.Equal({"frame: 0 0 6 0 0 (command 6)"}, FramesSince(lineCount))
            Assert.True(form.LED_rouge.Visible)
            Assert.False(form.LED_Verte.Visible)
            Assert.False(form.TrackBar1.Enabled)
        End Using
    End Sub

    <Fact>
    Sub Choosing_a_port_in_the_box_reopens_it()
        Using form As Form1 = Connected()
            Dim index As Integer = form.COM_Select_Box.Items.IndexOf(Port)
            form.COM_Select_Box.SelectedIndex = -1
            ' Clearing the selection closes the port.
            Assert.False(form.SerialPort.IsOpen)
            Dim lineCount As Integer = ControllerLines().Length
            form.COM_Select_Box.SelectedIndex = index
            Assert.True(form.SerialPort.IsOpen)
            Assert.Equal(Port, form.SerialPort.PortName)
            ' After reopening, the form sends a frame without any further action, and the test
            ' waits for it.
            WaitFor(Function() FramesSince(lineCount).Length > 0, "the reopened port's command 3")
            ' The sixth entry and later reopen too.
            Do While form.COM_Select_Box.Items.Count < 6
                form.COM_Select_Box.Items.Add(Port)
            Loop
            ' Index 5 exists only because of the padding above.
            form.COM_Select_Box.SelectedIndex = 5
            Assert.True(form.SerialPort.IsOpen)
        End Using
    End Sub

    <Fact>
    Sub Closing_disables_the_driver_and_saves_the_port_for_the_next_start()
        Webcam_step_motor.My.MySettings.Default.Com_Selected = ""
        ' The saved port is cleared first, so the later check shows that Close wrote it.
        Webcam_step_motor.My.MySettings.Default.Save()
        Using form As Form1 = Connected()
            Dim lineCount As Integer = ControllerLines().Length
            form.Close()
            ' The port is already closed when Close returns, yet the command 6 frame went out
            ' before that.
            Assert.False(form.SerialPort.IsOpen)
            WaitFor(Function() FramesSince(lineCount).Length > 0, "the command 6 frame")
            Assert.Equal({"frame: 0 0 6 0 0 (command 6)"}, FramesSince(lineCount))
        End Using
        ' Reload reads the stored settings, so the value checked is what was saved, not what sits
        ' in memory.
        Webcam_step_motor.My.MySettings.Default.Reload()
        Assert.Equal(Port, Webcam_step_motor.My.MySettings.Default.Com_Selected)
        ' This form is built without Started, so the port it opens comes from the reloaded setting
        ' alone.
        Using form As New Form1()
            form.Show()
            Assert.True(form.SerialPort.IsOpen)
            Assert.Equal(Port, form.SerialPort.PortName)
            ' Closing with the port closed still saves the port.
            form.SerialPort.Close()
            Webcam_step_motor.My.MySettings.Default.Com_Selected = ""
            Webcam_step_motor.My.MySettings.Default.Save()
            form.Close()
        End Using
        Webcam_step_motor.My.MySettings.Default.Reload()
        Assert.Equal(Port, Webcam_step_motor.My.MySettings.Default.Com_Selected)
    End Sub

    <Fact>
    Sub StrToByteArray_gives_the_texts_UTF8_bytes()
        Using form As New Form1()
            ' In UTF-8, "P" is the single byte 80, and "é" takes the two bytes 195 and 169.
            Assert.Equal(New Byte() {80, 195, 169}, form.StrToByteArray("Pé"))
        End Using
    End Sub
End Class
