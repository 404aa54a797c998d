' Takes 20 two-byte readings from a module on SerialPort1, converts their rounded average to volts
' and then to MeasuredValue (volts times 72). Before each request it pauses 5 ms, then waits up to
' one second for a two-byte reply. It relies on the shared fields ErrorOutputFlag,
' flagStopProgramm, ChannelSend and the channel buffers. A missing reply ends the measurement
' early with an empty MeasuredValue.
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    Public Sub Measure_DLP_Module_ReadPosition()


        ' Exits when an error or stop was flagged, so MeasuredValue keeps its previous content.
        If ErrorOutputFlag = 1 Then Exit Sub
        If flagStopProgramm = 1 Then Exit Sub

        intBytesToRead = 0

        ' Clears the byte buffer and all 20 sample slots so nothing from an earlier run enters the
        ' average.
        aMeasureChannel(0) = 0
        aMeasureChannel(1) = 0
        aMeasureChannel(2) = 0
        aMeasureChannel(3) = 0

        dblintMeasuredChannel(0) = 0
        dblintMeasuredChannel(1) = 0
        dblintMeasuredChannel(2) = 0
        dblintMeasuredChannel(3) = 0
        dblintMeasuredChannel(4) = 0
        dblintMeasuredChannel(5) = 0
        dblintMeasuredChannel(6) = 0
        dblintMeasuredChannel(7) = 0
        dblintMeasuredChannel(8) = 0
        dblintMeasuredChannel(9) = 0
        dblintMeasuredChannel(10) = 0
        dblintMeasuredChannel(11) = 0
        dblintMeasuredChannel(12) = 0
        dblintMeasuredChannel(13) = 0
        dblintMeasuredChannel(14) = 0
        dblintMeasuredChannel(15) = 0
        dblintMeasuredChannel(16) = 0
        dblintMeasuredChannel(17) = 0
        dblintMeasuredChannel(18) = 0
        dblintMeasuredChannel(19) = 0

        y = 0


        If ErrorOutputFlag = 1 Then Exit Sub
        If flagStopProgramm = 1 Then Exit Sub

        'make Average between 20 measurement
        chkAverageTimes.CheckState = Windows.Forms.CheckState.Checked
        ' Averaging is forced on here, so the branch below always runs.
        blnAverage = True
        If blnAverage = True Then

            y = 0

            Do

                intBytesToRead = 0
                aMeasureChannel(0) = 0
                aMeasureChannel(1) = 0
                aMeasureChannel(2) = 0
                aMeasureChannel(3) = 0


                ' add 0.005s to StartTime 
                '    --> CheckTime will have the value of Timer + 0.005s
                StartTimeTimer2 = DateAndTime.Timer
                Check5msec = StartTimeTimer2 + 0.005
                ' stay within loop until Timer is > CheckTime
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Check5msec <= DateAndTime.Timer

                ' The request goes out only after the 5 ms pause, so requests are spaced at least
                ' that far apart.
                SerialPort1.Write(ChannelSend)
                MeasureChannel = ""
                ' Waits for both reply bytes before reading, for one second at most. DoEvents
                ' keeps the form responsive meanwhile.
                Check1sec = DateAndTime.Timer + 1
                Do
                    System.Windows.Forms.Application.DoEvents()


                    intBytesToRead = SerialPort1.BytesToRead

                Loop Until intBytesToRead >= 2 Or Check1sec <= DateAndTime.Timer
                ' No full reply within a second: the module does not answer.
                If intBytesToRead < 2 Then
                    ShowModuleDoesNotAnswer()
                    MeasuredValue = "" 'No angle is shown for a read without a reply.
                    Exit Sub
                End If

                ' The two upper bytes stay zero, so ToInt32 yields just the 16-bit reply.
                aMeasureChannel(3) = 0
                aMeasureChannel(2) = 0

                ' The first byte received is the high byte: ToInt32 reads little-endian, so bytes
                ' 1 then 255 give 1*256+255 = 511.
                aMeasureChannel(1) = SerialPort1.ReadByte()
                aMeasureChannel(0) = SerialPort1.ReadByte()

                intMeasureChannel = BitConverter.ToInt32(aMeasureChannel, 0)
                intMeasureChannel = Math.Abs(Module1.intMeasureChannel)

                dblintMeasuredChannel(y) = intMeasureChannel
                ' Converts counts to volts on a 1023-count, 5 V scale: 1023 gives 5 and 511 gives
                ' about 2.4976.
                sngMeasureChannel = (5 * intMeasureChannel) / 1023

                MeasureChannel = CStr(sngMeasureChannel)
                MeasureChannel = MeasureChannel & "V"
                ' If ChannelSend does not occur in the voltage text, Pos1 is 0 and Mid returns
                ' everything before the "V", e.g. "2.5V" gives "2.5".
                Pos1 = InStr(CStr(sngMeasureChannel), ChannelSend)

                Pos2 = InStr(MeasureChannel, "V")
                MeasureChannel = Mid(MeasureChannel, Pos1 + 1, Pos2 - Pos1 - 1)
                dblMeasuredAverage(y) = MeasureChannel
                ' The loop ends after y reaches 20, so samples 0 to 19 are filled.
                y = y + 1

            Loop Until y > 19

            'Measured Average
            dblMeasuredChannelAverage = dblintMeasuredChannel(19) + dblintMeasuredChannel(18) + dblintMeasuredChannel(17)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(16) + dblintMeasuredChannel(15)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(14) + dblintMeasuredChannel(13)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(12) + dblintMeasuredChannel(11)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(10) + dblintMeasuredChannel(9)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(8) + dblintMeasuredChannel(7)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(6) + dblintMeasuredChannel(5)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(4) + dblintMeasuredChannel(3)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(2) + dblintMeasuredChannel(1)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(0)
            ' The average is taken over raw counts, not over the stored voltages.
            dblMeasuredChannelAverage = dblMeasuredChannelAverage / 20

            strMeasuredChannelAverage = CStr(dblMeasuredChannelAverage)
            ' CInt rounds halves to the even number, so an average of 511.5 becomes 512.
            intMeasuredChannelAverage = CInt(dblMeasuredChannelAverage)

            'Measured Average
            dblMeasureChannel = (5 * intMeasuredChannelAverage) / 1023
            ' Rounds the voltage to three decimals: 512 counts give 2.50244, stored as 2.502.
            dblMeasureChannel = FormatNumber(dblMeasureChannel, 3, TriState.True)
            MeasuredValue = CStr(dblMeasureChannel)

            ' Scales the voltage by 72, so 5 V maps to 360 and 2.502 V to 180.144.
            MeasuredValue = CStr(CDbl(MeasuredValue) * 72)


        End If
    End Sub


End Class
