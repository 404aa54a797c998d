' Runs a vane verification scan and reports it to an Excel workbook. StepAzimuthCalculate turns
' the chosen range and step into motor steps and a position count. StepAzimuthFirstData then moves
' the motor position by position, and at each position calls Measure_DLP_Module and then
' CompareValues. Measure_DLP_Module averages 20 serial readings into MeasuredValue and an expanded
' uncertainty. CompareValues turns that reading into an angle, sets it against the commanded
' angle, and writes one row. FillGeneralData fills the summary sheet last, using oSheet1 and
' oSheet2, which the first CompareValues call opened. These methods share form-level fields, and
' flagStopProgramm and ErrorOutputFlag end any of them early.
#Const Debug2 = 1
Imports System.IO.Ports
Imports System.Threading
Partial Public Class VeriVane
   Inherits System.Windows.Forms.Form

#Region "Compare Values "

   ''' <summary>
   ''' Works out the first and last reading indices to examine around the dead band. A symmetric
   ''' band takes one value; an asymmetric band takes separate plus and minus values. Indices run
   ''' over the readings of a full turn.
   ''' </summary>
   Public Sub FindLimitsDeadBandCompare()
       If RadioButton1.Checked = True Then
           strDeadBandDegrees = cboDeadBand.Text
           DeadBandDegrees = CSng(strDeadBandDegrees)
           ' Converts the dead band into 0.9-degree motor steps; a 4.5-degree band gives 5.
           StepsDeadBand = CSng(DeadBandDegrees / 0.9)
           ' Readings over a full turn with both 0 and 360 included: a 0.9-degree step gives 360 /
           ' 0.9 + 1 = 401.
           CounterStorageFirstDataCompare = 360 / sngStepDegreesAzimuth + 1
           ' Bands under one motor step examine from index 1 to count − 3. Otherwise, with a
           ' 0.9-degree step and a 4.5-degree band, the range is 5 to 401 − 5 − 2 = 394.
           If DeadBandDegrees < 0.9 Then
               StartExamineDeadBandCompare = 1
               StopExamineDeadBandCompare = CounterStorageFirstDataCompare - 3
           Else
               StartExamineDeadBandCompare = StepsDeadBand
               StopExamineDeadBandCompare = CounterStorageFirstDataCompare - StepsDeadBand - 2
           End If
       End If
       ' The plus and minus sides follow the same rule independently, so a 0.5-degree plus side
       ' gives 1 to count − 3, while a 2.7-degree minus side starts at 3.
       If RadioButton2.Checked = True Then
           strDeadBandPlus = txtDeadBandPlus.Text
           strDeadBandMinus = txtDeadBandMinus.Text
           DeadBandDegreesPlus = CSng(strDeadBandPlus)
           StepsDeadBandPlus = CSng(DeadBandDegreesPlus / 0.9)
           CounterStorageFirstDataComparePlus = 360 / sngStepDegreesAzimuth + 1
           If DeadBandDegreesPlus < 0.9 Then
               StartExamineDeadBandComparePlus = 1
               StopExamineDeadBandComparePlus = CounterStorageFirstDataComparePlus - 3
           Else
               StartExamineDeadBandComparePlus = StepsDeadBandPlus
               StopExamineDeadBandComparePlus = CounterStorageFirstDataComparePlus - StepsDeadBandPlus - 2
           End If
           DeadBandDegreesMinus = CSng(strDeadBandMinus)
           StepsDeadBandMinus = CSng(DeadBandDegreesMinus / 0.9)
           CounterStorageFirstDataCompareMinus = 360 / sngStepDegreesAzimuth + 1
           If DeadBandDegreesMinus < 0.9 Then
               StartExamineDeadBandCompareMinus = 1
               StopExamineDeadBandCompareMinus = CounterStorageFirstDataCompareMinus - 3
           Else
               StartExamineDeadBandCompareMinus = StepsDeadBandMinus
               StopExamineDeadBandCompareMinus = CounterStorageFirstDataCompareMinus - StepsDeadBandMinus - 2
           End If
       End If
   End Sub
#End Region

#Region "Measure Module DLP"
 ''' <summary>
 ''' Tells the operator that a reading got no full reply within a second; the four measuring
 ''' routines then end the reading.
 ''' </summary>
 Private Sub ShowModuleDoesNotAnswer()
       Msg = "The module does not answer!"
       Style = vbCritical
       Title = "ERROR!"
       Response = MsgBox(Msg, Style, Title)
 End Sub

 ''' <summary>
 ''' Takes 20 readings from the module and averages their raw counts. It repeats the whole reading
 ''' when the mean jumps too far and leaves the mean in volts in MeasuredValue. Its expanded
 ''' uncertainty goes to strExpandedUncertainty, which CompareValues reads next.
 ''' </summary>
 Public Sub Measure_DLP_Module()
       If ErrorOutputFlag = 1 Then Exit Sub
       If flagStopProgramm = 1 Then Exit Sub
       ' Each call starts from zeroed buffers, so readings that a failed reply leaves unread stay
       ' 0 rather than keeping values from the previous position.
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
       ' Averaging is switched on each time, so the block below always runs.
       chkAverageTimes.CheckState = CheckState.Checked
       blnAverage = True
       If blnAverage = True Then
           For y = 0 To 19
               intBytesToRead = 0
               aMeasureChannel(0) = 0
               aMeasureChannel(1) = 0
               aMeasureChannel(2) = 0
               aMeasureChannel(3) = 0
               ' A 5 ms pause before each request, with DoEvents keeping the form responsive;
               ' DateAndTime.Timer counts seconds since midnight.
               StartTimeTimer2 = DateAndTime.Timer
               Check5msec = StartTimeTimer2 + 0.005
               Do
                   System.Windows.Forms.Application.DoEvents()
               Loop Until Check5msec <= DateAndTime.Timer
               ' Each request returns two bytes, and the loop below waits until both have
               ' arrived, for one second at most.
               SerialPort1.Write(ChannelSend)
               MeasureChannel = ""
               Check1sec = DateAndTime.Timer + 1
               Do
                   System.Windows.Forms.Application.DoEvents()
                   intBytesToRead = SerialPort1.BytesToRead
               Loop Until intBytesToRead >= 2 Or Check1sec <= DateAndTime.Timer
               ' No full reply within a second: the module does not answer.
               If intBytesToRead < 2 Then
                   ShowModuleDoesNotAnswer()
                   flagStopProgramm = 1 'The run stops as with the Stop button.
                   Exit Sub
               End If
               ' The first byte read goes to index 1 and the second to index 0, with the top two
               ' bytes zero. On a little-endian machine, ToInt32 then gives first × 256 + second,
               ' so bytes 2 and 0 give 512.
               aMeasureChannel(3) = 0
               aMeasureChannel(2) = 0
               aMeasureChannel(1) = CByte(SerialPort1.ReadByte)
               aMeasureChannel(0) = CByte(SerialPort1.ReadByte)
               intMeasureChannel = BitConverter.ToInt32(aMeasureChannel, 0)
               intMeasureChannel = Math.Abs(intMeasureChannel)
               dblintMeasuredChannel(y) = intMeasureChannel
               ' 5 V across a full scale of 1023 counts: 512 counts give about 2.5024 V.
               sngMeasureChannel = CSng(5 * intMeasureChannel / 1023)
               MeasureChannel = CStr(sngMeasureChannel)
               MeasureChannel = MeasureChannel & "V"
               Pos1 = InStr(CStr(sngMeasureChannel), ChannelSend)
               Pos2 = InStr(MeasureChannel, "V")
               ' ChannelSend is looked for in the number alone, so channel 4's "V" never matches
               ' the unit. When it does not occur, Pos1 is 0 and Mid keeps everything before the "V".
               MeasureChannel = Mid(MeasureChannel, Pos1 + 1, Pos2 - Pos1 - 1)
               dblMeasuredAverage(y) = CDbl(MeasureChannel)
           Next
           ' The mean is of the 20 raw counts, not of the volts parsed into dblMeasuredAverage.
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
           strMeasuredChannelAverage = CStr(dblMeasuredChannelAverage)
           intMeasuredChannelAverage = CInt(dblMeasuredChannelAverage)
           ' A reading is repeated when its mean exceeds the previous position's mean by more than
           ' 10 counts per motor step moved. With 10 steps per position and a last mean of 500,
           ' anything above 600 repeats. The first stored reading has no reference and is never
           ' repeated.
           intMeasuredChannelAverageCompare = intMeasuredChannelAverageLast + 10 * intStepsAzimuthPerPosition
           If intMeasuredChannelAverage > intMeasuredChannelAverageCompare And CounterStorageFirstData > 0 Then
               If RadioButton1.Checked = True Then
                   ' The repeat is a recursive call, and intCounterTimesRepeat counts the nesting,
                   ' so at most five extra readings follow. Each level still runs the rest of this
                   ' method, recomputing the uncertainty and, when flagOperation is not 1, sending
                   ' "6" again.
                   intCounterTimesRepeat = intCounterTimesRepeat + 1
                   If intCounterTimesRepeat <= 5 Then
                       y = 0
                       Measure_DLP_Module()
                   Else
                   End If
               End If
               If RadioButton2.Checked = True Then
                   intCounterTimesRepeat = intCounterTimesRepeat + 1
                   If intCounterTimesRepeat <= 5 Then
                       y = 0
                       Measure_DLP_Module()
                   Else
                   End If
               End If
           End If
           ' The repeat count is cleared for the next position, and this mean becomes the
           ' reference for the next jump test.
           intCounterTimesRepeat = 0
           intMeasuredChannelAverageLast = intMeasuredChannelAverage
           ' Volts from the rounded integer mean: 512 gives about 2.5024 V.
           dblMeasureChannel = (5 * intMeasuredChannelAverage / 1023)
           MeasuredValue = CStr(dblMeasureChannel)
       End If
       ' Type A part: the squared deviation of each raw count from the mean, summed below.
       dblintMeasuredChannelUncertainty(19) = dblintMeasuredChannel(19) - dblMeasuredChannelAverage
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
       ' Dividing by 19 (n − 1) gives the sample standard deviation. Dividing by √20 gives that of
       ' the mean, and 360/1023 turns counts into degrees. A spread of 2 counts gives 2 / 4.472 ×
       ' 0.3519 ≈ 0.157 degrees.
       Sparan = 19
       StanDev = Math.Sqrt(Sarith / Sparan)
       UncertaintyA = (StanDev / Math.Sqrt(20))
       UncertaintyA = (360 * UncertaintyA) / 1023
       strUncertaintyA = CStr(UncertaintyA)
       ' Each type B part is a half-width divided by √3, as for a rectangular distribution. The
       ' three half-widths are half the 360/1023-degree resolution, a quarter of the 0.9-degree
       ' step, and 1080/1023 degrees.
       Resolution = (360 / 1023)
       ULogRound = (Resolution / 2)
       SigmaLogRound = (ULogRound / Math.Sqrt(3))
       UStepMotors = (0.9 / 2 / 2)
       SigmaStepMotors = (UStepMotors / Math.Sqrt(3))
       UAccuracyVeriVane = 1080 / 1023
       SigmaAccuracyVeriVane = (UAccuracyVeriVane / Math.Sqrt(3))
       UncertaintyB = (Math.Sqrt((SigmaLogRound ^ 2) + (SigmaStepMotors ^ 2) + (SigmaAccuracyVeriVane ^ 2)))
       ' A coverage factor of 2 is applied to the root-sum-square of A and B. B alone is about
       ' 0.6314 degrees, so a reading with no spread still gives about 1.2629 degrees.
       ExpandedUncertainty = 2 * Math.Sqrt((UncertaintyA ^ 2) + (UncertaintyB ^ 2))
       ' FormatNumber returns text rounded to six decimals, which is stored back and then copied
       ' to strExpandedUncertainty.
       ExpandedUncertainty = FormatNumber(ExpandedUncertainty, 6, TriState.True)
       strExpandedUncertainty = CStr(ExpandedUncertainty)
       ' Only angles from 10 to 350 degrees count toward the maximum. ValueVane is set in
       ' CompareValues, which runs after this method, so here it still holds the preceding stored
       ' position's angle.
       If ValueVane >= 10 And ValueVane <= 350 Then
           If MaxExpandedUncertainty < ExpandedUncertainty Then
               MaxExpandedUncertainty = ExpandedUncertainty
           End If
       End If
       ' When flagOperation is 1 nothing more is sent; otherwise "6" goes to the module after the
       ' reading.
       If flagOperation = 1 Then
       Else
           SerialPort1.Write("6")
       End If
   End Sub

#End Region

#Region "Compare Values"
   ''' <summary>
   ''' Turns the latest MeasuredValue into an angle and compares it with the commanded angle. It
   ''' writes one row to the second worksheet and advances CounterStorageFirstData. It must follow
   ''' Measure_DLP_Module, whose MeasuredValue and strExpandedUncertainty it reads.
   ''' </summary>
   Public Sub CompareValues()
       If ErrorOutputFlag = 1 Then Exit Sub
       If flagStopProgramm = 1 Then Exit Sub
       ' Excel is started through late-bound COM only for the first stored reading. The workbook
       ' and both sheets then stay open for later rows and for FillGeneralData.
       If CounterStorageFirstData = 0 Then
           oExcel = CreateObject("Excel.Application")
           oExcel.Visible = True
           oBook = oExcel.Workbooks.Open(SelectedPath & SelectedFile)
           oSheet1 = oBook.Worksheets(1)
           oSheet2 = oBook.Worksheets(2)
       End If
       ' Rounded to three decimals first, so the voltage and angle arrays both hold the rounded
       ' value.
       MeasuredValue = FormatNumber(MeasuredValue, 3, TriState.True)
       aGeometricalStylitisVoltageTest(CounterStorageFirstData) = CSng(MeasuredValue)
       ' 72 degrees per volt maps 0–5 V onto 0–360 degrees: 2.502 V gives 180.144 degrees.
       MeasuredValue = CStr(CDbl(MeasuredValue) * 72)
       aGeometricalStylitisAngleTest(CounterStorageFirstData) = CSng(MeasuredValue)
       ' The commanded angle comes from steps taken: 10 steps per position at position 5 give 10 ×
       ' 5 × 0.9 = 45 degrees.
       ValueVane = intStepsAzimuthPerPosition * CounterPositionsAzimuth * 0.9
       ValueVane = CSng(FormatNumber(ValueVane, 3, TriState.True))
       ' With a 7-degree choice (7 steps over 58 positions, see StepAzimuthCalculate), the last
       ' position computes as 7 × 58 × 0.9 = 365.4 and is held at 360.
       If ValueVane > 360 Then ValueVane = 360
       If ValueVane < 0 Then ValueVane = 0
       aGeometricalVaneAngleTest(CounterStorageFirstData) = ValueVane
       ' Data rows start at row 9, under the headers FillGeneralData writes in row 8. Column D is
       ' left alone here; FillGeneralData puts the maximum deviation in D9.
       n = CounterStorageFirstData + 9
       collum1 = "A" & n
       collum2 = "B" & n
       collum3 = "C" & n
       collum4 = "D" & n
       collum5 = "E" & n
       ' Deviation is commanded minus measured, with both Singles passed through their text form
       ' before CDbl: 45 − 44.856 gives 0.144.
       aDeviationTest(CounterStorageFirstData) = CDbl(CStr(aGeometricalVaneAngleTest(CounterStorageFirstData))) - CDbl(CStr(aGeometricalStylitisAngleTest(CounterStorageFirstData)))
       aUncertaintyATest(CounterStorageFirstData) = CSng(strExpandedUncertainty)
       strOutputGeometricalAngle = CDec(aGeometricalVaneAngleTest(CounterStorageFirstData))
       strOutputMeasuredAngle = CDec(aGeometricalStylitisAngleTest(CounterStorageFirstData))
       strOutputDeviation = CDec(aDeviationTest(CounterStorageFirstData))
       strOutputUncertainty = CDec(aUncertaintyATest(CounterStorageFirstData))
       With oSheet2
           .Range(collum1).Value = strOutputGeometricalAngle
           .Range(collum2).Value = strOutputMeasuredAngle
           .Range(collum3).Value = strOutputDeviation
           .Range(collum5).Value = strOutputUncertainty
       End With
       Display("The geometrical angle is " & aGeometricalVaneAngleTest(CounterStorageFirstData) & " degrees.")
       Display("The measured angle is " & aGeometricalStylitisAngleTest(CounterStorageFirstData) & " degrees.")
       Display("The deviation is " & aDeviationTest(CounterStorageFirstData) & " degrees.")
       Display("The uncertainty is " & aUncertaintyATest(CounterStorageFirstData) & " degrees.")
       Display("--------------------------------------------------------------------------------------------------")
       ' The counter is advanced only after the row is written, so it equals the number of rows
       ' stored. The progress bar's Maximum is the position count from StepAzimuthCalculate.
       CounterStorageFirstData = CounterStorageFirstData + 1
       ProgressBar1.Value = CounterPositionsAzimuth
   End Sub

#End Region

#Region "Verification"
   ''' <summary>
   ''' Turns the start, stop and step chosen in ChooseStep into motor steps at 400 steps per turn,
   ''' 0.9 degrees each, as StepAzimuthCalculateSelf does. Verification makes one scan, so the bar
   ''' holds one scan of the positions.
   ''' </summary>
   Private Sub StepAzimuthCalculate()
       sngAzimuthStartCal = ChoosingStartPoint
       sngAzimuthStopCal = ChoosingStopPoint
       sngDegreesAzimuthTotal = Math.Abs(sngAzimuthStopCal - sngAzimuthStartCal)
       ' 400 motor steps make a full turn: a 0-to-360 range gives 400 steps.
       sngStepsAzimuthTotal = 400 * sngDegreesAzimuthTotal / 360
       sngDegreesAzimuthPerStep = 0.9
       sngStepDegreesAzimuth = ChoosingStepPoint
       sngStepsAzimuthPerPosition = sngStepDegreesAzimuth / sngDegreesAzimuthPerStep
       ' Int truncates, so a step that is not a multiple of 0.9 shrinks: 7 degrees gives 7.78,
       ' hence 7 steps, really 6.3 degrees.
       intStepsAzimuthPerPosition = Int(sngStepsAzimuthPerPosition)
       ' For the 7-degree example over 360 degrees: 400 / 7 = 57.14, and 57 whole positions cover
       ' 399 steps, leaving intStepLastPosition = 1. A 9-degree step splits exactly into 40
       ' positions of 10 steps, with 0 left.
       sngTotalPositionsAzimuth = sngStepsAzimuthTotal / intStepsAzimuthPerPosition
       intTotalPositionsAzimuth = Int(sngTotalPositionsAzimuth)
       intTotalStepsTotalPositions = intStepsAzimuthPerPosition * intTotalPositionsAzimuth
       intStepLastPosition = sngStepsAzimuthTotal - intTotalStepsTotalPositions
       ' One extra position for the short last move; position 0 is measured before any step.
       intTotalPositionsAzimuth = intTotalPositionsAzimuth + 1
       ProgressBar1.Maximum = intTotalPositionsAzimuth
   End Sub

   ''' <summary>
   ''' Measures position 0, then turns intStepsAzimuthPerPosition steps before each further
   ''' position and intStepLastPosition steps before the last, as StepAzimuthFirstDataSelf does.
   ''' After each measurement intFlagCallMeasure_DLP_Module is raised, so SetPowerUp powers the
   ''' motor again before the next step.
   ''' </summary>
   Private Sub StepAzimuthFirstData()
       Do
           If CounterPositionsAzimuth > 0 Then
               ' Positions below intTotalPositionsAzimuth move the full step count and the last
               ' moves the remainder. In the 7-degree example, positions 1 to 57 move 7 steps each
               ' and position 58 moves one, 400 in all.
               Do While CounterStepAzimuth < If(CounterPositionsAzimuth < intTotalPositionsAzimuth, intStepsAzimuthPerPosition, intStepLastPosition)
                   SetPowerUp()
                   TurnOneStep("1")
                   ' A stop while turning leaves the remaining steps and readings undone.
                   If flagStopProgramm = 1 Then Exit Sub
                   CounterStepAzimuth = CounterStepAzimuth + 1
                   sngCounterTotalStepsAzimuth = sngCounterTotalStepsAzimuth + 1
               Loop
           End If
           ' The reading is taken at least 1 s after the last motion.
           StartTimeTimer1 = DateAndTime.Timer
           Check1sec = StartTimeTimer1 + 1
           Do
               System.Windows.Forms.Application.DoEvents()
           Loop Until Check1sec <= DateAndTime.Timer
           ' The repeat limit in Measure_DLP_Module counts from zero at each position.
           intCounterTimesRepeat = 0
           Measure_DLP_Module()
           ' After a stop no further step is sent.
           If flagError = 1 Or flagStopProgramm = 1 Then Exit Sub
           intFlagCallMeasure_DLP_Module = 1
           CompareValues()
           CounterStepAzimuth = 0
           CounterPositionsAzimuth = CounterPositionsAzimuth + 1
       Loop Until CounterPositionsAzimuth > intTotalPositionsAzimuth
       ' The number of rows CompareValues stored in this scan.
       intDimensionAzimuth = CounterStorageFirstData
   End Sub

   ''' <summary>
   ''' Writes the verification report into oSheet1 and oSheet2. The item passes when the largest
   ''' deviation outside the dead band is within sngOffset, the MaxDeviation entered.
   ''' </summary>
   Sub FillGeneralData()
       If ErrorOutputFlag = 1 Then Exit Sub
       ' The status test and the cells below use sngDeviationMax and
       ' sngDeviationMaxFrom10To350Degrees as these three calls leave them. Only the size counts:
       ' with sngOffset 1.0, both −0.8 and 0.8 pass, −1.2 fails, and exactly 1.0 passes.
       FindLimitsDeadBand()
       FindMaxDeviations()
       FindMaxDeviationsFrom10To350Degrees()
       If Math.Abs(sngDeviationMax) <= sngOffset Then
           Status = "PASS"
       Else
           Status = "FAIL"
       End If
       ' Labels go in column A and values beside them in column B, rows 8 to 37. The italic loop
       ' below covers the same rows.
       oSheet1.Range("A8").Value = "Report Name:"
       oSheet1.Range("A9").Value = "Report Description:"
       oSheet1.Range("A10").Value = "Verification Place:"
       oSheet1.Range("A12").Value = "Verification Date:"
       oSheet1.Range("A13").Value = "Time Start:"
       oSheet1.Range("A14").Value = "Time Stop:"
       oSheet1.Range("A15").Value = "Report Number:"
       oSheet1.Range("A17").Value = "Manufacturer:"
       oSheet1.Range("A18").Value = "Type:"
       oSheet1.Range("A19").Value = "Description:"
       oSheet1.Range("A21").Value = "Item Serial Number:"
       oSheet1.Range("A22").Value = "Operator:"
       oSheet1.Range("A23").Value = "Operation:"
       oSheet1.Range("A24").Value = "Max Deviation Accepted:"
       oSheet1.Range("A25").Value = "Dead Band:"
       oSheet1.Range("A27").Value = "Max Deviation:"
       oSheet1.Range("A28").Value = "Item Status:"
       oSheet1.Range("A29").Value = "Max Deviation (10-350 Deg):"
       oSheet1.Range("A34").Value = "Max Uncertainty (10-350 Deg):"
       oSheet1.Range("A35").Value = "Next Verification Date:"
       oSheet1.Range("A37").Value = "VeriVane version:"
       oSheet1.Range("B8").Value = "CalForm Vane Standar"
       oSheet1.Range("B9").Value = "Typical Verification Test"
       oSheet1.Range("B10").Value = VerificationPlace
       oSheet1.Range("B12").Value = RunDate
       oSheet1.Range("B13").Value = StartTime
       oSheet1.Range("B14").Value = StopTime
       oSheet1.Range("B15").Value = ReportNumber
       oSheet1.Range("B17").Value = Manufacturer
       oSheet1.Range("B18").Value = [Type]
       oSheet1.Range("B19").Value = "Ανεμοδείκτης"
       oSheet1.Range("B21").Value = SerialNumberVane
       oSheet1.Range("B22").Value = OperatorName
       oSheet1.Range("B23").Value = Operation
       oSheet1.Range("B24").Value = sngOffset
       ' A symmetric band writes one value. An asymmetric band writes its lower and upper limits
       ' in B25 and B26.
       If RadioButton1.Checked = True Then
           oSheet1.Range("B25").Value = strDeadBandDegrees
       End If
       If RadioButton2.Checked = True Then
           oSheet1.Range("B25").Value = "From " & strDeadBandMinus
           oSheet1.Range("B26").Value = "To " & strDeadBandPlus
       End If
       oSheet1.Range("B27").Value = sngDeviationMax
       oSheet1.Range("B28").Value = Status
       ' Status is bold in colour index 3, red in Excel's default palette, for PASS and FAIL
       ' alike.
       oSheet1.Range("B28").Font.Bold = True
       oSheet1.Range("B28").Font.ColorIndex = 3
       oSheet1.Range("B29").Value = sngDeviationMaxFrom10To350Degrees
       oSheet1.Range("B34").Value = MaxExpandedUncertainty
       oSheet1.Range("B35").Value = NextCalDate
       oSheet1.Range("B37").Value = VeriVaneVersion
       ' Formats every label row from 8 to 37, blank ones included.
       For n = 8 To 37
           oSheet1.Range("A" & n).Font.Italic = True
           oSheet1.Range("A" & n).Font.Size = 10
       Next
       ' Headers over the columns CompareValues fills, and the two maxima beside them.
       oSheet2.Range("A5").Value = "All measurements in Degrees"
       oSheet2.Range("A8").Value = "Geometrical Value "
       oSheet2.Range("B8").Value = "VaneValue "
       oSheet2.Range("C8").Value = "Deviation "
       oSheet2.Range("D8").Value = "Max Deviation "
       oSheet2.Range("E8").Value = "Uncertainty "
       oSheet2.Range("F8").Value = "Max Deviation From10To350 Degrees "
       ' Only the first data row holds the maxima, beside the values CompareValues wrote in A9 to
       ' C9 and E9.
       oSheet2.Range("D9").Value = sngDeviationMax
       oSheet2.Range("F9").Value = sngDeviationMaxFrom10To350Degrees
       For Each header As String In {"A5", "A8", "B8", "C8", "D8", "E8", "F8"}
           oSheet2.Range(header).Font.Bold = True
           oSheet2.Range(header).Font.Size = 10
       Next
   End Sub
#End Region

End Class
