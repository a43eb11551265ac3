''' <summary>
''' Stand-in for the PIC controller (a device, not rebuilt). It reads the program's 5-byte frames
''' (distance low, distance high, command, target low, target high) from the far end of the pty
''' pair named by its argument, keeps a position that starts at 1, and answers each frame with
''' 3 bytes (position low, position high, answer): 1 or 2 moves up or down by the distance, then
''' answers 3; 3 answers 3; 4 goes home to 1 and answers 4; 6 answers 6. It prints each frame it
''' gets and each answer, one line each.
''' </summary>
Module Program
    Sub Main(args As String())
        ' Two streams: under Mono one FileStream that both reads and writes the pty echoes the frame it read.
        Dim input As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim output As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim position As Integer = 1
        Dim frame(4) As Byte
        Do
            Dim received As Integer = 0
            Do While received < frame.Length
                Dim count As Integer = 0
                Try
                    count = input.Read(frame, received, frame.Length - received)
                Catch ex As IOException
                    ' The pty pair closed when the program ended.
                End Try
                If count = 0 Then Return
                received += count
            Loop
            Console.WriteLine("frame: " & String.Join(" ", frame) & " (command " & frame(2) & ")")
            Dim distance As Integer = frame(0) + frame(1) * 256
            Select Case frame(2)
                Case 1
                    position += distance
                Case 2
                    position -= distance
                Case 4
                    position = 1
                Case 3, 6
                Case Else
                    Continue Do
            End Select
            Dim answer() As Byte = {CByte(position Mod 256), CByte(position \ 256), If(frame(2) < 3, 3, frame(2))}
            output.Write(answer, 0, answer.Length)
            output.Flush()
            Console.WriteLine("answer: " & String.Join(" ", answer) & " (position " & position & ")")
        Loop
    End Sub
End Module
