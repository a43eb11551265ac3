Imports System.IO.Ports
Imports System.Text
Public Class Form1
    ''' <summary>
    ''' Outgoing frame is 5 bytes: distance low, distance high, command, target position low, target
    ''' position high. The byte fields are still 0 when this initializer runs.
    ''' </summary>
    Dim SEND_DATA_TO_PIC() As Byte = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
    Dim Motor_Command, PIC_Command_Answer As Byte

    Dim TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, TX_MOTOR_POSITION_BYTE_1 As Byte
    Dim TX_MOTOR_POSITION_BYTE_2, Motor_degree_array(), Motor_position_array() As Byte

    Dim Motor_degree_now As UInt16 = 1
    Dim Previous_Motor_degree As UInt16 = 1
    Dim Motor_degree As UInt16 = 1
    Dim Debounce_time As Integer
    Dim bytes As Int32
    Dim offset As Int32 = 0
    Dim Pause_time_ms As Int32 = 600 'This is the time in ms that the motor will remain at an position whiting the degree angle set

    Dim Port_selected As String
    Dim Port_names_listing() As String
    Dim PIC_answer As String


    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The driver-disable frame goes out, when the port is open, before the port closes.
        Motor_Command = 6

        SEND_DATA_TO_PIC = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
        If SerialPort.IsOpen Then SerialPort.Write(SEND_DATA_TO_PIC, 0, SEND_DATA_TO_PIC.Length)
        SerialPort.Close()

        My.Settings.Com_Selected = Port_selected
        My.Settings.Save()
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The slider stays disabled until Timer2 sees answer 4 or 5.
        TrackBar1.Enabled = False
        LED_Verte.Visible = False
        LED_rouge.Visible = True
        Call Serial_Port_Detection()

    End Sub
    Sub Serial_Port_Detection()

        Port_names_listing = SerialPort.GetPortNames 'The computer retrieve all "virtual" port names on the current computer in it windows (device manager)
        For i As Integer = 0 To (Port_names_listing.Length - 1) Step 1
            COM_Select_Box.Items.Add(Port_names_listing(i))
        Next i
        'Retrieve the last COM port set so it can be automaticly open (settings.com_selected is stored in the application config file)

        If Port_names_listing.Length = 0 OrElse Port_names_listing(0) = "" Then
            MsgBox("Aucun port détecté!")
        Else
            Port_selected = My.Settings.Com_Selected
            ' An empty setting falls back to the first port found.
            If Port_selected = "" Then
                Port_selected = Port_names_listing(0)
            Else
                Port_selected = My.Settings.Com_Selected
            End If
            Try
                Call Open_com_port()
            Catch ex As Exception
                MessageBox.Show("Le " & Port_selected & " est déja utilisé")
            End Try
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        'This timer will monitor if the answer back from PIC has been receive or not and will set the progress bar, trackbar and textbox to the good position
        If PIC_Command_Answer = 3 Then 'When 3 is receive this indicate that the PIC has move to exactly to the same degree as the track bar
            TrackBar1.Enabled = True
            Timer1.Enabled = False
            Previous_Motor_degree = Motor_degree_now
            Degree_TextBox.Text = Previous_Motor_degree
            ' TrackBar1 and ProgressBar1 accept only 1 to 400, so the position reported by the
            ' controller must lie in that range.
            TrackBar1.Value = Previous_Motor_degree
            ProgressBar1.Value = Previous_Motor_degree
            LED_Verte.Visible = True
            LED_rouge.Visible = False
            ' Switching locally to 5 lets the next MouseUp through and makes Timer2 re-enable the
            ' slider.
            PIC_Command_Answer = 5
        Else
            ' Polls every 500 ms with command 3 until answer 3 arrives.
            Call Get_Motor_position_from_pic() 'Make a request to the PIC to send its position, Value 3 after it has move
        End If

    End Sub
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        Motor_degree_now = TrackBar1.Value
        ProgressBar1.Value = TrackBar1.Value 'We place the progress bar value same as the Trackbar
        Degree_TextBox.Text = Motor_degree_now 'We place the position text number the same as the progress bar
    End Sub

    Private Sub TrackBar1_MouseUp(sender As Object, e As EventArgs) Handles TrackBar1.MouseUp 'this line make sure the tracker move only when value is set

        ' A move is sent only after "home set" (4) or "ready" (5). Setting 0 after the write
        ' blocks further moves until Timer1 sees answer 3.
        If PIC_Command_Answer = 5 Or PIC_Command_Answer = 4 Then
            ' The target is the slider's own value: a reply taken in during the drag overwrites
            ' Motor_degree_now. Releasing at the same position sends nothing.
            Motor_degree_now = TrackBar1.Value
            If Motor_degree_now = Previous_Motor_degree Then Exit Sub 'If the motor haven't already reach the degree then don't exit sub
            ' This must run before the bytes are built, because it sets Motor_degree and
            ' Motor_Command.
            Call Calculate_Step_motor()
            'There we get the low and high byte of the angle that will tell the motor which way to and to what to go so we make it and array which will then be send through to the PIC by USB com port
            Motor_degree_array = BitConverter.GetBytes(Motor_degree)
            TX_DATA_RS232_BYTE_1 = Motor_degree_array(0) 'Low byte
            TX_DATA_RS232_BYTE_2 = Motor_degree_array(1) 'High byte

            Motor_position_array = BitConverter.GetBytes(Motor_degree_now)
            TX_MOTOR_POSITION_BYTE_1 = Motor_position_array(0) 'Low byte
            TX_MOTOR_POSITION_BYTE_2 = Motor_position_array(1) 'High byte

            SEND_DATA_TO_PIC = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
            If SerialPort.IsOpen Then SerialPort.Write(SEND_DATA_TO_PIC, 0, SEND_DATA_TO_PIC.Length)
            PIC_Command_Answer = 0
        End If
    End Sub

    Sub indique_reponse_pic()
        Select Case PIC_Command_Answer
            Case 3
                PIC_Answer_Box.Text = "Last step received"
            Case 4
                PIC_Answer_Box.Text = "Home set"
            Case 5
                PIC_Answer_Box.Text = "Pic Ready"
            Case 6
                PIC_Answer_Box.Text = "Driver disabled"
                LED_Verte.Visible = False
                LED_rouge.Visible = True
        End Select
    End Sub

    Sub Calculate_Step_motor()
        'This will calculate the number of degree movement to make.
        '   4 tests must be performed with the two bytes of the motor moelcule  Motor_degree, Motor_degree_now, Previous_Motor_degree

        'If movement is in the + direction (35 to 60 degree)
        If Motor_degree_now >= Previous_Motor_degree Then 'if the new degree angle is bigger than the last one it mean the motor must move in the positive way
            ' Codes: 1 moves +, 2 moves -, 3 asks for an answer, 4 sets home to 1, 6 disables the
            ' driver. Example: 120 to 300 gives command 1 with distance 180.
            Motor_Command = 1 '0 to stop, 1 to go + , 2 to go -, 3 to get answer, 4 to set  position to 1, 6 to stop motor
            Motor_degree = Motor_degree_now - Previous_Motor_degree 'This give me the amount of degree move
        End If

        'If movement is in the - direction (70 to 20 degree) Can be a movement of (80 to 65 degree)
        If Motor_degree_now < Previous_Motor_degree Then
            Motor_Command = 2 '1 to go + 	,0 to stop motor
            ' Each branch subtracts the smaller value from the larger, so the UInt16 result is
            ' never negative. A negative result would throw under VB's checked arithmetic.
            Motor_degree = Previous_Motor_degree - Motor_degree_now 'This give me the amount of degree move
        End If
        ' The previous position moves to the target as soon as the move is computed, before the
        ' controller confirms.
        Previous_Motor_degree = Motor_degree_now 'This get the previous degree angle value which got move (Animation)
    End Sub

    Sub Get_Motor_position_from_pic()
        Motor_Command = 3 '0 to stop
        ' Only the command byte changes. The other four bytes repeat the last frame sent.
        SEND_DATA_TO_PIC = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
        If SerialPort.IsOpen Then SerialPort.Write(SEND_DATA_TO_PIC, 0, SEND_DATA_TO_PIC.Length)
    End Sub
    Sub Set_Motor_position() 'This command will set the PIC to think it is at home position where it says 1 degree
        Motor_Command = 4 '0 to stop
        ' All three positions reset to 1, so the next move's distance counts from home.
        Motor_degree = 1
        Motor_degree_now = 1
        Previous_Motor_degree = 1
        TrackBar1.Value = Motor_degree_now
        ProgressBar1.Value = 1
        Degree_TextBox.Text = Motor_degree
        'There we get the low and high byte of the angle that will tell the motor which way to and to what to go so we make it and array which will then be send through to the PIC by USB com port
        Motor_degree_array = BitConverter.GetBytes(Motor_degree)
        TX_DATA_RS232_BYTE_1 = Motor_degree_array(0) 'Low byte
        TX_DATA_RS232_BYTE_2 = Motor_degree_array(1) 'High byte

        Motor_position_array = BitConverter.GetBytes(Motor_degree_now)
        TX_MOTOR_POSITION_BYTE_1 = Motor_position_array(0) 'Low byte
        TX_MOTOR_POSITION_BYTE_2 = Motor_position_array(1) 'High byte

        SEND_DATA_TO_PIC = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
        If SerialPort.IsOpen Then SerialPort.Write(SEND_DATA_TO_PIC, 0, SEND_DATA_TO_PIC.Length)
        ' Shows whatever answer was last received, because the reply to this command arrives
        ' later.
        Call indique_reponse_pic()

    End Sub

    Private Sub COM_Select_Box_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COM_Select_Box.SelectedIndexChanged
        ' PortName cannot be changed while the port is open.
        SerialPort.Close()
        ' Every listed entry reopens a port. No selection (-1) leaves the port closed.
        Select Case COM_Select_Box.SelectedIndex 'Depending on the COM name choosen a differente port name will be store into Port_selected
            Case 0
                Port_selected = COM_Select_Box.SelectedItem
                Call Open_com_port()
            Case 1
                Port_selected = COM_Select_Box.SelectedItem
                Call Open_com_port()
            Case 2
                Port_selected = COM_Select_Box.SelectedItem
                Call Open_com_port()
            Case 3
                Port_selected = COM_Select_Box.SelectedItem
                Call Open_com_port()
            Case Is >= 4
                Port_selected = COM_Select_Box.SelectedItem
                Call Open_com_port()
        End Select

    End Sub

    Sub Open_com_port()

        SerialPort.PortName = Port_selected
        ' 9600 baud, 8 data bits, no parity and 1 stop bit must match the controller.
        SerialPort.BaudRate = 9600	'Change baudrate if necessairy
        SerialPort.DataBits = 8
        SerialPort.Parity = Parity.None
        SerialPort.StopBits = StopBits.One

        'Test shall be made to see if the serial port is available
        Try
            SerialPort.Open()
        Catch ex As Exception
            MessageBox.Show("Le " & Port_selected & " est déja utilisé")
        End Try

        If SerialPort.IsOpen = True Then
            ' If this differs from the current selection, it raises SelectedIndexChanged, which
            ' closes and reopens the port once. The second pass finds the item already selected,
            ' so it stops there.
            COM_Select_Box.SelectedItem = Port_selected 'This line will put the COM port currently select into the button in the MAIN VISUAL BOARD

            Timer1.Interval = 500
            Timer1.Enabled = True
            Timer2.Enabled = True 'This will check every sec to interact with PIC and look to the last degree step receive

        End If
    End Sub
    ''' <summary>
    ''' DataReceived is raised on a SerialPort worker thread, so this only stores into fields. The
    ''' timers copy those values onto the controls.
    ''' </summary>
    Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived

        'This whole sub is used to receive data from PIC and place the Degree angle received into the appropriate board for show

        'Pause for few ms to let PIC send all data not only two bytes...
        System.Threading.Thread.Sleep(100)

        bytes = 3 'Will read only 3 bytes 

        Dim Degree_Answer_from_pic(2) As Byte

        Try 'Try to read the 3 bytes into array Degree_Answer_from_pic
            ' Read can return fewer than 3 bytes, so it reads on until all 3 are in. A failed read
            ' leaves the fields as they were.
            Dim received As Int32 = 0
            Do While received < bytes
                received += SerialPort.Read(Degree_Answer_from_pic, offset + received, bytes - received)
            Loop
        Catch ex As Exception
            Exit Sub
        End Try
        Try 'Try to convert the 2bytes into array Degree_Answer_from_pic
            ' The reply is 3 bytes: a little-endian UInt16 position, then an answer code. Example:
            ' {44, 1, 3} gives 44 + 1*256 = 300, with answer 3.
            Motor_degree_now = BitConverter.ToUInt16(Degree_Answer_from_pic, 0)
            PIC_Command_Answer = Degree_Answer_from_pic(2)
        Catch ex As Exception
        End Try

    End Sub

    Function StrToByteArray(ByVal str As String) As Byte()
        'This is to convert data (str) into asci code, each letter are convert to predefine value to be send to the PIC
        Dim encoding As New System.Text.UTF8Encoding()

        Return encoding.GetBytes(str)
    End Function

    Private Sub Home_Pos_Click(sender As Object, e As EventArgs) Handles Home_Pos.Click
        Call Set_Motor_position()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Call indique_reponse_pic()
        If (PIC_Command_Answer = 5) Or (PIC_Command_Answer = 4) Then
            TrackBar1.Enabled = True
        Else
            TrackBar1.Enabled = False
        End If
        If PIC_Command_Answer = 6 Then TrackBar1.Enabled = False
    End Sub

    Private Sub Turn_off_step_motor_Click(sender As Object, e As EventArgs) Handles Turn_off_step_motor.Click
        'This tells the PIC to remove all driver activity (No more power consumtion to the motor) 0 will turn off what has been given like 1, 2 or 3
        Motor_Command = 6
        SEND_DATA_TO_PIC = {TX_DATA_RS232_BYTE_1, TX_DATA_RS232_BYTE_2, Motor_Command, TX_MOTOR_POSITION_BYTE_1, TX_MOTOR_POSITION_BYTE_2}
        If SerialPort.IsOpen Then SerialPort.Write(SEND_DATA_TO_PIC, 0, SEND_DATA_TO_PIC.Length)
    End Sub

    Private Sub Connect_button_Click(sender As Object, e As EventArgs) Handles Connect_button.Click
        Timer1.Enabled = True
    End Sub
End Class
