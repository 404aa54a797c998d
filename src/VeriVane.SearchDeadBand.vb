' Runs the dead-band search verification of a wind vane from a form button. After gate checks and
' input validation it opens the serial port, clears the result arrays, stores the entered data for
' the next run, and then drives two full 0 to 360 degree azimuth passes: first with the
' right-direction flag set to 1, then with it set to 0. Before each pass the shared azimuth
' counters are reset, StepAzimuthCalculateSearchDeadBand turns the chosen range and step into
' motor steps and positions, and StepAzimuthFirstDataSearchDeadBand carries out the pass. Whether
' both passes finish or a stop flag ends them early, the general data are filled in, the workbook
' is saved under a name built from serial number, date and time, and the run flags are cleared so
' another start is possible. All state is shared through class-level fields, so the order of
' assignments before each pass matters.
#Region "Option Statements"

Option Strict Off
Option Explicit On

#End Region

#Region "Imports Statements"

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Ports
Imports System.Math
Imports System.Timers
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

#End Region

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

#Region "Search Dead Band"
    ''' <summary>
    ''' Handles the start button. Nested checks refuse to start unless the device check has
    ''' finished, found the right device, reports no motion error, and no run is already marked as
    ''' started. Each refusal shows a message and leaves without touching the run state, except the
    ''' wrong-device case, which ends the application.
    ''' </summary>
    Private Sub cmdSearchDeadBand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearchDeadBand.Click
        ' Reset at each click, before any gate check, so no value from an earlier run is carried
        ' over.
        MaxExpandedUncertainty = 0
        If flagFinishCheckDevice = 1 Then
#Region "Device is correct!Now start Search_Dead_Band"
            If flagCorrectDevice = 1 Then
#Region "Stop After Error (VeriVane in Motion)!"
                ' A motion error stops the click silently, with no message shown.
                If ErrorOutputFlag = 1 Then  'VeriVane in Motion
                    Exit Sub
                Else
                End If
#End Region
                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            ' Set before any validation; every validation failure below puts it
                            ' back to 0 so the button can be pressed again.
                            flagStartSearchDeadBand = 1 'Flag is one if the process has started!
                            flagError = 0 'Stop if Error is equal to 1

                            ' Locked for the run and enabled again at the two exits that follow
                            ' the passes.
                            RadioButton1.Enabled = False
                            RadioButton2.Enabled = False

                            'Defines Full Range of Search-Dead-Band Azimuth Top,Bottom,Left To Right
                            ChoosingStartPoint = 0
                            ChoosingStopPoint = 360
                            ChoosingStepPoint = 0.9
                            ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
                            ' 360 / 0.9 = 400 positions for the full circle. The same range is set
                            ' again before each pass below.
                            TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint
                            flagOKConfigure = 1
#Region "Takes General Data from Interface"
                            ' flagOKConfigure was set to 1 just above, so this block runs on every
                            ' accepted click; each validation failure sets it back to 0.
                            If flagOKConfigure = 1 Then
                                SerialNumberVane = txtSerialNumber.Text
                                VerificationPlace = cboVerificationPlace.Text
                                OperatorName = cboOperatorName.Text
                                Manufacturer = cboManufacturer.Text
                                Type = txtType.Text
                                ' Kept as text so SaveSetting can store it unchanged; it is
                                ' converted to sngOffset only after the numeric check.
                                Offset = txtOffset.Text
                                Operation = cboOperation.Text
                                strNextVerificationDate = cboNextVerificationDate.Text

#Region "Connects to Serial Port"
                                ' The port is opened only while flagOpenPortCorrectly is 1.
                                ' Clearing it right after the open means later clicks reuse the
                                ' port that is already open instead of opening it again.
                                If flagOpenPortCorrectly = 1 Then
                                    SerialPort = cboSerialPort.Text
                                    SerialPort1.PortName = SerialPort
                                    SerialPort1.Open()
                                    flagOpenPortCorrectly = 0
                                End If
#End Region
#Region "Choosing Channel V/C/B/N/M/,"
                                ' Combo entries 3 to 8 map to the single characters sent for the
                                ' channel. An empty choice stops with an error, and any other text
                                ' leaves ChannelSend with whatever value it already had.
                                Channel = cboChannel.Text
                                If Channel = "" Then
                                    Msg = "You must choose channel!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagError = 1
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                ElseIf Channel = "3" Then
                                    ChannelSend = "C"
                                ElseIf Channel = "4" Then
                                    ChannelSend = "V"
                                ElseIf Channel = "5" Then
                                    ChannelSend = "B"
                                ElseIf Channel = "6" Then
                                    ChannelSend = "N"
                                ElseIf Channel = "7" Then
                                    ChannelSend = "M"
                                ElseIf Channel = "8" Then
                                    ChannelSend = ","
                                End If
#End Region
                                ' Each required field is checked in turn. A failure shows a
                                ' message, clears the run flags so the button works again, and
                                ' exits before anything is reset, stored or saved.
                                If VerificationPlace = "" Then
                                    Msg = "You must set laboratory!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                If SerialNumberVane = "" Then
                                    Msg = "You must set serial number!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If
                                If OperatorName = "" Then
                                    Msg = "You must set Operator Name!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If
                                If Manufacturer = "" Then
                                    Msg = "You must set Manufacturer!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If
                                If Type = "" Then
                                    Msg = "You must set Type!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If
                                ' IsNumeric also rejects empty text, so this check covers a
                                ' missing offset as well as a wrong one.
                                If Not IsNumeric(Offset) Then
                                    Msg = "You must set MaxDeviation!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If
                                ' Empty text and text that is not a number are refused above.
                                sngOffset = CSng(Offset)
                                ' The entry is a number of months until the next verification; it
                                ' is added to today's date further down.
                                If Not IsNumeric(strNextVerificationDate) Then
                                    Msg = "You must set NextVerificationDate!"
                                    Style = MsgBoxStyle.Critical
                                    Title = "Error"
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                Else
                                    ' The entry is a number here; CInt rounds it to whole months.
                                    intNextVerificationDate = CInt(strNextVerificationDate)
                                End If


#End Region
#Region "Resets Variable"
                                ' Clears entries 0 to 405 of the voltage, angle, deviation and
                                ' uncertainty arrays for both the right-direction and the inverse
                                ' passes, so no values from an earlier run remain.
                                For i = 0 To 405
                                    aGeometricalStylitisVoltageTestSearchDeadBand(i) = 0
                                    aGeometricalStylitisAngleTestSearchDeadBand(i) = 0
                                    aGeometricalStylitisVoltageTestSearchDeadBandInverse(i) = 0
                                    aGeometricalStylitisAngleTestSearchDeadBandInverse(i) = 0
                                    aGeometricalVaneAngleTestSearchDeadBand(i) = 0
                                    aGeometricalVaneAngleTestSearchDeadBandInverse(i) = 0
                                    aDeviationRightSearchDeadBand(i) = 0
                                    aUncertaintyRightSearchDeadBand(i) = 0
                                    aDeviationInverseSearchDeadBand(i) = 0
                                    aUncertaintyInverseSearchDeadBand(i) = 0
                                Next
#End Region
#Region "Paths"
                                ' Fixed template location and report folder. SelectedFile also
                                ' forms the end of the saved report name.
                                SelectedPath = "C:\VeriVane_Version_2.0.0\CalDocs\"
                                SelectedFile = "CalForm Vane FullVerification.xls"

                                SelectedPathSave = "C:\VeriVane_Version_2.0.0\CalReports\FullVerification(SearchDeadBand)Reports\"
                                SelectedFileCopy = SelectedPathSave
#End Region
#Region "Saves Excel Page"
                                ' Slashes in the date text are replaced by dashes because a slash
                                ' cannot appear in a Windows file name and the date becomes part
                                ' of the report name.
                                RunDate = Replace(CStr(Date.Today), "/", "-") 'Run Date
                                ' Hour, minute and second are joined without padding, so 9:05:03
                                ' appears as 9:5:3.
                                StartTime = DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second 'Run Time
                                OutputList.Text = ""
                                OutputList.Items.Clear()
                                Display("Starting Full-Verification(SearchDeadBand) at: " & StartTime)
                                Display("Serial Number: " & SerialNumberVane)
                                Display(" ")
                                ' Joins serial number and dashed run date with a backslash.
                                ReportNumber = SerialNumberVane & "\" & RunDate
                                Today = Date.Today
                                ' AddMonths moves today forward by the entered month count, for
                                ' example 12 gives the same day one year on; dashes then replace
                                ' slashes as for the run date.
                                NextCalDate = CStr(Today.AddMonths(intNextVerificationDate))
                                NextCalDate = Replace(NextCalDate, "/", "-")
#End Region
#Region "Updates Info for NEXT Run"
                                ' SaveSetting stores these values under the VeriVane application
                                ' key so they can be offered on the next start. The month count
                                ' and the channel are not stored.
                                SaveSetting("VeriVane", "General Data", "VerificationPlace", VerificationPlace) 'Updates the value for the next run
                                SaveSetting("VeriVane", "General Data", "Operator", OperatorName) 'Updates the value for the next run
                                SaveSetting("VeriVane", "General Data", "Manufacturer", Manufacturer) 'Updates the value for the next run
                                SaveSetting("VeriVane", "General Data", "SerialNumber", SerialNumberVane) 'Updates the value for the next run
                                SaveSetting("VeriVane", "General Data", "Type", Type) 'Updates the value for the next run
                                SaveSetting("VeriVane", "General Data", "Offset", Offset) 'Updates the value for the next run
#End Region
#Region "Starts Calibration"
                                flagStartProgramm = 1 'Starts motors
                                'Reset Variable
                                MeasuredValue = ""
                                i = 0
                                If flagError = 1 Then Exit Sub
                                i = 0
                                ' Every azimuth field is zeroed before each pass.
                                ' StepAzimuthCalculateSearchDeadBand recomputes the step figures,
                                ' and the position and step counters start the pass from zero.
                                sngAzimuthStartCal = 0
                                sngAzimuthStopCal = 0
                                sngDegreesAzimuthTotal = 0
                                sngStepsAzimuthTotal = 0
                                sngDegreesAzimuthPerStep = 0
                                sngStepDegreesAzimuth = 0
                                sngStepsAzimuthPerPosition = 0
                                intStepsAzimuthPerPosition = 0
                                sngTotalPositionsAzimuth = 0
                                intTotalPositionsAzimuth = 0
                                intTotalStepsTotalPositions = 0
                                intStepLastPosition = 0
                                CounterPositionsAzimuth = 0
                                CounterStepAzimuth = 0
                                sngCounterTotalStepsAzimuth = 0
                                intDimensionAzimuth = 0
                                CounterStorageFirstData = 0
                                intMeasuredChannelAverageLast = 0

                                ' Both DLP module settings are sent again before each pass, ahead
                                ' of the step calculation.
                                Set_DLP_Module_Binary_Mode() 'Takes Data from DLP Module Directly
                                Set_DLP_Module_Continuous_Voltage()
                                'For Full-Verification
                                'Defines Full Range of Search-Dead-Band Azimuth Top,Bottom,Left To Right
                                ChoosingStartPoint = 0
                                ChoosingStopPoint = 360
                                ChoosingStepPoint = 0.9
                                ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
                                TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint
                                'Left to Right Green Volt
                                flagSearchDeadBandRightDirection = 1
                                ' The first pass runs with flagSearchDeadBandRightDirection at 1
                                ' and the progress bar base at 0.
                                FirstValueBar = 0
                                ' The step plan must be computed first, because
                                ' StepAzimuthFirstDataSearchDeadBand runs the pass right after on
                                ' these shared fields.
                                StepAzimuthCalculateSearchDeadBand()
                                StepAzimuthFirstDataSearchDeadBand()
                                ' A stop request during the first pass skips the second pass and
                                ' jumps to ExitHere, which still fills in the general data and
                                ' saves the workbook.
                                If flagStopProgramm = 1 Then
                                    GoTo ExitHere
                                End If

                                ''
                                MeasuredValue = ""
                                i = 0
                                If flagError = 1 Then Exit Sub
                                i = 0
                                sngAzimuthStartCal = 0
                                sngAzimuthStopCal = 0
                                sngDegreesAzimuthTotal = 0
                                sngStepsAzimuthTotal = 0
                                sngDegreesAzimuthPerStep = 0
                                sngStepDegreesAzimuth = 0
                                sngStepsAzimuthPerPosition = 0
                                intStepsAzimuthPerPosition = 0
                                sngTotalPositionsAzimuth = 0
                                intTotalPositionsAzimuth = 0
                                intTotalStepsTotalPositions = 0
                                intStepLastPosition = 0
                                CounterPositionsAzimuth = 0
                                CounterStepAzimuth = 0
                                sngCounterTotalStepsAzimuth = 0
                                intDimensionAzimuth = 0
                                CounterStorageFirstData = 0
                                intMeasuredChannelAverageLast = 0

                                Set_DLP_Module_Binary_Mode() 'Takes Data from DLP Module Directly
                                Set_DLP_Module_Continuous_Voltage()
                                'For Full-Verification
                                'Defines Full Range of Search-Dead-Band Azimuth Top,Bottom,Left To Right
                                ChoosingStartPoint = 0
                                ChoosingStopPoint = 360
                                ChoosingStepPoint = 0.9
                                ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
                                TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint
                                ' The second pass repeats the same setup with the direction flag
                                ' at 0.
                                flagSearchDeadBandRightDirection = 0

                                'Defines Full Range of Search-Dead-Band Azimuth Top,Right,Left To Right
                                FirstValueBar = ProgressBar1.Value
                                StepAzimuthCalculateSearchDeadBand()
                                StepAzimuthFirstDataSearchDeadBand()
                                If flagStopProgramm = 1 Then
                                    GoTo ExitHere
                                End If
                                ''
                                StopTime = DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second 'Runtime
                                ' Called after both passes and before saving, with StopTime
                                ' already set.
                                FillGeneralDataSearchDeadBand()
                                ' TimeOfDay is turned into text, which Option Strict Off allows.
                                ' The colons are removed and the first six characters kept, so
                                ' 14:07:09 becomes 140709 for the file name.
                                nowtime = TimeOfDay
                                nowtime = Replace(nowtime, ":", "")
                                nowtime = Mid(nowtime, 1, 6)
                                ' The name joins the report folder, a # sign with the serial
                                ' number, the dashed date, the compact time and the template file
                                ' name. Runs on the same day therefore get separate files.
                                oBook.SaveAs(SelectedPathSave + " #" + SerialNumberVane + " " + Replace(CStr(Date.Today), "/", "-") + " " + nowtime + " " + SelectedFile, True)
                                Display("Stop Full-Verification(SearchDeadBand) at: " & StopTime)
                                ' The completion message appears only when flagErrorWindVane is 0.
                                ' The flag is then cleared either way for the next run.
                                If flagErrorWindVane = 0 Then
                                    Msg = "The File is ready!" & ControlChars.CrLf & "See the folder: " & SelectedFileCopy
                                    Style = MsgBoxStyle.OkCancel
                                    Title = "Finish"
                                    Response = MsgBox(Msg, Style, Title)
                                End If
                                flagErrorWindVane = 0
                                'Reset
                                ProgressBar1.Value = 0
                                ' Clearing the run flags allows another start, and the radio
                                ' buttons locked at the start are enabled again.
                                flagOKConfigure = 0
                                flagStartAlready = 0
                                flagStartSelfVerification = 0
                                flagStartSearchDeadBand = 0
                                RadioButton1.Enabled = True
                                RadioButton2.Enabled = True
                                Exit Sub
' Reached only from the stop checks after either pass. It mirrors the normal end but also clears
' flagStopProgramm, so the next run is not stopped at once, and it shows no completion message.
ExitHere:
                                StopTime = DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second 'Runtime
                                FillGeneralDataSearchDeadBand()
                                flagStopProgramm = 0
                                nowtime = TimeOfDay
                                nowtime = Replace(nowtime, ":", "")
                                nowtime = Mid(nowtime, 1, 6)
                                oBook.SaveAs(SelectedPathSave + " #" + SerialNumberVane + " " + Replace(CStr(Date.Today), "/", "-") + " " + nowtime + " " + SelectedFile, True)
                                Display("Stop Full-Verification(SearchDeadBand) at: " & StopTime)
                                ProgressBar1.Value = 0
                                flagOKConfigure = 0
                                flagStartAlready = 0
                                flagStartSelfVerification = 0
                                flagStartSearchDeadBand = 0
                                RadioButton1.Enabled = True
                                RadioButton2.Enabled = True
                                Exit Sub
#End Region
                            End If
#End Region
                        Else
                            ' Reached when a dead-band search is already active; nothing is
                            ' changed.
                            Msg = "Now processing..."
                            Style = MsgBoxStyle.OkCancel
                            Title = "Information"
                            Response = MsgBox(Msg, Style, Title)
                            Exit Sub
                        End If
                    Else
                        ' Reached when a self-verification is active; nothing is changed.
                        Msg = "Now processing..."
                        Style = MsgBoxStyle.OkCancel
                        Title = "Information"
                        Response = MsgBox(Msg, Style, Title)
                        Exit Sub
                    End If
                Else
                    ' Reached when flagStartAlready shows that a run has already been started.
                    Msg = "Now processing..."
                    Style = MsgBoxStyle.OkCancel
                    Title = "Information"
                    Response = MsgBox(Msg, Style, Title)
                    Exit Sub
                End If
            Else
                ' For a wrong device, End terminates the whole application after the message
                ' instead of only leaving the handler.
                Msg = "The device is not VeriVane!"
                Style = MsgBoxStyle.Critical
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            ' Reached while the device check has not finished; nothing is changed.
            Msg = "Please wait until an OK message..."
            Style = MsgBoxStyle.Critical
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
            Exit Sub
        End If
    End Sub
#End Region
#Region "StepAzimuthCalculateSearchDeadBand"
    ''' <summary>
    ''' Turns the start point, stop point and step size into motor steps and a position count, using
    ''' 400 steps per revolution at 0.9 degrees each. With the handler's 0 to 360 range and 0.9 step
    ''' this gives 400 total steps and 1 step per position.
    ''' </summary>
    Private Sub StepAzimuthCalculateSearchDeadBand()
        'Defines the Starting, Stopping, and Total Azimuth Degees

        sngAzimuthStartCal = ChoosingStartPoint
        sngAzimuthStopCal = ChoosingStopPoint
        ' Abs gives the same span whichever of start or stop is larger.
        sngDegreesAzimuthTotal = Abs(sngAzimuthStopCal - sngAzimuthStartCal)

        'Defines the total number of Azimuth Steps Needed
        sngStepsAzimuthTotal = (400 * sngDegreesAzimuthTotal) / 360

        'Defines how many degrees each motor step is (360 degrees in it's entire revolution, and there are 400) steps per turn
        sngDegreesAzimuthPerStep = 0.9

        'Defines the degree of step per postition 
        sngStepDegreesAzimuth = ChoosingStepPoint
        'Defines how many steps to take at each position
        sngStepsAzimuthPerPosition = sngStepDegreesAzimuth / sngDegreesAzimuthPerStep
        ' Int drops any fraction, so a 2 degree step (2.22 motor steps) becomes 2 steps per
        ' position.
        intStepsAzimuthPerPosition = Int(sngStepsAzimuthPerPosition)

        'Calculates the total number of total positions to take on azimuth
        sngTotalPositionsAzimuth = sngStepsAzimuthTotal / intStepsAzimuthPerPosition
        ' With 400 total steps and 1 step per position this gives 400 positions. Any fraction is
        ' dropped here and shows up as leftover steps below.
        intTotalPositionsAzimuth = Int(sngTotalPositionsAzimuth)

        'Counts the number of total steps taken at all total positions
        intTotalStepsTotalPositions = intStepsAzimuthPerPosition * intTotalPositionsAzimuth

        'Calculates the number of steps talken on the last position
        intStepLastPosition = CInt(sngStepsAzimuthTotal - intTotalStepsTotalPositions)
        ' One position is added on top of the whole positions, so 400 becomes 401. The leftover
        ' steps computed just above (0 in the 0.9 degree case) are kept in intStepLastPosition.
        intTotalPositionsAzimuth = intTotalPositionsAzimuth + 1
        ' Doubled because the click handler runs two passes and starts the second at the bar value
        ' left by the first; 401 positions give a maximum of 802.
        ProgressBar1.Maximum = intTotalPositionsAzimuth * 2 'Calculates the value of the Progress Bar
    End Sub
#End Region

End Class
