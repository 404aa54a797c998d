' Drives a motor over the serial port SerialPort1 by writing one-character commands, and guards
' the form's buttons and input fields with shared Integer flags. Nothing runs until
' flagFinishCheckDevice is 1, and when flagCorrectDevice is not 1 the handlers show an error and
' end the program. Continuous mode and single steps both write a direction command, then "W" and
' "2", each followed by a 0.4 s wait that calls DoEvents, so other clicks are handled during the
' wait. The continuous-mode stop button only sets FlagStopContinueMode, which the running loop
' reads after each pass. The port is opened on first use with the name shown in cboSerialPort, and
' flagOpenPortCorrectly records whether that has happened.
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Repeats one motor step until the stop button raises FlagStopContinueMode. The guards are
    ''' nested so that each failing check shows its own message box in the matching Else branch
    ''' further down.
    ''' </summary>
    Private Sub cmdStartContinueMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStartContinueMode.Click

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
                ' A second click while the loop is already running returns here, so two loops
                ' never write to the port at once.
                If FlagStartContinueMode = 1 Then Return
                ' The self verification and dead band search each have their own flag. Continuous
                ' mode starts only when neither is running and flagStartAlready is 0.
                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            ' Raised before the loop starts so that cmdStopContinueMode_Click
                            ' knows a loop is running and the other step handlers refuse to start.
                            FlagStartContinueMode = 1

                            ' The loop has no exit condition of its own. It leaves only through
                            ' the returns on ErrorOutputFlag or FlagStopContinueMode.
                            Do
                                If ErrorOutputFlag = 1 Then Return
                                ' A value of 1 means the port has not been opened yet. Opening it
                                ' clears the flag, so later passes and handlers reuse the open
                                ' port. ExitButton_Click closes the port only when the flag is 0.
                                If flagOpenPortCorrectly = 1 Then
                                    SerialPort = cboSerialPort.Text
                                    SerialPort1.PortName = SerialPort
                                    SerialPort1.Open()
                                    flagOpenPortCorrectly = 0
                                End If
                                ' "1" is the same direction command that
                                ' GeometricalRightButton_Click passes to TurnOneStep, so each pass
                                ' matches one forward step.
                                SerialPort1.Write("1")
                                SerialPort1.Write("W")
                                ' DateAndTime.Timer is seconds since midnight. If the pass starts
                                ' at 100.0, the wait ends once Timer reaches 100.4.
                                StartTimeTimer2 = DateAndTime.Timer
                                Check400msec = StartTimeTimer2 + 0.4
                                Do 'Check start time
                                    ' DoEvents keeps the form responsive and is the only way the
                                    ' stop button's click can run while this handler is still
                                    ' executing.
                                    System.Windows.Forms.Application.DoEvents()
                                Loop Until Check400msec <= DateAndTime.Timer
                                SerialPort1.Write("2")
                                StartTimeTimer2 = DateAndTime.Timer
                                Check400msec = StartTimeTimer2 + 0.4
                                Do 'Check start time
                                    System.Windows.Forms.Application.DoEvents()
                                Loop Until Check400msec <= DateAndTime.Timer
                                ' The stop request is checked only after the second wait, so a
                                ' pass already begun always writes all three commands before the
                                ' loop ends. Both flags are cleared here so continuous mode can be
                                ' started again.
                                If FlagStopContinueMode = 1 Then
                                    FlagStopContinueMode = 0
                                    FlagStartContinueMode = 0
                                    Return
                                End If

                            Loop
                        Else
                            Msg = "Now processing..."
                            ' The style adds 0 + 1 + 0 = 1, which shows OK and Cancel buttons.
                            ' Response is not read, so either button simply returns.
                            Style = vbOKOnly + vbOKCancel + vbApplicationModal
                            Title = "Information"
                            Response = MsgBox(Msg, Style, Title)
                            Return
                        End If
                    Else
                        Msg = "Now processing..."
                        Style = vbOKOnly + vbOKCancel + vbApplicationModal
                        Title = "Information"
                        Response = MsgBox(Msg, Style, Title)
                        Return
                    End If
                Else
                    Msg = "Now processing..."
                    Style = vbOKOnly + vbOKCancel + vbApplicationModal
                    Title = "Information"
                    Response = MsgBox(Msg, Style, Title)
                    Return
                End If
            Else
                Msg = "The device is not VeriVane!"
                ' The style adds 0 + 16 + 0 = 16, a critical icon with a single OK button. The End
                ' statement after the box terminates the whole application at once.
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            ' Shown while the device check has not finished. The program keeps running, so the
            ' user can click again later.
            Msg = "Please wait until an OK message..."
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        End If

    End Sub

    ''' <summary>
    ''' Does not stop anything directly. It sets a request flag that the continuous-mode loop picks
    ''' up during its DoEvents waits.
    ''' </summary>
    Private Sub cmdStopContinueMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStopContinueMode.Click

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
                ' With the error flag set, the click is ignored silently, without any message.
                If ErrorOutputFlag = 1 Then Return
                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            ' A stop request is recorded only while a loop is running. Otherwise
                            ' the flag is forced to 0, so a stale request cannot end the next run
                            ' at its first pass.
                            If FlagStartContinueMode = 1 Then
                                FlagStopContinueMode = 1
                            Else
                                FlagStopContinueMode = 0
                            End If
                        Else
                            Msg = "Now processing..."
                            Style = vbOKOnly + vbOKCancel + vbApplicationModal
                            Title = "Information"
                            Response = MsgBox(Msg, Style, Title)
                            Return
                        End If
                    Else
                        Msg = "Now processing..."
                        Style = vbOKOnly + vbOKCancel + vbApplicationModal
                        Title = "Information"
                        Response = MsgBox(Msg, Style, Title)
                        Return
                    End If
                Else
                    Msg = "Now processing..."
                    Style = vbOKOnly + vbOKCancel + vbApplicationModal
                    Title = "Information"
                    Response = MsgBox(Msg, Style, Title)
                    Return
                End If
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            Msg = "Please wait until an OK message..."
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        End If

    End Sub

    ''' <summary>
    ''' Turns the motor one 0.9 degree step forward: "1" sets the direction, then "W" and "2",
    ''' 0.4 s apart, make the step, as one pass of continuous mode does.
    ''' </summary>
    Private Sub GeometricalRightButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GeometricalRightButton.Click
        StepGeometricalAngle("1")
    End Sub

    ''' <summary>
    ''' Turns the motor one 0.9 degree step back: "Q" sets the reverse direction, as the dead band
    ''' search does.
    ''' </summary>
    Private Sub GeometricalLeftButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GeometricalLeftButton.Click
        StepGeometricalAngle("Q")
    End Sub

    ''' <summary>
    ''' One motor step in the given direction, behind the same guards and messages as
    ''' cmdStartContinueMode_Click.
    ''' </summary>
    Private Sub StepGeometricalAngle(ByVal direction As String)

        ' The same checks as the nested form in cmdStartContinueMode_Click, flattened into one
        ' chain where the first failing condition decides the outcome.
        If flagFinishCheckDevice <> 1 Then
            Msg = "Please wait until an OK message..."
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        ElseIf flagCorrectDevice <> 1 Then
            Msg = "The device is not VeriVane!"
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
            End
        ElseIf FlagStartContinueMode = 1 Or ErrorOutputFlag = 1 Then
            ' While continuous mode runs, or after an error output, a single-step click does
            ' nothing and shows no message.
            Return
        ElseIf flagStartAlready <> 0 Or flagStartSelfVerification <> 0 Or flagStartSearchDeadBand <> 0 Then
            Msg = "Now processing..."
            Style = vbOKOnly + vbOKCancel + vbApplicationModal
            Title = "Information"
            Response = MsgBox(Msg, Style, Title)
        Else
            ' Opens the port on first use, exactly as the continuous-mode loop does, so either
            ' path may be the first to open it.
            If flagOpenPortCorrectly = 1 Then
                SerialPort = cboSerialPort.Text
                SerialPort1.PortName = SerialPort
                SerialPort1.Open()
                flagOpenPortCorrectly = 0
            End If
            ' Runs synchronously. While its DoEvents waits are in progress, a second click can
            ' start a nested step, because no flag is raised here.
            TurnOneStep(direction)
        End If

    End Sub

    ''' <summary>
    ''' One motor step: the direction ("1" forward, "Q" reverse), then "W" and "2", each followed
    ''' by a 0.4 s wait during which the form stays responsive.
    ''' </summary>
    Private Sub TurnOneStep(ByVal direction As String)
        ' The order is fixed: the direction, "W", a wait, "2", and a wait. The whole call takes at
        ' least 0.8 s.
        SerialPort1.Write(direction)
        SerialPort1.Write("W")
        ' The same busy wait as in continuous mode. It spins on DoEvents until DateAndTime.Timer
        ' passes the start time plus 0.4 s.
        StartTimeTimer2 = DateAndTime.Timer
        Check400msec = StartTimeTimer2 + 0.4
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Check400msec <= DateAndTime.Timer
        SerialPort1.Write("2")
        StartTimeTimer2 = DateAndTime.Timer
        Check400msec = StartTimeTimer2 + 0.4
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Check400msec <= DateAndTime.Timer
    End Sub

    ''' <summary>
    ''' Only raises flagStopProgramm and lowers flagStartProgramm when a program run is flagged as
    ''' started. The click has no effect on continuous mode.
    ''' </summary>
    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
                If flagStartProgramm = 1 Then
                    flagStopProgramm = 1
                    flagStartProgramm = 0
                End If
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            Msg = "Please wait until an OK message..."
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        End If

    End Sub

    ''' <summary>
    ''' Closes the port only if it was opened here (flagOpenPortCorrectly 0), closes all files
    ''' opened with FileOpen through FileClose, and then terminates with End.
    ''' </summary>
    Private Sub ExitButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitButton.Click

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
                ' With the error flag set, the program ends at once, without closing the port or
                ' the files.
                If ErrorOutputFlag = 1 Then End
                If flagOpenPortCorrectly = 0 Then
                    SerialPort1.Close()
                End If
                FileClose()
                End
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            Msg = "Please wait until an OK message..."
            Style = vbOKOnly + vbCritical + vbApplicationModal
            Title = "ERROR!"
            Response = MsgBox(Msg, Style, Title)
        End If

    End Sub

    ''' <summary>
    ''' The field-change handlers share one pattern. They return silently before the device check
    ''' finishes, end the program on a wrong device, and otherwise do nothing.
    ''' </summary>
    Private Sub cboManufacturer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboManufacturer.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke in the field, so a wrong device ends the program at the first
    ''' character typed.
    ''' </summary>
    Private Sub txtSerialNumber_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSerialNumber.TextChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' The same guard as the other field handlers. It fires on each text change once the device
    ''' check is complete.
    ''' </summary>
    Private Sub txtType_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtType.TextChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other field handlers, this one shows a message box before the device check
    ''' finishes. It shows whatever Msg, Style and Title were last set by another handler.
    ''' </summary>
    Private Sub cboVerificationPlace_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboVerificationPlace.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else
            Response = MsgBox(Msg, Style, Title)
            Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' The same pattern as cboManufacturer_SelectedIndexChanged. A change before the device check
    ''' returns silently.
    ''' </summary>
    Private Sub cboOperatorName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboOperatorName.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Changing the selection does not reopen the port. The name in cboSerialPort is read only when
    ''' flagOpenPortCorrectly is 1.
    ''' </summary>
    Private Sub cboSerialPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSerialPort.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' The same guard as the other selection handlers, with no further action when the device is
    ''' correct.
    ''' </summary>
    Private Sub cboChannel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboChannel.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Fires on each edit of the offset text and applies only the shared device guard.
    ''' </summary>
    Private Sub txtOffset_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtOffset.TextChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' The same guard. Selecting a dead band value does not start the dead band search.
    ''' </summary>
    Private Sub cboDeadBand_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDeadBand.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' The last field handler, with the same silent return before the device check and End on a
    ''' wrong device.
    ''' </summary>
    Private Sub cboOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboOperation.SelectedIndexChanged

        If flagFinishCheckDevice = 1 Then
            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!"
                Style = vbOKOnly + vbCritical + vbApplicationModal
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else : Return
        End If
        If ErrorOutputFlag = 1 Then
        End If
    End Sub

End Class
