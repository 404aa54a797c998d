''' <summary>
''' The program's globals, shared by the main window and ChooseStep. Types follow the prefixes:
''' sng Single, int Integer, dbl Double, str String, flag Integer.
''' </summary>
Module Module1

    ' Message boxes, VB6 style.
    Public Msg, Style, Title, Response As Object
    ''' <summary>
    ''' Every name in one declaration list shares its single As clause, so Response6 to Response9,
    ''' like Msg to Response above, are all Object and start as Nothing.
    ''' </summary>
    Public Response6, Response7, Response8, Response9 As Object
    Public MyString As String

    ' Version written into every report.
    Public VeriVaneVersion As String = "2.0.0"

    ' Device check, serial port and run state.
    Public flagFinishCheckDevice, flagCorrectDevice, flagFindPort, flagError, ErrorOutputFlag As Integer
    ''' <summary>
    ''' This is the only device flag given a starting value. The other Integer flags on these lines
    ''' start at 0, so this one reads as set until code clears it.
    ''' </summary>
    Public flagOpenPortCorrectly As Integer = 1
    Public flagStartAlready, flagStartSelfVerification, flagStartSearchDeadBand As Integer
    Public flagStartProgramm, flagStopProgramm, flagOKConfigure, flagOperation As Integer
    Public FlagStartContinueMode, FlagStopContinueMode As Integer
    Public flagInverseDirection, flagSearchDeadBandRightDirection, flagErrorWindVane As Integer
    Public flagFind10Degrees, flagFind350Degrees As Integer
    Public strflagCorrectDevice As String
    ''' <summary>
    ''' The port is held only as its name in a String, not as a port object. SerialPortLast keeps a
    ''' second name alongside it.
    ''' </summary>
    Public SerialPort, SerialPortLast, strReadFirstBuffer As String
    Public indexPort As Integer
    ''' <summary>
    ''' This is Nothing until assigned, so code that restores a culture from it must run after the
    ''' culture has been saved here.
    ''' </summary>
    Public oldCI As System.Globalization.CultureInfo

    ' Timing, in seconds since midnight (DateAndTime.Timer).
    Public StartTimeTimer1, StartTimeTimer2, Check1sec, Check5msec, Check400msec, Check500msec As Double

    ' Loop counters.
    Public i, j, k, n, y As Integer

    ' Entries of the form.
    Public SerialNumberVane, VerificationPlace, OperatorName, Manufacturer, [Type], Offset, Operation As String
    Public strNextVerificationDate, strDeadBandDegrees, strDeadBandPlus, strDeadBandMinus As String
    ''' <summary>
    ''' The next verification date is kept twice, as text and as a number, and nothing in this
    ''' module keeps the two in step.
    ''' </summary>
    Public intNextVerificationDate As Integer
    ''' <summary>
    ''' This is the numeric form of the Offset text entry, held as a Single, so it carries only
    ''' about seven significant digits.
    ''' </summary>
    Public sngOffset As Single
    Public Channel, ChannelSend As String

    ' Report.
    Public oExcel, oBook, oSheet1, oSheet2 As Object
    Public SelectedPath, SelectedFile, SelectedPathSave, SelectedFileCopy As String
    Public RunDate, StartTime, StopTime, ReportNumber, NextCalDate, nowtime, Status, NewStatus As String
    ''' <summary>
    ''' The initializer runs once, when the module is first used, so a session that runs past
    ''' midnight keeps the earlier date.
    ''' </summary>
    Public Today As Date = Date.Today
    ''' <summary>
    ''' All of these are String and start as Nothing, not as empty text.
    ''' </summary>
    Public collum1, collum2, collum3, collum4, collum5, collum6, collum7, collum8, collum15, collum16 As String

    ' ChooseStep.
    Public ChoosingStartPoint, ChoosingStopPoint, ChoosingStepPoint, ChoosingTotalDegrees As Single
    ''' <summary>
    ''' The step count is an Integer while the chosen start, stop, step and total are Single, so any
    ''' fractional count has to be converted when it is stored here.
    ''' </summary>
    Public TotalSteps As Integer
    Public StepDegrees, StartDegrees, StopDegrees As Single
    Public indexStep, indexStart, indexStop As Integer

    ' Sweep.
    Public sngAzimuthStartCal, sngAzimuthStopCal, sngDegreesAzimuthTotal, sngStepsAzimuthTotal As Single
    Public sngDegreesAzimuthPerStep, sngStepDegreesAzimuth, sngStepsAzimuthPerPosition As Single
    Public sngTotalPositionsAzimuth, sngCounterTotalStepsAzimuth As Single
    ''' <summary>
    ''' The full turn in degrees is a Single field rather than a constant, so any code can change
    ''' it.
    ''' </summary>
    Public sngDegress360 As Single = 360
    ''' <summary>
    ''' VB converts a Single to an Integer by rounding to the nearest value with halves going to
    ''' even, so 2.5 stored here becomes 2 and 3.5 becomes 4; nothing is truncated.
    ''' </summary>
    Public intStepsAzimuthPerPosition, intTotalPositionsAzimuth, intTotalStepsTotalPositions As Integer
    Public intStepLastPosition, intDimensionAzimuth, intFlagCallMeasure_DLP_Module As Integer
    Public CounterPositionsAzimuth, CounterStepAzimuth, CounterStorageFirstData, FirstValueBar As Integer
    Public ValueVane As Single

    ' Measurement.
    Public aMeasureChannel(3) As Byte
    ''' <summary>
    ''' An array bound in VB is the highest index, so the aMeasureChannel array above holds four
    ''' bytes, indices 0 to 3.
    ''' </summary>
    Public intBytesToRead, intMeasureChannel, intMeasuredChannelAverage As Integer
    Public intMeasuredChannelAverageCompare, intMeasuredChannelAverageLast, intCounterTimesRepeat As Integer
    Public sngMeasureChannel As Single
    ''' <summary>
    ''' These Double fields sit beside the Single sngMeasureChannel, so a value passed between them
    ''' gains or loses precision.
    ''' </summary>
    Public dblMeasureChannel, dblMeasuredChannelAverage As Double
    ''' <summary>
    ''' Each of these arrays holds 20 Doubles, indices 0 to 19.
    ''' </summary>
    Public dblintMeasuredChannel(19), dblMeasuredAverage(19), dblintMeasuredChannelUncertainty(19) As Double
    Public MeasureChannel, MeasuredValue, strMeasuredChannelAverage As String
    ''' <summary>
    ''' This starts as False until set.
    ''' </summary>
    Public blnAverage As Boolean
    Public Pos1, Pos2, Sparan As Integer

    ' Uncertainty.
    Public Sarith, StanDev, UncertaintyA, UncertaintyB, Resolution, ULogRound, SigmaLogRound As Double
    Public UStepMotors, SigmaStepMotors, UAccuracyVeriVane, SigmaAccuracyVeriVane As Double
    Public ExpandedUncertainty, MaxExpandedUncertainty As Double
    Public strUncertaintyA, strExpandedUncertainty As String

    ' Verification results.
    Public aGeometricalStylitisVoltageTest(405), aGeometricalStylitisAngleTest(405) As Single
    ''' <summary>
    ''' A bound of 405 gives 406 slots, indices 0 to 405, and every result array in the
    ''' verification, self-verification and dead band groups uses it.
    ''' </summary>
    Public aGeometricalVaneAngleTest(405), aUncertaintyATest(405) As Single
    ''' <summary>
    ''' Deviations are stored as Double while the angles they come from are Single.
    ''' </summary>
    Public aDeviationTest(405) As Double
    Public strOutputGeometricalAngle, strOutputMeasuredAngle, strOutputDeviation, strOutputUncertainty As String

    ' Self-verification results.
    Public aGeometricalStylitisVoltageTestSelf(405), aGeometricalStylitisAngleTestSelf(405) As Single
    ''' <summary>
    ''' The Inverse arrays mirror the forward arrays slot for slot, each with the same 406 entries.
    ''' </summary>
    Public aGeometricalStylitisVoltageTestSelfInverse(405), aGeometricalStylitisAngleTestSelfInverse(405) As Single
    Public aGeometricalVaneAngleTestSelf(405), aGeometricalVaneAngleTestSelfInverse(405) As Single
    Public aAngleTestSelfSumPosition(405), aAngleTestSelfDifSumPositionwithAverage(405) As Single
    Public strOutputGeometricalAngleSelf, strOutputMeasuredAngleSelf As String
    Public strOutputGeometricalAngleSelfInverse, strOutputAngleSelfSumPosition As String
    Public sngAverageSelfSumPositions, sngAverageSelfSumPositionsFactor1, sngAverageSelfSumPositionsFactor2 As Single
    Public sngAngleMaxSelfDifSumPositionwithAverage, sngAngleMinSelfDifSumPositionwithAverage As Single
    Public sngAngle3BitAccuracy As Single

    ' Dead band search results.
    Public aGeometricalStylitisVoltageTestSearchDeadBand(405), aGeometricalStylitisAngleTestSearchDeadBand(405) As Single
    Public aGeometricalStylitisVoltageTestSearchDeadBandInverse(405), aGeometricalStylitisAngleTestSearchDeadBandInverse(405) As Single
    Public aGeometricalVaneAngleTestSearchDeadBand(405), aGeometricalVaneAngleTestSearchDeadBandInverse(405) As Single
    ''' <summary>
    ''' As in the verification group, the deviations are Double while the matching uncertainties on
    ''' the next line are Single.
    ''' </summary>
    Public aDeviationRightSearchDeadBand(405), aDeviationInverseSearchDeadBand(405) As Double
    Public aUncertaintyRightSearchDeadBand(405), aUncertaintyInverseSearchDeadBand(405) As Single
    Public aDeadBandValues(405), aDeadBandGeometricalValues(405) As Single
    Public strOutputGeometricalAngleSearchDeadBand, strOutputMeasuredAngleSearchDeadBand As String
    Public strOutputDeviationSearchDeadBand, strOutputUncertaintySearchDeadBand As String
    Public strOutputGeometricalAngleSearchDeadBandInverse, strOutputMeasuredAngleSearchDeadBandInverse As String
    Public strOutputDeviationSearchDeadBandInverse, strOutputUncertaintySearchDeadBandInverse As String
    Public sngDeviationMaxRightSearchDeadBand, sngDeviationMaxInverseSearchDeadBand As Single
    Public sngDeviationMaxRightSearchDeadBandFrom10To350Degrees, sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees As Single
    Public sngDeadBandZeroMinusMaxValue, sngDeadBandZeroMinusMinValue As Single
    Public sngDeadBandZeroPlusMaxValue, sngDeadBandZeroPlusMinValue As Single

    ' Slope and offset fit.
    Public aXi(401), aYi(401), aXiIn2(401), aYiIn2(401), aXiYi(401) As Double
    ''' <summary>
    ''' These fit arrays stop at index 401, four slots short of the 405 bound of the result arrays,
    ''' so a position index copied across must stay within 0 to 401.
    ''' </summary>
    Public aNewAngleMeasuredRightDirection(401), aNewAngleMeasuredRightDirectionDeviation(401) As Double
    ''' <summary>
    ''' Module fields live for the whole process and nothing here zeroes these sums, so each fit
    ''' that accumulates into them has to start them from 0 itself.
    ''' </summary>
    Public SumXi, SumYi, SumXiIn2, SumYiIn2, SumXiYi, AverageXi, AverageYi, FactorA, FactorB As Double
    Public sngMaxDeviationAfterSlopeAndOffset As Single

    ' Dead band limits and maximum deviations.
    Public sngDeadBandZeroPlus, sngDeadBandZeroMinus As Single
    ''' <summary>
    ''' The degree limits are Single while the matching step counts on the next line are Integer.
    ''' </summary>
    Public DeadBandDegrees, DeadBandDegreesPlus, DeadBandDegreesMinus As Single
    Public StepsDeadBand, StepsDeadBandPlus, StepsDeadBandMinus As Integer
    Public StartExamineDeadBand, StopExamineDeadBand As Integer
    Public StartExamineDeadBandPlus, StopExamineDeadBandPlus, StartExamineDeadBandMinus, StopExamineDeadBandMinus As Integer
    Public CounterStorageFirstDataCompare, StartExamineDeadBandCompare, StopExamineDeadBandCompare As Integer
    Public CounterStorageFirstDataComparePlus, StartExamineDeadBandComparePlus, StopExamineDeadBandComparePlus As Integer
    Public CounterStorageFirstDataCompareMinus, StartExamineDeadBandCompareMinus, StopExamineDeadBandCompareMinus As Integer
    Public sngDeviationMax, sngDeviationMaxFrom10To350Degrees As Single
    ''' <summary>
    ''' Both start at 0, which is itself a valid array index, so a 0 here does not by itself show
    ''' that a position was stored.
    ''' </summary>
    Public Index10Degrees, Index350Degrees As Integer

End Module
