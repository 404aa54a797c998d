' Runs a wind vane self-verification from one button click. The handler first checks device and
' run-state flags. It then reads and validates the operator's form entries, opens the serial port
' and maps the chosen channel to the one-character code in ChannelSend. Next it clears the shared
' result arrays, stores the run settings with SaveSetting and drives up to two measurement passes
' through StepAzimuthCalculateSelf and StepAzimuthFirstDataSelf: the first with
' flagInverseDirection at 0, the second, after the operator inverts the vane supply polarity, at
' 1. The flags flagStartAlready, flagStartSelfVerification and flagStartSearchDeadBand must all be
' 0 to begin, and validation failures and both finishing paths set them back to 0 so another run
' can start.
Imports System.IO.Ports

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The nested checks run from the outside in: the device check has finished
    ''' (flagFinishCheckDevice), the device is the right one (flagCorrectDevice), no error output is
    ''' flagged, and no other run is marked active. Each failed check gets its own message box in
    ''' the matching Else branch at the bottom of the handler.
    ''' </summary>
    Private Sub cmdSelfVerification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelfVerification.Click

        'INITIALIZATION
        MaxExpandedUncertainty = 0
        'END

        If flagFinishCheckDevice = 1 Then
            ' flagFinishCheckDevice is 1 at this point, so the device check is done; only its
            ' result decides between starting work and the wrong-device branch.
            If flagCorrectDevice = 1 Then
                'CHECK IF THE DEVICE IS CONNECTED AND IS A BARO
                If ErrorOutputFlag = 1 Then
                    ' With ErrorOutputFlag at 1 the click is dropped with no message, and no flag
                    ' or control is changed.
                    Exit Sub
                End If

                'CHECK THE SEQUENCE OF CALIBRATION
                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            ' Setting flagStartSelfVerification to 1 before anything else marks
                            ' the run as active. A second click while it is still 1 lands in the
                            ' "Now processing..." branch instead of starting again.
                            flagStartSelfVerification = 1
                            ' flagError is cleared for this click. In this handler only the
                            ' empty-channel check sets it to 1, and it is tested again before each
                            ' measurement pass.
                            flagError = 0
                            ' The dead-band mode buttons are locked so the mode read below cannot
                            ' change during the run. Both finishing paths enable them again.
                            RadioButton1.Enabled = False
                            RadioButton2.Enabled = False
                            ChoosingStartPoint = 0
                            ChoosingStopPoint = 360
                            ChoosingStepPoint = 0.9

                            ' With the fixed range 0 to 360 degrees and a step of 0.9,
                            ' ChoosingTotalDegrees is 360 and TotalSteps is 360 / 0.9 = 400.
                            ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
                            TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint

                            flagOKConfigure = 1 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset

                            'MAIN CODE!!!!!!!!
                            If flagOKConfigure = 1 Then

                                ' The form entries are copied into fields here, so the checks and
                                ' the run below work from what the controls held at the moment of
                                ' the click.
                                SerialNumberVane = txtSerialNumber.Text
                                VerificationPlace = cboVerificationPlace.Text
                                OperatorName = cboOperatorName.Text
                                Manufacturer = cboManufacturer.Text
                                Type = txtType.Text
                                Offset = txtOffset.Text
                                Operation = cboOperation.Text

                                ' Only the dead-band entries of the selected mode are read: one
                                ' degrees value from the combo box for RadioButton1, or separate
                                ' plus and minus values for RadioButton2.
                                If RadioButton1.Checked = True Then
                                    strDeadBandDegrees = cboDeadBand.Text
                                End If

                                If RadioButton2.Checked = True Then
                                    strDeadBandPlus = txtDeadBandPlus.Text
                                    strDeadBandMinus = txtDeadBandMinus.Text
                                End If

                                strNextVerificationDate = cboNextVerificationDate.Text

                                ' The port is opened only while flagOpenPortCorrectly is 1.
                                ' Clearing it means later clicks keep using the port already open
                                ' and do not read the port name again.
                                If flagOpenPortCorrectly = 1 Then
                                    SerialPort = cboSerialPort.Text
                                    SerialPort1.PortName = SerialPort
                                    SerialPort1.Open()
                                    flagOpenPortCorrectly = 0
                                End If
                                Channel = cboChannel.Text

                                ' An empty channel is checked first. Unlike the other form checks,
                                ' it also sets flagError to 1 before resetting the start flags and
                                ' leaving.
                                If Channel = "" Then
                                    Msg = "You must choose channel!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagError = 1
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                ' Channels 3 to 8 each map to one character: 3 to C, 4 to V, 5 to
                                ' B, 6 to N, 7 to M and 8 to a comma. Any other non-empty text
                                ' passes this step and leaves ChannelSend with the value it
                                ' already held.
                                If Channel = "3" Then
                                    ChannelSend = "C" 'Note to myself........ we called it "C" character, the wiring on calibration module is correct (follow PreformInspection.rtf, is not correct, the wiring is correct, follow Wiring Diagram SelfVerification BARO with Potentiometer.JPG)
                                End If

                                If Channel = "4" Then
                                    ChannelSend = "V"
                                End If

                                If Channel = "5" Then
                                    ChannelSend = "B"
                                End If

                                If Channel = "6" Then
                                    ChannelSend = "N"
                                End If

                                If Channel = "7" Then
                                    ChannelSend = "M"
                                End If

                                If Channel = "8" Then
                                    ChannelSend = ","
                                End If

                                ' The checks run in a fixed order: laboratory, serial number,
                                ' operator, manufacturer, type, next verification interval and
                                ' dead band. The first empty field shows its message, resets the
                                ' four run flags so the button can be pressed again, and leaves.
                                If VerificationPlace = "" Then
                                    Msg = "You must set laboratory!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                If SerialNumberVane = "" Then
                                    Msg = "You must set serial number!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                If OperatorName = "" Then
                                    Msg = "You must set Operator Name!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                If Manufacturer = "" Then
                                    Msg = "You must set Manufacturer!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                If Type = "" Then
                                    Msg = "You must set Type!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                ' IsNumeric rejects an empty box as well as text such as "abc",
                                ' while an entry such as "12" passes and is used below as a count
                                ' of months.
                                If Not IsNumeric(strNextVerificationDate) Then
                                    Msg = "You must set NextVerificationDate!"   ' Define message.
                                    Style = vbOKOnly + vbCritical ' Define buttons.
                                    Title = "Error"    ' Define title.
                                    ' Display message.
                                    Response = MsgBox(Msg, Style, Title)
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0
                                    Exit Sub
                                End If

                                ' The numeric text is converted here because DateAdd below needs a
                                ' number of months, not a string.
                                intNextVerificationDate = strNextVerificationDate

                                If RadioButton1.Checked = True Then

                                    ' In degrees mode a blank dead-band combo box stops the run.
                                    If strDeadBandDegrees = "" Then
                                        Msg = "You must choose DeadBand!"   ' Define message.
                                        Style = vbOKOnly + vbCritical ' Define buttons.
                                        Title = "Error"    ' Define title.
                                        ' Display message.
                                        Response = MsgBox(Msg, Style, Title)
                                        flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                        flagStartAlready = 0
                                        flagStartSelfVerification = 0
                                        flagStartSearchDeadBand = 0
                                        Exit Sub
                                    End If

                                End If

                                If RadioButton2.Checked = True Then

                                    ' In plus/minus mode either box left blank is enough to stop
                                    ' the run, because the two tests are joined with Or.
                                    If strDeadBandPlus = "" Or strDeadBandMinus = "" Then
                                        Msg = "You must choose DeadBand!"   ' Define message.
                                        Style = vbOKOnly + vbCritical ' Define buttons.
                                        Title = "Error"    ' Define title.
                                        ' Display message.
                                        Response = MsgBox(Msg, Style, Title)
                                        flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                        flagStartAlready = 0
                                        flagStartSelfVerification = 0
                                        flagStartSearchDeadBand = 0
                                        Exit Sub
                                    End If

                                End If

                                ' The operator must confirm that the potentiometer vane is
                                ' connected. MyString only records the first answer; the loop
                                ' below is what blocks progress until OK is pressed.
                                Msg = "Please place and connect a potentiometer windvane and after press OK."  ' Define message.
                                Style = vbOKCancel ' Define buttons.
                                Title = "Self-Verification"    ' Define title.
                                Response7 = MsgBox(Msg, Style, Title) ' Display message.
                                If Response7 = vbOK Then    ' User chose OK.
                                    MyString = "OK" ' Perform some action.
                                Else    ' User chose Cancel.
                                    MyString = "Cancel" ' Perform some action.
                                End If
                                ' loop until OK
                                Do Until Response7 = vbOK
                                    ' Pressing Cancel just shows the same prompt again, so OK is
                                    ' the only way forward.
                                    Response7 = MsgBox(Msg, Style, Title)
                                Loop
                                ' This value does not last: flagInverseDirection is set to 0 again
                                ' before the first pass, so the first pass always runs with it at
                                ' 0.
                                flagInverseDirection = 1

                                ' Each result array is reset for indexes 0 to 405, which is 406
                                ' slots, more than the 400 steps worked out above. This keeps
                                ' readings from an earlier run from showing up in this one.
                                For i = 0 To 405
                                    aGeometricalStylitisVoltageTestSelf(i) = Nothing
                                    aGeometricalStylitisAngleTestSelf(i) = Nothing
                                    aGeometricalStylitisVoltageTestSelfInverse(i) = Nothing
                                    aGeometricalStylitisAngleTestSelfInverse(i) = Nothing
                                    aGeometricalVaneAngleTestSelf(i) = Nothing
                                    aGeometricalVaneAngleTestSelfInverse(i) = Nothing
                                    aAngleTestSelfSumPosition(i) = Nothing
                                Next i

                                ' The template workbook and the report folder are fixed paths.
                                ' SelectedFileCopy keeps the report folder so the finish message
                                ' can show where the file went.
                                SelectedPath = "C:\VeriVane_Version_2.0.0\CalDocs\"
                                SelectedFile = "CalForm Vane SelfVerification.xls"
                                SelectedPathSave = "C:\VeriVane_Version_2.0.0\CalReports\SelfVerificationReports\"
                                SelectedFileCopy = SelectedPathSave

                                ' Slashes in the date are swapped for hyphens so RunDate can be
                                ' used inside file and folder names.
                                RunDate = Replace(Today, "/", "-")
                                ' The parts are joined without zero padding, so a start at 9:05:03
                                ' is shown as "9:5:3".
                                StartTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second
                                ' The output list is emptied so the display holds only this run's
                                ' messages.
                                OutputList.Text = ""
                                OutputList.Items.Clear()
                                Display("Starting Self-Verification at: " & StartTime)

                                Display("Serial Number: " & SerialNumberVane)
                                Display(" ")

                                ' ReportNumber is the serial number, a backslash, then the
                                ' hyphenated date, for example "A1\" followed by RunDate.
                                ReportNumber = SerialNumberVane & "\" & RunDate
                                ' The next verification date is today plus intNextVerificationDate
                                ' months, so an entry of 12 gives the same day one year later. Its
                                ' slashes are then replaced just as in RunDate.
                                NextCalDate = DateAdd("m", intNextVerificationDate, DateTime.Today)
                                NextCalDate = Replace(NextCalDate, "/", "-")

                                ' SaveSetting stores each value in the per-user Visual Basic
                                ' settings store under application "VeriVane", section "General
                                ' Data". GetSetting with the same names reads them back. Offset is
                                ' saved even though no check above covers it.
                                SaveSetting("VeriVane", "General Data", "VerificationPlace", VerificationPlace)
                                SaveSetting("VeriVane", "General Data", "Operator", OperatorName)
                                SaveSetting("VeriVane", "General Data", "Manufacturer", Manufacturer)
                                SaveSetting("VeriVane", "General Data", "SerialNumber", SerialNumberVane)
                                SaveSetting("VeriVane", "General Data", "Type", Type)
                                SaveSetting("VeriVane", "General Data", "Offset", Offset)

                                flagStartProgramm = 1

                                ' The first pass is the normal-polarity pass, so the direction
                                ' flag is 0 while it runs.
                                flagInverseDirection = 0

                                'execute azimuth start calibration
                                MeasuredValue = ""

                                'initialization
                                i = 0

                                'AZIMUTH
                                'INITIALIZATION
                                If flagError = 1 Then
                                    Exit Sub
                                End If

                                'INITIALIZATION
                                i = 0
                                ' Every azimuth counter, step size and position total is zeroed
                                ' before the pass so nothing left by an earlier pass or run is
                                ' reused. The same block is repeated before the second pass.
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

                                ' The module is set to binary mode and then to continuous voltage
                                ' before each pass, in this order both times.
                                Set_DLP_Module_Binary_Mode()
                                Set_DLP_Module_Continuous_Voltage()

                                ' The first pass starts its progress reference at 0. The second
                                ' pass uses the bar's current value instead.
                                FirstValueBar = 0

                                'START TEST CALL STEP AZIMUTH
                                Call StepAzimuthCalculateSelf()

                                ' A pass is StepAzimuthCalculateSelf followed by
                                ' StepAzimuthFirstDataSelf. This handler reads back only
                                ' flagStopProgramm to learn how the pass ended.
                                Call StepAzimuthFirstDataSelf()

                                ' If flagStopProgramm is 1 after the first pass, the run ends
                                ' after one pass. The data gathered so far is filled in and saved,
                                ' and no inverted-polarity pass follows. The flag is cleared so
                                ' the next run does not stop at once.
                                If flagStopProgramm = 1 Then
                                    flagStopProgramm = 0 'for next stop

                                    ' StopTime uses the same unpadded hour:minute:second form as
                                    ' StartTime.
                                    StopTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second
                                    Call FillGeneralDataSelf()

                                    'SAVE AS
                                    nowtime = TimeOfDay
                                    ' With a 24-hour time text such as "14:05:09", removing the
                                    ' colons gives "140509", and Mid keeps the first six
                                    ' characters.
                                    nowtime = Replace(nowtime, ":", "")
                                    nowtime = Mid(nowtime, 1, 6)
                                    ' The saved name is the report folder, a space, "#", the
                                    ' serial number, the hyphenated date, nowtime and the template
                                    ' file name, each separated by a space. For serial A1 it reads
                                    ' " #A1 ", then the date, then "140509 CalForm Vane
                                    ' SelfVerification.xls".
                                    oBook.SaveAs(SelectedPathSave & " #" & SerialNumberVane & " " & Replace(Today, "/", "-") & " " & nowtime & " " & SelectedFile, True)
                                    Display("Stop Self-Verification at: " & StopTime)

                                    ' The progress bar and all four run flags are reset so a new
                                    ' run can be started right away.
                                    ProgressBar1.Value = 0
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0

                                    'CHECK DIRECTION INVERSION
                                    Msg = "Please check the polarity of vane power supply." & vbCrLf & "(maybe 5V and GND are inverted)"  ' Define message.
                                    Style = vbOKOnly + vbInformation ' Define buttons.
                                    Title = "Caution"    ' Define title.
                                    ' This notice is informational only; the answer in Response9
                                    ' is not used.
                                    Response9 = MsgBox(Msg, Style, Title) ' Display message.

                                    ' Dead-band mode selection is allowed again now that the run
                                    ' is over.
                                    RadioButton1.Enabled = True
                                    RadioButton2.Enabled = True
                                Else
                                    ' The first pass ended without a stop, so the operator is
                                    ' asked to invert the vane supply polarity before the second
                                    ' pass. The same OK-only loop as before enforces this.
                                    Msg = "Please invert the polarity of vane power supply."  ' Define message.
                                    Style = vbOKCancel ' Define buttons.
                                    Title = "Self-Verification"    ' Define title.
                                    Response6 = MsgBox(Msg, Style, Title) ' Display message.
                                    If Response6 = vbOK Then    ' User chose OK.
                                        MyString = "OK" ' Perform some action.
                                    Else    ' User chose Cancel.
                                        MyString = "Cancel" ' Perform some action.
                                    End If
                                    ' loop until OK
                                    Do Until Response6 = vbOK
                                        Response6 = MsgBox(Msg, Style, Title)
                                    Loop
                                    ' The second pass runs with flagInverseDirection at 1, marking
                                    ' it as the inverted-polarity pass.
                                    flagInverseDirection = 1

                                    'START CODE
                                    'FIRST CHANGE CHOOSING START POINT
                                    ChoosingStartPoint = 0
                                    ' The range and step are set again to the same values, so
                                    ' TotalSteps is again 400.
                                    ChoosingStopPoint = 360
                                    ChoosingStepPoint = 0.9

                                    ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
                                    TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint

                                    'execute azimuth start calibration
                                    MeasuredValue = ""

                                    'initialization
                                    i = 0

                                    'AZIMUTH
                                    'INITIALIZATION
                                    If flagError = 1 Then
                                        Exit Sub
                                    End If

                                    'INITIALIZATION
                                    i = 0
                                    ' The same counter reset as before the first pass, so the
                                    ' second pass starts from zero and not from what the first
                                    ' pass left.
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

                                    ' The module modes are sent again, in the same order, before
                                    ' the second pass.
                                    Set_DLP_Module_Binary_Mode()
                                    Set_DLP_Module_Continuous_Voltage()

                                    ' The bar keeps the value reached in the first pass, so
                                    ' progress carries on from there instead of restarting at 0.
                                    FirstValueBar = ProgressBar1.Value

                                    'START TEST CALL STEP AZIMUTH
                                    Call StepAzimuthCalculateSelf()

                                    ' The second pass uses the same pair of routines as the first.
                                    Call StepAzimuthFirstDataSelf()

                                    ' Here a stop only clears the flag. Unlike after the first
                                    ' pass, filling and saving below happen either way.
                                    If flagStopProgramm = 1 Then
                                        flagStopProgramm = 0 'for next stop
                                    End If

                                    ' The stop time is taken after the second pass, so the saved
                                    ' report covers both passes.
                                    StopTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second
                                    Call FillGeneralDataSelf()

                                    'SAVE AS
                                    nowtime = TimeOfDay
                                    nowtime = Replace(nowtime, ":", "")
                                    nowtime = Mid(nowtime, 1, 6)
                                    ' The file name follows the same pattern as the one-pass save,
                                    ' with the time text taken at this moment.
                                    oBook.SaveAs(SelectedPathSave & " #" & SerialNumberVane & " " & Replace(Today, "/", "-") & " " & nowtime & " " & SelectedFile, True)
                                    Display("Stop Self-Verification at: " & StopTime)

                                    ' The finish message names the report folder. Whether OK or
                                    ' Cancel is chosen, the code goes on the same way.
                                    Msg = "The File is ready!" & vbCrLf & "See the folder: " & SelectedFileCopy  ' Define message.
                                    Style = vbOKCancel ' Define buttons.
                                    Title = "Finish"    ' Define title.
                                    Response = MsgBox(Msg, Style, Title) ' Display message.

                                    ' The bar and the four run flags are reset, as on the one-pass
                                    ' path.
                                    ProgressBar1.Value = 0
                                    flagOKConfigure = 0 'OK CONFIGURATION COMPLETE, set 0 when configuration are reset
                                    flagStartAlready = 0
                                    flagStartSelfVerification = 0
                                    flagStartSearchDeadBand = 0

                                    'CHECK DIRECTION INVERSION
                                    Msg = "Please check the polarity of vane power supply." & vbCrLf & "(5V and GND are inverted)"  ' Define message.
                                    Style = vbOKOnly + vbInformation ' Define buttons.
                                    Title = "Caution"    ' Define title.
                                    ' A final reminder about the supply polarity, which was
                                    ' inverted for the second pass. The answer is not used.
                                    Response8 = MsgBox(Msg, Style, Title) ' Display message.

                                    RadioButton1.Enabled = True
                                    RadioButton2.Enabled = True
                                End If
                            End If
                            ' The run is over, or a pass check ended it; the Else branches below
                            ' handle clicks that found a run already active.
                            Exit Sub
                        Else
                            ' Reached when flagStartSearchDeadBand is not 0. The click is refused
                            ' and no state is changed.
                            Msg = "Now processing..."   ' Define message.
                            Style = vbOKCancel ' Define buttons.
                            Title = "Information"    ' Define title.
                            ' Display message.
                            Response = MsgBox(Msg, Style, Title)
                            Exit Sub
                        End If
                    Else
                        ' Reached when flagStartSelfVerification is already set, for example on a
                        ' second click during a run. The click is refused with the same message.
                        Msg = "Now processing..."   ' Define message.
                        Style = vbOKCancel ' Define buttons.
                        Title = "Information"    ' Define title.
                        ' Display message.
                        Response = MsgBox(Msg, Style, Title)
                        Exit Sub
                    End If
                Else
                    ' Reached when flagStartAlready is not 0. The same message is shown and
                    ' nothing is started.
                    Msg = "Now processing..."   ' Define message.
                    Style = vbOKCancel ' Define buttons.
                    Title = "Information"    ' Define title.
                    ' Display message.
                    Response = MsgBox(Msg, Style, Title)
                    Exit Sub
                End If
                Exit Sub
            Else 'CORRECT DEVICE = FALSE
                ' The connected device did not answer as expected. After this message the End
                ' statement closes the whole application, not just this handler.
                Msg = "The device is not VeriVane!"   ' Define message.
                Style = vbOKOnly + vbCritical ' Define buttons.
                Title = "ERROR!"    ' Define title.
                ' Display message.
                Response = MsgBox(Msg, Style, Title)
                End
            End If 'END CHECKING DEVICE RESPONSE
        Else 'START CHECKING DEVICE MOTOR AND BARO
            ' The device check has not finished yet. The operator is asked to wait, and the
            ' handler leaves without changing any flag.
            Msg = "Please wait until an OK message..."   ' Define message.
            Style = vbOKOnly + vbCritical ' Define buttons.
            Title = "ERROR!"    ' Define title.
            ' Display message.
            Response = MsgBox(Msg, Style, Title)
            Exit Sub 'no device connected....
        End If
    End Sub

End Class
