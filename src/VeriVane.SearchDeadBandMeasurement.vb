' Drives an azimuth stepper over SerialPort1 one step at a time and takes an averaged 20-sample
' reading at each position, then turns each reading into a combined uncertainty value.
' StepAzimuthFirstDataSearchDeadBand calls itself once per motor step, and calls
' Measure_DLP_ModuleSearchDeadBand and then CompareValuesSearchDeadBand before the first step and
' after the last step of every position. The two methods share form fields rather than parameters:
' position and step counters, flagStopProgramm, flagError, and the measured averages. The run
' starts with a first reading only when CounterPositionsAzimuth is 0 on the first call.
Imports System.IO.Ports

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call sends at most one step, then recurses until the position's step count is reached.
    ''' Example with 3 steps per position, intTotalPositionsAzimuth 2 and intStepLastPosition 2:
    ''' reading at position 0, three steps and a reading at position 1, two steps and a reading at
    ''' position 2. That gives 3 readings for 5 steps, and CounterPositionsAzimuth ends at 3.
    ''' </summary>
    Private Sub StepAzimuthFirstDataSearchDeadBand()
        ' The starting reading is taken only on the outermost call, while no position has been
        ' counted yet.
        If CounterPositionsAzimuth = 0 Then

            'Pause one sec
            StartTimeTimer1 = DateAndTime.Timer
            Check1sec = StartTimeTimer1 + 1
            Do
                Application.DoEvents()
            Loop While DateAndTime.Timer < Check1sec
            intCounterTimesRepeat = 0
            Measure_DLP_ModuleSearchDeadBand()
            If flagError = 1 Then Exit Sub
            CompareValuesSearchDeadBand()

            ' Moving to position 1 before recursing keeps this block from running again in any
            ' deeper call.
            CounterPositionsAzimuth = CounterPositionsAzimuth + 1
            StepAzimuthFirstDataSearchDeadBand()
        End If

        ' After a stop no further step is sent, also by the frames that the recursion returns to.
        If flagStopProgramm = 1 Then Exit Sub
        ' Every position before the last uses intStepsAzimuthPerPosition steps; the last one uses
        ' intStepLastPosition.
        If CounterPositionsAzimuth < intTotalPositionsAzimuth Then
            ' The direction flag picks the first character; a value other than 0 or 1 sends none,
            ' but "W" and "2" are still sent.
            If flagSearchDeadBandRightDirection = 1 Then : SerialPort1.Write("1")
            ElseIf flagSearchDeadBandRightDirection = 0 Then : SerialPort1.Write("Q")
            End If
            SerialPort1.Write("W")

            ' The 0.4 s waits separate "W" from "2" and the next step; DoEvents keeps the form
            ' responsive, so flags can change while waiting.
            StartTimeTimer2 = DateAndTime.Timer
            Check400msec = StartTimeTimer2 + 0.4
            Do
                Application.DoEvents()
            Loop While DateAndTime.Timer < Check400msec

            SerialPort1.Write("2")

            StartTimeTimer2 = DateAndTime.Timer
            Check400msec = StartTimeTimer2 + 0.4
            Do
                Application.DoEvents()
            Loop While DateAndTime.Timer < Check400msec

            ' The counters advance only when no stop was requested, so a stopped run leaves them
            ' at the last completed step.
            If flagStopProgramm = 1 Then Exit Sub
            CounterStepAzimuth = CounterStepAzimuth + 1
            sngCounterTotalStepsAzimuth = sngCounterTotalStepsAzimuth + 1

        ElseIf CounterPositionsAzimuth = intTotalPositionsAzimuth Then

            ' Once the last position has its full step count, nothing more is sent here.
            If CounterStepAzimuth <> intStepLastPosition Then
                If flagSearchDeadBandRightDirection = 1 Then : SerialPort1.Write("1")
                ElseIf flagSearchDeadBandRightDirection = 0 Then : SerialPort1.Write("Q")
                End If
                SerialPort1.Write("W")

                StartTimeTimer2 = DateAndTime.Timer
                Check400msec = StartTimeTimer2 + 0.4
                Do
                    Application.DoEvents()
                Loop While DateAndTime.Timer < Check400msec

                SerialPort1.Write("2")

                StartTimeTimer2 = DateAndTime.Timer
                Check400msec = StartTimeTimer2 + 0.4
                Do
                    Application.DoEvents()
                Loop While DateAndTime.Timer < Check400msec

                If flagStopProgramm = 1 Then Exit Sub
                CounterStepAzimuth = CounterStepAzimuth + 1
                sngCounterTotalStepsAzimuth = sngCounterTotalStepsAzimuth + 1

            ElseIf CounterStepAzimuth = intStepLastPosition Then

            End If

        ElseIf CounterPositionsAzimuth > intTotalPositionsAzimuth Then

        End If


        ' These checks run after any recursion has returned, so they see counters changed by
        ' deeper calls. When the run is complete, CounterPositionsAzimuth is above the total, and
        ' every returning frame falls through both blocks.
        If CounterPositionsAzimuth < intTotalPositionsAzimuth Then

            If CounterStepAzimuth < intStepsAzimuthPerPosition Then
                StepAzimuthFirstDataSearchDeadBand()
            End If

            ' The frame that sent the final step of a position is the one that measures it.
            If CounterStepAzimuth = intStepsAzimuthPerPosition Then
                'Pause one sec
                StartTimeTimer1 = DateAndTime.Timer
                Check1sec = StartTimeTimer1 + 1
                Do
                    Application.DoEvents()
                Loop While DateAndTime.Timer < Check1sec
                intCounterTimesRepeat = 0

                Measure_DLP_ModuleSearchDeadBand()
                If flagError = 1 Then Exit Sub
                CompareValuesSearchDeadBand()

                ' Resetting the step count before moving on lets the next position count its steps
                ' from 0.
                CounterStepAzimuth = 0
                CounterPositionsAzimuth = CounterPositionsAzimuth + 1
                ' When the new position equals the total, no call is made here; the block below
                ' sees CounterStepAzimuth 0, which is below intStepLastPosition, and starts the
                ' last position's steps.
                If CounterPositionsAzimuth < intTotalPositionsAzimuth Then StepAzimuthFirstDataSearchDeadBand()
            End If

        End If

        If CounterPositionsAzimuth = intTotalPositionsAzimuth Then

            If CounterStepAzimuth < intStepLastPosition Then
                StepAzimuthFirstDataSearchDeadBand()
            End If

            ' Measuring the last position moves CounterPositionsAzimuth past the total, which ends
            ' every pending frame.
            If CounterStepAzimuth = intStepLastPosition Then
                'Pause one sec
                StartTimeTimer1 = DateAndTime.Timer
                Check1sec = StartTimeTimer1 + 1
                Do
                    Application.DoEvents()
                Loop While DateAndTime.Timer < Check1sec
                intCounterTimesRepeat = 0

                Measure_DLP_ModuleSearchDeadBand()
                If flagError = 1 Then Exit Sub
                CompareValuesSearchDeadBand()

                CounterStepAzimuth = 0
                CounterPositionsAzimuth = CounterPositionsAzimuth + 1

                ' The number of stored readings is taken as the azimuth dimension only after the
                ' final measurement.
                intDimensionAzimuth = CounterStorageFirstData
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads 20 samples from the module and averages them. It re-measures, up to 5 extra times,
    ''' when the average jumps too far above the previous reading. It then computes UncertaintyA,
    ''' UncertaintyB and ExpandedUncertainty, and keeps the largest expanded value.
    ''' </summary>
    Public Sub Measure_DLP_ModuleSearchDeadBand()

        ' The buffers are cleared before the early exits below, so a skipped measurement leaves
        ' zeros rather than old samples.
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

        ' Averaging is forced on each time, so the single-sample path is never taken here.
        chkAverageTimes.CheckState = CheckState.Checked

        blnAverage = True
        If blnAverage = True Then
            ' Each of the 20 rounds writes ChannelSend and expects two bytes back within one
            ' second.
            For y = 0 To 19
                intBytesToRead = 0
                aMeasureChannel(0) = 0
                aMeasureChannel(1) = 0
                aMeasureChannel(2) = 0
                aMeasureChannel(3) = 0

                StartTimeTimer2 = DateAndTime.Timer
                Check5msec = StartTimeTimer2 + 0.005
                Do
                    Application.DoEvents()
                Loop While DateAndTime.Timer < Check5msec

                SerialPort1.Write(ChannelSend)

                MeasureChannel = ""

                ' The wait ends as soon as 2 bytes are buffered or the second has passed.
                Check1sec = DateAndTime.Timer + 1
                Do
                    Application.DoEvents()
                    intBytesToRead = SerialPort1.BytesToRead
                Loop Until intBytesToRead >= 2 Or DateAndTime.Timer >= Check1sec
                ' No full reply within a second: the module does not answer.
                If intBytesToRead < 2 Then
                    ShowModuleDoesNotAnswer()
                    ' Setting only this flag, without flagError, lets the caller return and the
                    ' stepping routine end at its next stop check.
                    flagStopProgramm = 1 'The run stops as with the Stop button.
                    Exit Sub
                End If

                ' The first byte read goes to index 1 and the second to index 0. With
                ' BitConverter's little-endian order, that is first*256 + second; for example,
                ' bytes 2 and 10 give 522.
                aMeasureChannel(3) = 0
                aMeasureChannel(2) = 0
                aMeasureChannel(1) = SerialPort1.ReadByte()
                aMeasureChannel(0) = SerialPort1.ReadByte()
                intMeasureChannel = BitConverter.ToInt32(aMeasureChannel, 0)
                ' The upper two bytes are zero, so the value is already between 0 and 65535, and
                ' Abs leaves it unchanged.
                intMeasureChannel = Math.Abs(intMeasureChannel)
                dblintMeasuredChannel(y) = intMeasureChannel
                ' The count is scaled to volts on a 0..1023 range, so 522 gives about 2.551 V.
                sngMeasureChannel = (5 * intMeasureChannel) / 1023
                MeasureChannel = sngMeasureChannel
                MeasureChannel = MeasureChannel & "V"
                Pos1 = InStr(CStr(sngMeasureChannel), ChannelSend)
                Pos2 = InStr(MeasureChannel, "V")
                ' ChannelSend is looked for in the number alone, so channel 4's "V" never matches
                ' the unit. When it does not occur, Pos1 is 0 and this returns the number without
                ' the trailing V.
                MeasureChannel = Mid(MeasureChannel, Pos1 + 1, Pos2 - Pos1 - 1)
                ' Each sample's voltage text is stored per round; the average below uses the raw
                ' counts instead.
                dblMeasuredAverage(y) = MeasureChannel
            Next

            ' All 20 raw counts are added up and divided by 20; the rounded result is the value
            ' compared and converted to volts.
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
            intMeasuredChannelAverage = Math.Round(dblMeasuredChannelAverage)

            ' The allowed rise is 10 counts per step. With a previous average of 500 and 3 steps
            ' per position, any average above 530 is treated as suspect.
            intMeasuredChannelAverageCompare = intMeasuredChannelAverageLast + (10 * intStepsAzimuthPerPosition)

            ' The first stored reading is never re-checked, because there is nothing before it to
            ' compare with.
            If intMeasuredChannelAverage > intMeasuredChannelAverageCompare And CounterStorageFirstData > 0 Then
                intCounterTimesRepeat = intCounterTimesRepeat + 1
                If intCounterTimesRepeat <= 5 Then
                    y = 0
                    ' The repeat count goes up before this call and is reset only after it
                    ' returns, so nested retries stop after 5. The previous average is not updated
                    ' until the retries return, so every retry is checked against the same
                    ' threshold.
                    Measure_DLP_ModuleSearchDeadBand()
                Else
                End If
            End If
            ' All of these are form fields, so after a retry this frame stores and uses the last
            ' retry's results.
            intMeasuredChannelAverageLast = intMeasuredChannelAverage
            intCounterTimesRepeat = 0

            ' MeasuredValue holds the accepted average as volts, using the same 5/1023 scale as
            ' the samples.
            dblMeasureChannel = (5 * intMeasuredChannelAverage) / 1023
            MeasuredValue = dblMeasureChannel
        End If

        '*************************************************************

        'Calculating the Uncertainty of type A

        dblintMeasuredChannelUncertainty(19) = dblintMeasuredChannel(19) - dblMeasuredChannelAverage
        ' Each squared deviation of a raw count from the 20-sample mean feeds the sample standard
        ' deviation.
        dblintMeasuredChannelUncertainty(19) = dblintMeasuredChannelUncertainty(19) ^ 2

        dblintMeasuredChannelUncertainty(18) = dblintMeasuredChannel(18) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(18) = dblintMeasuredChannelUncertainty(18) ^ 2

        dblintMeasuredChannelUncertainty(17) = dblintMeasuredChannel(17) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(17) = dblintMeasuredChannelUncertainty(17) ^ 2

        dblintMeasuredChannelUncertainty(16) = dblintMeasuredChannel(16) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(16) = dblintMeasuredChannelUncertainty(16) ^ 2

        dblintMeasuredChannelUncertainty(15) = dblintMeasuredChannel(15) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(15) = dblintMeasuredChannelUncertainty(15) ^ 2

        dblintMeasuredChannelUncertainty(14) = dblintMeasuredChannel(14) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(14) = dblintMeasuredChannelUncertainty(14) ^ 2

        dblintMeasuredChannelUncertainty(13) = dblintMeasuredChannel(13) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(13) = dblintMeasuredChannelUncertainty(13) ^ 2

        dblintMeasuredChannelUncertainty(12) = dblintMeasuredChannel(12) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(12) = dblintMeasuredChannelUncertainty(12) ^ 2

        dblintMeasuredChannelUncertainty(11) = dblintMeasuredChannel(11) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(11) = dblintMeasuredChannelUncertainty(11) ^ 2

        dblintMeasuredChannelUncertainty(10) = dblintMeasuredChannel(10) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(10) = dblintMeasuredChannelUncertainty(10) ^ 2

        dblintMeasuredChannelUncertainty(9) = dblintMeasuredChannel(9) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(9) = dblintMeasuredChannelUncertainty(9) ^ 2

        dblintMeasuredChannelUncertainty(8) = dblintMeasuredChannel(8) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(8) = dblintMeasuredChannelUncertainty(8) ^ 2

        dblintMeasuredChannelUncertainty(7) = dblintMeasuredChannel(7) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(7) = dblintMeasuredChannelUncertainty(7) ^ 2

        dblintMeasuredChannelUncertainty(6) = dblintMeasuredChannel(6) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(6) = dblintMeasuredChannelUncertainty(6) ^ 2

        dblintMeasuredChannelUncertainty(5) = dblintMeasuredChannel(5) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(5) = dblintMeasuredChannelUncertainty(5) ^ 2

        dblintMeasuredChannelUncertainty(4) = dblintMeasuredChannel(4) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(4) = dblintMeasuredChannelUncertainty(4) ^ 2

        dblintMeasuredChannelUncertainty(3) = dblintMeasuredChannel(3) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(3) = dblintMeasuredChannelUncertainty(3) ^ 2

        dblintMeasuredChannelUncertainty(2) = dblintMeasuredChannel(2) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(2) = dblintMeasuredChannelUncertainty(2) ^ 2

        dblintMeasuredChannelUncertainty(1) = dblintMeasuredChannel(1) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(1) = dblintMeasuredChannelUncertainty(1) ^ 2

        dblintMeasuredChannelUncertainty(0) = dblintMeasuredChannel(0) - dblMeasuredChannelAverage
        dblintMeasuredChannelUncertainty(0) = dblintMeasuredChannelUncertainty(0) ^ 2

        Sarith = dblintMeasuredChannelUncertainty(0) + dblintMeasuredChannelUncertainty(1) + dblintMeasuredChannelUncertainty(2)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(3) + dblintMeasuredChannelUncertainty(4)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(5) + dblintMeasuredChannelUncertainty(6)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(7) + dblintMeasuredChannelUncertainty(8)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(9) + dblintMeasuredChannelUncertainty(10)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(11) + dblintMeasuredChannelUncertainty(12)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(13) + dblintMeasuredChannelUncertainty(14)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(15) + dblintMeasuredChannelUncertainty(16)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(17) + dblintMeasuredChannelUncertainty(18)
        Sarith = Sarith + dblintMeasuredChannelUncertainty(19)

        ' Dividing by 19 (n - 1) gives the sample standard deviation of the 20 counts.
        Sparan = 19
        StanDev = Math.Sqrt(Sarith / Sparan)

        'dividir pelo numero de medidas(20)
        UncertaintyA = StanDev / Math.Sqrt(20)

        ' Standard deviation of the mean, scaled by 360/1023 per count. A StanDev of 2 counts
        ' gives 2/sqrt(20) ≈ 0.447, then about 0.157.
        UncertaintyA = (360 * UncertaintyA) / 1023
        strUncertaintyA = UncertaintyA

        'End calculatin of uncertainty of type A

        '****************************************************************************
        'calculating the uncertainty of type B
        Resolution = 360 / 1023
        ' With 360/1023 ≈ 0.35191, half the resolution is ≈ 0.17595, and dividing by sqrt(3) gives
        ' ≈ 0.10159.
        ULogRound = Resolution / 2
        'Transformta em Variancia em Veriancia Amostral
        SigmaLogRound = ULogRound / Math.Sqrt(3)

        'Transform [1,25] in [5] in order to be on the same unit 
        UStepMotors = 0.225
        ' 0.225 divided by sqrt(3) gives ≈ 0.12990. The accuracy term, 3 × 0.35191 / sqrt(3),
        ' gives ≈ 0.60952.
        SigmaStepMotors = UStepMotors / Math.Sqrt(3)

        'Transformta em Variancia em Veriancia Amostral
        UAccuracyVeriVane = 3 * (360 / 1023)
        SigmaAccuracyVeriVane = UAccuracyVeriVane / Math.Sqrt(3)

        ' Root sum of squares of the three terms: sqrt(0.010320 + 0.016875 + 0.371515) ≈ 0.63144.
        ' This value does not depend on the samples.
        UncertaintyB = Math.Sqrt((SigmaLogRound ^ 2) + (SigmaStepMotors ^ 2) + (SigmaAccuracyVeriVane ^ 2))

        'Finishing the calculation of uncertainty of type B
        '****************************************************

        ExpandedUncertainty = 2 * Math.Sqrt((UncertaintyA ^ 2) + (UncertaintyB ^ 2))
        ' Expanded uncertainty uses a factor of 2. With UncertaintyA 0.157, 2 × sqrt(0.02465 +
        ' 0.39871) ≈ 1.3013. FormatNumber then rounds it to 6 decimals as text.
        ExpandedUncertainty = FormatNumber(ExpandedUncertainty, 6, TriState.True)
        strExpandedUncertainty = ExpandedUncertainty

        'Using the maximum value as one of the placard numbers
        If ValueVane >= 10 And ValueVane <= 350 Then
            ' The running maximum is updated only while ValueVane is between 10 and 350 inclusive;
            ' readings outside that range never raise it.
            If MaxExpandedUncertainty < ExpandedUncertainty Then MaxExpandedUncertainty = ExpandedUncertainty
        End If

    End Sub

End Class
