' Runs one verification session. The Start handler checks the device and busy flags, waits for the
' step-selection window to close, then calls StartContinue. StartContinue reads and checks the
' entered data, opens the port, resets the measurement arrays and counters, calls the measurement
' routines, and saves the filled workbook. flagStartAlready and flagOKConfigure are cleared after
' each failed check and at the end of each run, so Start can be pressed again. Set_DLP_Module
' opens a 115200-baud port and keeps it only if the reply to apostrophe commands contains "Q".
' SetPowerUp sends "Y" once each time intFlagCallMeasure_DLP_Module is raised.
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    Public Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        ' The largest expanded uncertainty is reset at the start of each press, so a value from
        ' the last run cannot carry over.
        MaxExpandedUncertainty = 0
        ' Device detection must be finished (flag 1) and must have found the right device before
        ' anything starts; otherwise the user is told to wait or that the device is wrong.
        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
                If ErrorOutputFlag = 1 Then
                    Exit Sub
                End If
                ' A new run starts only when no verification, self-verification or dead-band
                ' search is running; any of the three shows "Now processing..." instead.
                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            flagError = 0
                            ' This is set before the wait loop, so a second press during the step
                            ' choice reaches the "Now processing..." branch.
                            flagStartAlready = 1
                            ' The dead-band mode buttons stay locked for the whole run and are
                            ' unlocked only when StartContinue finishes.
                            RadioButton1.Enabled = False
                            RadioButton2.Enabled = False
                            ChooseStep.Show()

                            ' This blocks here without freezing the UI. It polls every 0.5 s,
                            ' pumping messages through DoEvents, until the ChooseStep window is
                            ' hidden. For example, with Timer at 100.2 the inner loop spins until
                            ' Timer passes 100.7.
                            Do While ChooseStep.Visible = True

                                StartTimeTimer2 = DateAndTime.Timer
                                Check500msec = StartTimeTimer2 + 0.5


                                Do
                                    Application.DoEvents()
                                Loop While Check500msec > DateAndTime.Timer

                            Loop
                            StartContinue()
                        Else
                            Msg = "Now processing..."
                            Style = vbOKCancel
                            Title = "Information"
                            Response = MsgBox(Msg, Style, Title)
                        End If
                    Else
                        Msg = "Now processing..."
                        Style = vbOKCancel
                        Title = "Information"
                        Response = MsgBox(Msg, Style, Title)
                    End If
                Else
                    Msg = "Now processing..."
                    Style = vbOKCancel
                    Title = "Information"
                    Response = MsgBox(Msg, Style, Title)
                End If
            Else
                Msg = "The device is not VeriVane!"
                Style = vbCritical
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            Msg = "Please wait until an OK message..."
            Style = vbCritical
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        End If
    End Sub
    ''' <summary>
    ''' Copies the form fields into shared variables and checks them in a fixed order. The first
    ''' failure shows a message and clears flagOKConfigure and flagStartAlready. If all pass, it
    ''' runs the measurement routines and saves the workbook.
    ''' </summary>
    Public Sub StartContinue()
        If ErrorOutputFlag = 1 Then
            Exit Sub
        End If
        flagError = 0
        If flagOKConfigure = 1 Then

            SerialNumberVane = txtSerialNumber.Text
            VerificationPlace = cboVerificationPlace.Text
            OperatorName = cboOperatorName.Text
            Manufacturer = cboManufacturer.Text
            Type = txtType.Text
            Offset = txtOffset.Text
            Operation = cboOperation.Text
            strNextVerificationDate = cboNextVerificationDate.Text

            ' Only the text for the selected mode is captured: a single degree value for
            ' RadioButton1, separate plus and minus values for RadioButton2.
            If RadioButton1.Checked Then strDeadBandDegrees = cboDeadBand.Text

            If RadioButton2.Checked Then
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text
            End If

            ' The port is opened only when the flag says the earlier port search chose it. The
            ' flag is cleared right after, so later runs do not call Open on the already-open port
            ' again.
            If flagOpenPortCorrectly = 1 Then
                SerialPort = cboSerialPort.Text
                SerialPort1.PortName = SerialPort
                SerialPort1.Open()
                flagOpenPortCorrectly = 0
            End If

            Channel = cboChannel.Text

            ' An empty channel aborts before any other check and is the only check that also sets
            ' flagError.
            If Channel = "" Then
                Msg = "You must choose channel!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagError = 1
                flagOKConfigure = 0
                flagStartAlready = 0
                Exit Sub
            End If
            ' Maps channel numbers 3 to 8 to the single character sent to the device, for example
            ' "5" becomes "B". Any other text leaves ChannelSend as it was.
            If Channel = "3" Then
                ChannelSend = "C"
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
            ' Checks run in order: place, serial number, operator, manufacturer, type, then a
            ' numeric offset. Only the first missing item is reported, and the sub ends after its
            ' End If because nothing follows this chain.
            If VerificationPlace = "" Then
                Msg = "You must set laboratory!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            ElseIf SerialNumberVane = "" Then
                Msg = "You must set serial number!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            ElseIf OperatorName = "" Then
                Msg = "You must set Operator Name!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            ElseIf Manufacturer = "" Then
                Msg = "You must set Manufacturer!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            ElseIf Type = "" Then
                Msg = "You must set Type!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            ElseIf Not IsNumeric(Offset) Then
                Msg = "You must set MaxDeviation!"
                Style = vbCritical
                Title = "Error"
                Response = MsgBox(Msg, Style, Title)
                flagOKConfigure = 0
                flagStartAlready = 0
            Else


                ' Offset passed IsNumeric just above, so the implicit string-to-Single conversion
                ' here is expected to succeed.
                sngOffset = Offset

                If Not IsNumeric(strNextVerificationDate) Then
                    Msg = "You must set NextVerificationDate!"
                    Style = vbCritical
                    Title = "Error"
                    Response = MsgBox(Msg, Style, Title)
                    flagOKConfigure = 0
                    flagStartAlready = 0
                Else

                    ' The number of months until the next verification, used below with AddMonths.
                    ' For example, 12 puts NextCalDate one year after today.
                    intNextVerificationDate = strNextVerificationDate

                    If RadioButton1.Checked Then
                        If strDeadBandDegrees = "" Then
                            Msg = "You must choose DeadBand!"
                            Style = vbCritical
                            Title = "Error"
                            Response = MsgBox(Msg, Style, Title)
                            flagOKConfigure = 0
                            flagStartAlready = 0
                            Exit Sub
                        End If

                    End If
                    If RadioButton2.Checked Then
                        ' In plus/minus mode, both fields must be filled. Or checks both without
                        ' short-circuiting, which is harmless for string comparisons.
                        If strDeadBandPlus = "" Or strDeadBandMinus = "" Then
                            Msg = "You must choose DeadBand!"
                            Style = vbCritical
                            Title = "Error"
                            Response = MsgBox(Msg, Style, Title)
                            flagOKConfigure = 0
                            flagStartAlready = 0
                            Exit Sub
                        End If
                    End If
                    If Operation = "" Then
                        Msg = "You must set Operation!"
                        Style = vbCritical
                        Title = "Error"
                        Response = MsgBox(Msg, Style, Title)
                        flagOKConfigure = 0
                        flagStartAlready = 0
                    Else
                        ' Any operation text other than exactly "Continuous" selects the
                        ' non-continuous mode (flagOperation 0).
                        If Operation = "Continuous" Then
                            flagOperation = 1
                        Else
                            flagOperation = 0
                        End If

                        ' Clears indices 0 to 405, so 406 entries per array, so a shorter run does
                        ' not leave old test data in the arrays.
                        For i = 0 To 405

                            aGeometricalStylitisVoltageTest(i) = 0
                            aGeometricalStylitisAngleTest(i) = 0
                            aGeometricalVaneAngleTest(i) = 0
                            aDeviationTest(i) = 0
                            aUncertaintyATest(i) = 0
                        Next


                        SelectedPath = "C:\VeriVane_Version_2.0.0\CalDocs\"
                        SelectedFile = "CalForm Vane Standar.xls"
                        SelectedPathSave = "C:\VeriVane_Version_2.0.0\CalReports\VerificationReports\"
                        SelectedFileCopy = SelectedPathSave

                        ' The date is turned into a string with the current culture's format, and
                        ' slashes become dashes so the text can be used in a path.
                        RunDate = Replace(Date.Today, "/", "-")

                        StartTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second

                        OutputList.Text = ""
                        OutputList.Items.Clear()
                        Display("Starting Verification at: " + StartTime)
                        Display("Serial Number: " + SerialNumberVane)
                        Display(" ")

                        ' The report number joins the serial number and the dashed run date with a
                        ' backslash.
                        ReportNumber = SerialNumberVane + "\" + RunDate

                        Today = Date.Today
                        NextCalDate = Today.AddMonths(intNextVerificationDate)
                        NextCalDate = Replace(NextCalDate, "/", "-")

                        ' The entered values are stored in the user's VeriVane registry settings
                        ' under "General Data", so later sessions can restore them.
                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="VerificationPlace", _
                                          setting:=VerificationPlace)

                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="Operator", _
                                          setting:=OperatorName)

                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="Manufacturer", _
                                          setting:=Manufacturer)

                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="SerialNumber", _
                                          setting:=SerialNumberVane)

                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="Type", _
                                          setting:=Type)

                        SaveSetting(appname:="VeriVane", Section:="General Data", Key:="Offset", _
                                          setting:=Offset)

                        flagStartProgramm = 1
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

                        ' Sends "6" and switches the module to binary mode before
                        ' StepAzimuthCalculate and StepAzimuthFirstData use the azimuth counters
                        ' reset just above.
                        SerialPort1.Write("6")
                        Call Set_DLP_Module_Binary_Mode()

                        Call StepAzimuthCalculate()

                        Call StepAzimuthFirstData()

                        ' flagStopProgramm 1 means the run was stopped. The flag is cleared and
                        ' control goes on past this If: the workbook is still filled and saved,
                        ' but without the "file ready" message.
                        If flagStopProgramm = 1 Then
                            flagStopProgramm = 0
                        Else

                            StopTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second

                            Call FillGeneralData()


                            ' The time of day is turned into text, colons are removed and the
                            ' first six characters are kept. For example, "14:05:09" becomes
                            ' "140509", which keeps file names from the same day distinct.
                            nowtime = TimeOfDay
                            nowtime = Replace(nowtime, ":", "")
                            nowtime = Mid(nowtime, 1, 6)
                            ' The name starts with " #" and the serial number and ends with the
                            ' template file name, so each saved report keeps the template's name
                            ' as a suffix. The True argument is passed on to the workbook's
                            ' SaveAs.
                            oBook.SaveAs(SelectedPathSave + " #" + SerialNumberVane + " " + Replace(Date.Today, "/", "-") + " " + nowtime + " " + SelectedFile, True)

                            Display("Stop Verification at: " + StopTime)

                            Msg = "The File is ready!" & vbCrLf & "See the folder: " & SelectedFileCopy
                            Style = vbOKCancel
                            Title = "Finish"
                            Response = MsgBox(Msg, Style, Title)

                            ' Resetting the progress bar, clearing both flags and unlocking the
                            ' mode buttons lets Start be pressed again.
                            ProgressBar1.Value = 0

                            flagOKConfigure = 0
                            flagStartAlready = 0
                            RadioButton1.Enabled = True
                            RadioButton2.Enabled = True
                            Exit Sub

                        End If

                        ' This is reached only after a stopped run. It repeats the fill-and-save
                        ' steps of the completed branch without the final message box.
                        StopTime = Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second


                        FillGeneralData()

                        nowtime = TimeOfDay
                        nowtime = Replace(nowtime, ":", "")
                        nowtime = Mid(nowtime, 1, 6)
                        oBook.SaveAs(SelectedPathSave + " #" + SerialNumberVane + " " + Replace(Date.Today, "/", "-") + " " + nowtime + " " + SelectedFile, True)

                        Display("Stop Verification at: " + StopTime)


                        ProgressBar1.Value = 0

                        flagOKConfigure = 0
                        flagStartAlready = 0
                        RadioButton1.Enabled = True
                        RadioButton2.Enabled = True
                    End If
                End If
            End If
        Else
            flagOKConfigure = 0
            flagStartAlready = 0
        End If

    End Sub

    ''' <summary>
    ''' Opens the selected port at 115200 baud and checks whether the VeriVane module answers on it.
    ''' It sends two apostrophes twice, one second apart, and keeps the port only if the reply
    ''' contains "Q".
    ''' </summary>
    Public Sub Set_DLP_Module()
        If ErrorOutputFlag = 1 Then
            Exit Sub
        End If
        SerialPort = cboSerialPort.Text

        ' The previous port is closed only when both the current selection and the last used port
        ' name are non-empty.
        If SerialPort <> "" Then
            If SerialPortLast <> "" Then
                SerialPort1.Close()
            End If
        End If

        flagError = 0

        ' A new SerialPort object replaces the old one each time, so settings from an earlier
        ' probe do not carry over.
        SerialPort1 = New System.IO.Ports.SerialPort
        SerialPort1.BaudRate = 115200
        SerialPort1.Parity = IO.Ports.Parity.None
        SerialPort1.StopBits = IO.Ports.StopBits.One
        SerialPort1.PortName = SerialPort

        SerialPort1.Handshake = IO.Ports.Handshake.None

        ' If Open fails, for example because the port is busy or missing, the routine returns
        ' silently, leaving flagFindPort unchanged.
        Try
            SerialPort1.Open()

        Catch ex As Exception

            Exit Sub

        End Try

        ' Any bytes already waiting are read and thrown away, so only the reply to the commands
        ' below is checked.
        strReadFirstBuffer = SerialPort1.ReadExisting()
        strReadFirstBuffer = ""

        SerialPort1.Write("'")
        SerialPort1.Write("'")
        StartTimeTimer1 = DateAndTime.Timer
        Check1sec = StartTimeTimer1 + 1
        ' Waits one second while still pumping UI messages, giving the module time to answer.
        Do
            Application.DoEvents()
        Loop While Check1sec > DateAndTime.Timer

        SerialPort1.Write("'")
        SerialPort1.Write("'")

        StartTimeTimer1 = DateAndTime.Timer
        Check1sec = StartTimeTimer1 + 1
        Do
            Application.DoEvents()
        Loop While Check1sec > DateAndTime.Timer

        strReadFirstBuffer = strReadFirstBuffer & SerialPort1.ReadExisting() 'Dummy read


        ' InStr returns 0 when "Q" is missing, and CompareMethod.Text makes the match
        ' case-insensitive. On a match, the port stays open and the current k is recorded as
        ' indexPort.
        If InStr(strReadFirstBuffer, "Q", CompareMethod.Text) <> 0 Then
            indexPort = k


            flagFindPort = 1
        Else
            ' A port that gave no "Q" is closed, so the next candidate can be probed.
            SerialPort1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends "Y" to the module once per request, only when intFlagCallMeasure_DLP_Module is 1 and
    ''' no error or stop is pending.
    ''' </summary>
    Public Sub SetPowerUp()
        If ErrorOutputFlag = 1 Then
            Exit Sub
        End If
        If flagStopProgramm = 1 Then
            Exit Sub
        End If
        If intFlagCallMeasure_DLP_Module = 1 Then
            ' Pending input is discarded before "Y" is sent, so old bytes are not mistaken for the
            ' reply.
            strReadFirstBuffer = SerialPort1.ReadExisting() 'dummy read

            SerialPort1.Write("Y")

            'read to set the Measurement Mode
            strReadFirstBuffer = SerialPort1.ReadExisting()
            ' Clearing the request flag keeps later calls from sending "Y" again until it is
            ' raised once more.
            intFlagCallMeasure_DLP_Module = 0

        End If

    End Sub

End Class
