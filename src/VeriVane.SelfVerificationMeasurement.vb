' Turns a vane through an azimuth range in 0.9 degree steps, reads a value over SerialPort1 at
' evenly spaced positions and logs voltage and angle pairs to an Excel workbook.
' StepAzimuthCalculateSelf must run first: it turns the chosen start, stop and step angles into
' steps per position, a position count and a remainder for the last position, which the other
' methods read from shared form fields. StepAzimuthFirstDataSelf then sends one step per recursive
' call and, at each position, calls Measure_DLP_ModuleSelf to average twenty serial readings into
' MeasuredValue, then CompareValuesSelf to store that value by CounterStorageFirstData and write
' it to the second worksheet. A forward pass opens the workbook and fills columns A and B; a pass
' with flagInverseDirection set fills C and D through the sheet already open. flagStopProgramm,
' flagError and ErrorOutputFlag are checked between steps so that a stop or error ends the run.
Imports System.Runtime.InteropServices 'interact with legacy code - see 'http://msdn.microsoft.com/en-us/library/wwkz761b%28VS.80%29.aspx
Imports System.Math
Imports System.IO.StringReader
Imports System.IO.StringWriter

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

#Region "Measure and Save Self"
    ''' <summary>
    ''' Converts the chosen range into steps at 400 per turn and splits them into whole positions
    ''' plus a shorter last one. For 0 to 360 with a 27 degree step this gives 400 steps, 30 steps
    ''' per position and Int(400/30)=13 positions using 390 steps. That leaves 10 steps for the last
    ''' position, so there are 14 positions counting it. Position 0 is measured too, so such a run
    ''' stores 15 points.
    ''' </summary>
    Private Sub StepAzimuthCalculateSelf()
        'calculations steps    
        sngAzimuthStartCal = ChoosingStartPoint
        sngAzimuthStopCal = ChoosingStopPoint

        sngDegreesAzimuthTotal = Math.Abs(sngAzimuthStopCal - sngAzimuthStartCal)
        sngStepsAzimuthTotal = 400 * sngDegreesAzimuthTotal / 360

        sngDegreesAzimuthPerStep = 0.9

        sngStepDegreesAzimuth = ChoosingStepPoint

        sngStepsAzimuthPerPosition = sngStepDegreesAzimuth / sngDegreesAzimuthPerStep
        ' Int truncates, so a step angle that is not a multiple of 0.9 degrees is rounded down;
        ' CompareValuesSelf derives the vane angles from this whole count, not from the chosen
        ' step.
        intStepsAzimuthPerPosition = Int(sngStepsAzimuthPerPosition)
        sngTotalPositionsAzimuth = sngStepsAzimuthTotal / intStepsAzimuthPerPosition
        intTotalPositionsAzimuth = Int(sngTotalPositionsAzimuth)
        intTotalStepsTotalPositions = intStepsAzimuthPerPosition * intTotalPositionsAzimuth
        'if 720/21600 reaster tha 720*30=21600?= YES
        intStepLastPosition = sngStepsAzimuthTotal - intTotalStepsTotalPositions
        ' Counts the shorter last position, even when the remainder is zero.
        intTotalPositionsAzimuth = intTotalPositionsAzimuth + 1
        ' Twice the position count, because CompareValuesSelf sets the progress to FirstValueBar
        ' plus the position counter.
        ProgressBar1.Maximum = intTotalPositionsAzimuth * 2
    End Sub
    ''' <summary>
    ''' Moves one step per call and recurses until the next measurement point, so the call depth
    ''' grows with every step of the run (400 for a full turn). All progress lives in the shared
    ''' counters CounterStepAzimuth and CounterPositionsAzimuth. In a run that completes, the final
    ''' measurement leaves CounterPositionsAzimuth one above intTotalPositionsAzimuth, so the frames
    ''' returning afterwards pass none of the checks and add nothing.
    ''' </summary>
    Private Sub StepAzimuthFirstDataSelf()
        ' Position 0 is measured where the vane stands, after a one-second settle and before any
        ' step is sent.
        If CounterPositionsAzimuth = 0 Then
            StartTimeTimer1 = Microsoft.VisualBasic.DateAndTime.Timer
            Check1sec = StartTimeTimer1 + 1
            ' Every wait loop pumps DoEvents, so the form and its Stop button stay responsive
            ' while waiting.
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Not Check1sec > Microsoft.VisualBasic.DateAndTime.Timer()
            intCounterTimesRepeat = 0
            Measure_DLP_ModuleSelf()
            If flagError = 1 Then Exit Sub
            CompareValuesSelf()
            CounterPositionsAzimuth = CounterPositionsAzimuth + 1
            StepAzimuthFirstDataSelf()
        End If
        ' After a stop no further step is sent, also by the frames that the recursion returns to.
        If flagStopProgramm = 1 Then Exit Sub
        If CounterPositionsAzimuth < intTotalPositionsAzimuth Then  'from 0 to <28
            ' Each step writes "1" and "W", waits 0.4 s, then writes "2" and waits again, so one
            ' step takes about 0.8 s.
            SerialPort1.Write("1")
            SerialPort1.Write("W")
            StartTimeTimer2 = Microsoft.VisualBasic.DateAndTime.Timer
            Check400msec = StartTimeTimer2 + 0.4
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Not Check400msec > Microsoft.VisualBasic.DateAndTime.Timer()
            SerialPort1.Write("2")
            StartTimeTimer2 = Microsoft.VisualBasic.DateAndTime.Timer
            Check400msec = StartTimeTimer2 + 0.4
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop Until Not Check400msec > Microsoft.VisualBasic.DateAndTime.Timer()
            If flagStopProgramm = 1 Then Exit Sub
            'displaying number of steps for vane position
            CounterStepAzimuth = CounterStepAzimuth + 1
            sngCounterTotalStepsAzimuth = sngCounterTotalStepsAzimuth + 1
        ElseIf CounterPositionsAzimuth = intTotalPositionsAzimuth Then
            ' At the last position, steps are sent only until intStepLastPosition is reached.
            If CounterStepAzimuth <> intStepLastPosition Then
                SerialPort1.Write("1")
                SerialPort1.Write("W")
                StartTimeTimer2 = Microsoft.VisualBasic.DateAndTime.Timer
                Check400msec = StartTimeTimer2 + 0.4
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Not Check400msec > Microsoft.VisualBasic.DateAndTime.Timer()
                SerialPort1.Write("2")
                StartTimeTimer2 = Microsoft.VisualBasic.DateAndTime.Timer
                Check400msec = StartTimeTimer2 + 0.4
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Not Check400msec > Microsoft.VisualBasic.DateAndTime.Timer()
                If flagStopProgramm = 1 Then Exit Sub
                'displaying number of steps for vane position
                CounterStepAzimuth = CounterStepAzimuth + 1
                sngCounterTotalStepsAzimuth = sngCounterTotalStepsAzimuth + 1
            Else
            End If
        ElseIf CounterPositionsAzimuth > intTotalPositionsAzimuth Then
        End If
        If CounterPositionsAzimuth < intTotalPositionsAzimuth Then
            ' While fewer steps than a position needs have been sent, recurse for the next step.
            If CounterStepAzimuth < intStepsAzimuthPerPosition Then StepAzimuthFirstDataSelf() 'here I realize the real execution of the routine before counter steps azimuth is 28 go back step azimuth first data

            ' Once the position is reached, the code settles for one second, measures and stores,
            ' then resets the step count and moves on to the next position.
            If CounterStepAzimuth = intStepsAzimuthPerPosition Then 'then and only then I make a comparison between the first and second channel, only in
                'positions where I stooped echo theo olous tis 30 vimatwn
                StartTimeTimer1 = Microsoft.VisualBasic.DateAndTime.Timer
                Check1sec = StartTimeTimer1 + 1
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Not Check1sec > Microsoft.VisualBasic.DateAndTime.Timer()
                ' Resetting this lets Measure_DLP_ModuleSelf retry up to five times at this
                ' position.
                intCounterTimesRepeat = 0
                Measure_DLP_ModuleSelf()
                If flagError = 1 Then Exit Sub
                CompareValuesSelf()
                CounterStepAzimuth = 0
                CounterPositionsAzimuth = CounterPositionsAzimuth + 1
                ' Recursion here continues only for whole positions; after the last of them, the
                ' If below starts the shorter last position in this same frame.
                If CounterPositionsAzimuth < intTotalPositionsAzimuth Then StepAzimuthFirstDataSelf() 'if counter positions azimuth is 1 <28 come into this


            End If
        End If
        If CounterPositionsAzimuth = intTotalPositionsAzimuth Then
            If CounterStepAzimuth < intStepLastPosition Then StepAzimuthFirstDataSelf()
            ' When the range divides evenly, intStepLastPosition is 0, so this measurement is
            ' taken with no step after the previous one.
            If CounterStepAzimuth = intStepLastPosition Then  'If I am at the last steps that I can't take 30 here i make the measurements ok
                StartTimeTimer1 = Microsoft.VisualBasic.DateAndTime.Timer
                Check1sec = StartTimeTimer1 + 1
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Not Check1sec > Microsoft.VisualBasic.DateAndTime.Timer()
                intCounterTimesRepeat = 0
                Measure_DLP_ModuleSelf()
                If flagError = 1 Then Exit Sub
                CompareValuesSelf()
                CounterStepAzimuth = 0
                CounterPositionsAzimuth = CounterPositionsAzimuth + 1
                ' CompareValuesSelf has already incremented CounterStorageFirstData, so this is
                ' the number of stored points, for example 15 in the example above.
                intDimensionAzimuth = CounterStorageFirstData 'here it determines the maximum width of the arrrays for Yunique and pososh
            End If
        End If
    End Sub
    ''' <summary>
    ''' Averages twenty two-byte readings of the channel named by ChannelSend and leaves the result
    ''' in MeasuredValue in volts, on a scale of 1023 counts to 5 V. If RadioButton1 or RadioButton2
    ''' is checked, an average that rises more than 10 counts per step above the previous position's
    ''' average is measured again, up to five times.
    ''' </summary>
    Public Sub Measure_DLP_ModuleSelf()
        intBytesToRead = 0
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

        ' Averaging is forced on here, so the branch below always runs.
        chkAverageTimes.CheckState = CheckState.Checked
        blnAverage = True

        If blnAverage = True Then
            y = 0 'don't  forget to make this zero, because  the y counts until the  15  and doesn't fill  the others that were before
            Do
                'key line crash!!!
                intBytesToRead = 0
                aMeasureChannel(0) = 0
                aMeasureChannel(1) = 0
                aMeasureChannel(2) = 0
                aMeasureChannel(3) = 0
                ' Pauses 5 ms before each request.
                StartTimeTimer2 = Microsoft.VisualBasic.DateAndTime.Timer
                Check5msec = StartTimeTimer2 + 0.005
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Not Check5msec > Microsoft.VisualBasic.DateAndTime.Timer()


                SerialPort1.Write(ChannelSend)
                MeasureChannel = ""
                Check1sec = Microsoft.VisualBasic.DateAndTime.Timer + 1
                Do
                    'looking to see how many data I have  in the buffer which I want and how this function ReadByte

                    System.Windows.Forms.Application.DoEvents()
                    ' Each request is answered by two bytes, and this loop waits for them for one
                    ' second at most.
                    intBytesToRead = SerialPort1.BytesToRead
                Loop Until intBytesToRead >= 2 Or Not Check1sec > Microsoft.VisualBasic.DateAndTime.Timer()
                ' No full reply within a second: the module does not answer.
                If intBytesToRead < 2 Then
                    ShowModuleDoesNotAnswer()
                    flagStopProgramm = 1 'The run stops as with the Stop button.
                    Exit Sub
                End If

                aMeasureChannel(3) = 0
                aMeasureChannel(2) = 0
                ' The first byte read goes to index 1 and the second to index 0, so the
                ' little-endian ToInt32 reads them as high byte then low byte: bytes 2 and 0 give
                ' 512. Indexes 2 and 3 stay zero, so the value lies between 0 and 65535.
                aMeasureChannel(1) = SerialPort1.ReadByte
                aMeasureChannel(0) = SerialPort1.ReadByte
                intMeasureChannel = BitConverter.ToInt32(aMeasureChannel, 0)
                intMeasureChannel = Math.Abs(intMeasureChannel)
                dblintMeasuredChannel(y) = intMeasureChannel
                ' 1023 counts map to 5 V, so 512 gives about 2.502 V.
                sngMeasureChannel = 5 * intMeasureChannel / 1023
                MeasureChannel = sngMeasureChannel
                MeasureChannel = MeasureChannel & "V"
                ' ChannelSend is looked for in the number alone, so channel 4's "V" never matches
                ' the unit. When it does not occur, Pos1 is 0 and Mid keeps everything before the "V".
                Pos1 = InStr(CStr(sngMeasureChannel), ChannelSend)
                Pos2 = InStr(MeasureChannel, "V")
                MeasureChannel = Mid(MeasureChannel, Pos1 + 1, Pos2 - Pos1 - 1)
                ' The average below is built from the raw counts in dblintMeasuredChannel, not
                ' from these text-derived voltages.
                dblMeasuredAverage(y) = MeasureChannel
                y = y + 1
            Loop Until y > 19
            ' Adds all twenty raw counts; the sum is divided by 20 below.
            dblMeasuredChannelAverage = dblintMeasuredChannel(19) + dblintMeasuredChannel(18) + dblintMeasuredChannel(17)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(16) + dblintMeasuredChannel(15)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(14) + dblintMeasuredChannel(13)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(12) + dblintMeasuredChannel(11)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(10)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(9)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(8) + dblintMeasuredChannel(7)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(6) + dblintMeasuredChannel(5)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(4) + dblintMeasuredChannel(3)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(2) + dblintMeasuredChannel(1)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage + dblintMeasuredChannel(0)
            dblMeasuredChannelAverage = dblMeasuredChannelAverage / 20
            strMeasuredChannelAverage = dblMeasuredChannelAverage
            intMeasuredChannelAverage = dblMeasuredChannelAverage

            'correction system, because 18 bit overflow!.????
            intMeasuredChannelAverageCompare = intMeasuredChannelAverageLast + 10 * intStepsAzimuthPerPosition
            If intMeasuredChannelAverage > intMeasuredChannelAverageCompare And CounterStorageFirstData > 0 Then
                'crash here  in  doevents
                If RadioButton1.Checked Then
                    intCounterTimesRepeat = intCounterTimesRepeat + 1
                    ' After five retries the latest reading is kept even if it still exceeds the
                    ' threshold.
                    If intCounterTimesRepeat <= 5 Then

                        y = 0
                        ' The retry overwrites the shared intMeasuredChannelAverage, so after it
                        ' returns the lines below keep the latest attempt.
                        ' intMeasuredChannelAverageLast is not updated until then, so every retry
                        ' compares with the same previous position.
                        Measure_DLP_ModuleSelf()
                    Else
                        'stoping
                    End If
                End If
                If RadioButton2.Checked Then
                    intCounterTimesRepeat = intCounterTimesRepeat + 1
                    If intCounterTimesRepeat <= 5 Then

                        y = 0
                        Measure_DLP_ModuleSelf()
                    Else
                        'stopiong
                    End If
                End If
            End If
            ' This becomes the reference for the next position's check.
            intMeasuredChannelAverageLast = intMeasuredChannelAverage
            intCounterTimesRepeat = 0
            dblMeasureChannel = (5 * intMeasuredChannelAverage) / 1023
            MeasuredValue = dblMeasureChannel
        End If
    End Sub
#Region "Excel Open for Vane Measured"
    ''' <summary>
    ''' Stores the current reading at index CounterStorageFirstData both as a voltage and as a
    ''' measured angle (volts times 72, so 5 V is 360 degrees). It pairs that with the vane angle
    ''' derived from the step count and writes both to worksheet 2 and the display, then advances
    ''' the index and the progress bar. The forward and inverse passes fill separate arrays at the
    ''' same index, and the inverse pass adds both measured angles.
    ''' </summary>
    Public Sub CompareValuesSelf()
        If ErrorOutputFlag = 1 Then Exit Sub
        If flagStopProgramm = 1 Then Exit Sub
        ' Excel is started only for the first point of a forward pass; the inverse pass writes
        ' through the oSheet2 left from it, so the forward pass must run first.
        If CounterStorageFirstData = 0 Then
            If flagInverseDirection = 0 Then
                oExcel = CreateObject("Excel.Application")
                oExcel.Visible = True
                ' Path and file name are joined as they are, so SelectedPath must end with a
                ' separator.
                oBook = oExcel.Workbooks.Open(SelectedPath & SelectedFile)
                oSheet1 = oBook.Worksheets(1)
                oSheet2 = oBook.Worksheets(2)
            End If
        End If
        ' Rounds to three decimals: 2.50244 becomes 2.502, and 2.502 times 72 gives 180.144
        ' degrees.
        MeasuredValue = FormatNumber(MeasuredValue, 3, TriState.True)
        If flagInverseDirection = 0 Then
            aGeometricalStylitisVoltageTestSelf(CounterStorageFirstData) = MeasuredValue
            MeasuredValue = MeasuredValue * 72
            aGeometricalStylitisAngleTestSelf(CounterStorageFirstData) = MeasuredValue
        Else
            aGeometricalStylitisVoltageTestSelfInverse(CounterStorageFirstData) = MeasuredValue
            MeasuredValue = MeasuredValue * 72
            aGeometricalStylitisAngleTestSelfInverse(CounterStorageFirstData) = MeasuredValue
        End If
        ' The position counter has not been advanced yet, so it is this point's position index:
        ' with 30 steps per position, index 5 gives 135 degrees. The last position's index
        ' overshoots the actual travel and is capped, so 14 gives 378, which is stored as 360.
        ValueVane = intStepsAzimuthPerPosition * (CounterPositionsAzimuth) * 0.9
        ValueVane = FormatNumber(ValueVane, 3, TriState.True)
        If ValueVane > 360 Then ValueVane = 360
        If flagInverseDirection = 0 Then
            aGeometricalVaneAngleTestSelf(CounterStorageFirstData) = ValueVane
        Else
            aGeometricalVaneAngleTestSelfInverse(CounterStorageFirstData) = ValueVane
        End If
        'working now for output on excel page 2 (Second page)
        n = CounterStorageFirstData + 9
        If flagInverseDirection = 0 Then
            collum1 = "A" & n
            collum2 = "B" & n
        Else
            collum2 = "C" & n
            collum6 = "D" & n
        End If
        If flagInverseDirection = 0 Then
            strOutputGeometricalAngleSelf = aGeometricalVaneAngleTestSelf(CounterStorageFirstData)
            strOutputMeasuredAngleSelf = aGeometricalStylitisAngleTestSelf(CounterStorageFirstData)
            oSheet2.Range(collum1).Value = strOutputGeometricalAngleSelf
            oSheet2.Range(collum2).Value = strOutputMeasuredAngleSelf
            Display("The geometrical angle is " & aGeometricalVaneAngleTestSelf(CounterStorageFirstData) & " degrees.")
            Display("The measured angle is " & aGeometricalStylitisAngleTestSelf(CounterStorageFirstData) & " degrees.")
            Display("--------------------------------------------------------------------------------------------------")
        Else
            ' The forward and inverse measured angles at the same index are summed and written to
            ' column D.
            aAngleTestSelfSumPosition(CounterStorageFirstData) = aGeometricalStylitisAngleTestSelf(CounterStorageFirstData) + aGeometricalStylitisAngleTestSelfInverse(CounterStorageFirstData)
            strOutputGeometricalAngleSelfInverse = aGeometricalStylitisAngleTestSelfInverse(CounterStorageFirstData)
            strOutputAngleSelfSumPosition = aAngleTestSelfSumPosition(CounterStorageFirstData)

            oSheet2.Range(collum2).Value = strOutputGeometricalAngleSelfInverse
            oSheet2.Range(collum6).Value = strOutputAngleSelfSumPosition
            Display("The geometrical angle is " & aGeometricalVaneAngleTestSelf(CounterStorageFirstData) & " degrees.")
            Display("The measured angle is " & aGeometricalStylitisAngleTestSelfInverse(CounterStorageFirstData) & " degrees.")
            Display("--------------------------------------------------------------------------------------------------")
        End If


        CounterStorageFirstData = CounterStorageFirstData + 1
        ' At the last position the counter equals intTotalPositionsAzimuth, which is half the
        ' maximum set in StepAzimuthCalculateSelf.
        ProgressBar1.Value = FirstValueBar + CounterPositionsAzimuth
    End Sub
#End Region
#End Region
End Class
