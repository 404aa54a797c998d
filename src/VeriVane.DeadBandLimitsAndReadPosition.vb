Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System
Imports System.IO.Ports
Imports VB = Microsoft.VisualBasic

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the signed deviation with the largest magnitude between the first sample whose
    ''' geometric angle reaches 10 degrees and the last sample before it reaches 350. RadioButton1
    ''' searches only inside StartExamineDeadBand..StopExamineDeadBand, while RadioButton2 searches
    ''' the whole store from 1 to CounterStorageFirstData - 2.
    ''' </summary>
    Sub FindMaxDeviationsFrom10To350Degrees()
        flagFind10Degrees = 0
        flagFind350Degrees = 0
        Index10Degrees = 0
        Index350Degrees = 0

        If RadioButton1.Checked = True Then
            For i = StartExamineDeadBand + 1 To StopExamineDeadBand - 1
                ' The flag latches on the first sample reaching 10, so later samples cannot move
                ' Index10Degrees. Until one is found, the index falls back to the first sample in
                ' range.
                If flagFind10Degrees = 0 Then
                    If Math.Abs(aGeometricalVaneAngleTest(i)) >= 10 Then
                        Index10Degrees = i
                        flagFind10Degrees = 1
                    Else
                        Index10Degrees = StartExamineDeadBand + 1
                        flagFind10Degrees = 0

                    End If

                End If

                ' A sample at or above 350 also passes the 10-degree test, so Index10Degrees is
                ' always set at or before this point. If the same sample reaches both,
                ' Index350Degrees ends one below Index10Degrees, the j loop is empty and the seed
                ' value stays the result.
                If flagFind350Degrees = 0 Then
                    If Math.Abs(aGeometricalVaneAngleTest(i)) >= 350 Then
                        ' The minus one keeps the end index on the last sample still below 350.
                        Index350Degrees = i - 1
                        flagFind350Degrees = 1
                    Else
                        Index350Degrees = StopExamineDeadBand - 1
                        flagFind350Degrees = 0

                    End If

                End If
            Next i

            ' Seeding with the first sample of the window means the result is never left at a
            ' value from an earlier run.
            sngDeviationMaxFrom10To350Degrees = aDeviationTest(Index10Degrees)


            ' Both indices stay zero only when the i loop never ran, that is when the dead-band
            ' window holds no samples.
            If (Index10Degrees = 0 And Index350Degrees = 0) Then
                sngDeviationMaxFrom10To350Degrees = aDeviationTest(StartExamineDeadBand + 1)
            Else

                For j = Index10Degrees To Index350Degrees
                    ' Using >= means a later sample of equal magnitude replaces an earlier one.
                    ' The stored value keeps its sign.
                    If Math.Abs(aDeviationTest(j)) >= Math.Abs(sngDeviationMaxFrom10To350Degrees) Then
                        sngDeviationMaxFrom10To350Degrees = aDeviationTest(j)

                    Else
                        sngDeviationMaxFrom10To350Degrees = sngDeviationMaxFrom10To350Degrees

                    End If
                Next j

            End If

        End If

        If RadioButton2.Checked = True Then
            ' This mode ignores the plus and minus limits computed in FindLimitsDeadBand and scans
            ' the full store.
            For i = 1 To CounterStorageFirstData - 2
                If flagFind10Degrees = 0 Then
                    If Math.Abs(aGeometricalVaneAngleTest(i)) >= 10 Then
                        Index10Degrees = i
                        flagFind10Degrees = 1
                    Else
                        Index10Degrees = 1
                        flagFind10Degrees = 0

                    End If

                End If

                If flagFind350Degrees = 0 Then
                    If Math.Abs(aGeometricalVaneAngleTest(i)) >= 350 Then
                        Index350Degrees = i - 1
                        flagFind350Degrees = 1
                    Else
                        Index350Degrees = CounterStorageFirstData - 2
                        flagFind350Degrees = 0

                    End If

                End If
            Next i

            sngDeviationMaxFrom10To350Degrees = aDeviationTest(Index10Degrees)


            If (Index10Degrees = 0 And Index350Degrees = 0) Then
                sngDeviationMaxFrom10To350Degrees = aDeviationTest(1)
            Else

                For j = Index10Degrees To Index350Degrees
                    If Math.Abs(aDeviationTest(j)) >= Math.Abs(sngDeviationMaxFrom10To350Degrees) Then
                        sngDeviationMaxFrom10To350Degrees = aDeviationTest(j)

                    Else
                        sngDeviationMaxFrom10To350Degrees = sngDeviationMaxFrom10To350Degrees

                    End If
                Next j

            End If

        End If

    End Sub
    ''' <summary>
    ''' Turns the dead-band settings into sample index limits. The step count is CInt(|degrees| /
    ''' sngStepDegreesAzimuth), which rounds to the nearest whole step; for example, 5 degrees at a
    ''' 0.5-degree step gives 10 steps. CSng throws if the text is empty or not a number.
    ''' </summary>
    Sub FindLimitsDeadBand()

        'find limit for dead band
        If RadioButton2.Checked = True Then

            'get the deadband angle of input textbox
            strDeadBandPlus = txtDeadBandPlus.Text
            strDeadBandMinus = txtDeadBandMinus.Text


            'the system uses " , " as the CurrencyDecimalSeparator
            If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                ' CSng parses with the current culture, so whichever separator the operator typed
                ' is rewritten to the culture's currency decimal separator. Under a "," culture,
                ' "2.5" becomes "2,5" and parses as 2.5.
                strDeadBandPlus = Replace(strDeadBandPlus, ".", ",") ' as " . " represents decimal separator
                strDeadBandMinus = Replace(strDeadBandMinus, ".", ",") ' as " . " represents decimal separator

            End If

            'the system uses " . " as the CurrencyDecimalSeparator
            If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                strDeadBandPlus = Replace(strDeadBandPlus, ",", ".") ' as " . " represents decimal separator
                strDeadBandMinus = Replace(strDeadBandMinus, ",", ".") ' as " . " represents decimal separator

            End If

            'convert dead band from string to single
            sngDeadBandZeroPlus = CSng(strDeadBandPlus)
            sngDeadBandZeroMinus = CSng(strDeadBandMinus)

        End If

        ' A minus limit of 0 and a plus limit of 360 are folded onto the same boundary, so the
        ' branches below can test for the band touching zero. With RadioButton1 these checks see
        ' whatever values the last RadioButton2 call left behind.
        If sngDeadBandZeroMinus = 0 Then
            sngDeadBandZeroMinus = 360
        End If

        If sngDeadBandZeroPlus = 360 Then
            sngDeadBandZeroPlus = 0
        End If

        ' Neither limit sits on the zero boundary, so both sides are trimmed symmetrically from
        ' each end.
        If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
            If RadioButton2.Checked = True Then

                'get the deadband angle of input textbox
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text

                'the system uses " , " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",") ' as " . " represents decimal separator

                End If

                'the system uses " . " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".") ' as " . " represents decimal separator

                End If

                'convert dead band from string to single
                sngDeadBandZeroPlus = CSng(strDeadBandPlus)
                sngDeadBandZeroMinus = CSng(strDeadBandMinus)

                DeadBandDegreesPlus = CSng(strDeadBandPlus)
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus
                    ' For example, with CounterStorageFirstData = 722 and 10 steps, the window is
                    ' 10..710.
                    StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                End If

                DeadBandDegreesMinus = CSng(strDeadBandMinus)
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandMinus = StepsDeadBandMinus
                    StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                End If

            End If
        End If

        ' This branch and the one at 360 are not exclusive. When the plus limit is 0 and the minus
        ' limit is 360, both run and the later one's values are kept.
        If sngDeadBandZeroPlus = 0 Then
            If RadioButton2.Checked = True Then

                'get the deadband angle of input textbox
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text

                'the system uses " , " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",") ' as " . " represents decimal separator

                End If

                'the system uses " . " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".") ' as " . " represents decimal separator

                End If

                DeadBandDegreesPlus = CSng(strDeadBandPlus)
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus

                    ' With the plus side on zero, only the start is trimmed and the stop stays at
                    ' the end of the store.
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                End If

                DeadBandDegreesMinus = CSng(strDeadBandMinus)
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    ' Here the minus window runs from the first sample up to its step count
                    ' instead of being trimmed from both ends.
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = StepsDeadBandMinus
                End If

            End If

        End If

        If sngDeadBandZeroMinus = 360 Then
            If RadioButton2.Checked = True Then

                'get the deadband angle of input textbox
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text

                'the system uses " , " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",") ' as " . " represents decimal separator

                End If

                'the system uses " . " as the CurrencyDecimalSeparator
                If Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".") ' as " . " represents decimal separator
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".") ' as " . " represents decimal separator

                End If

                DeadBandDegreesPlus = CSng(strDeadBandPlus)
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus
                    StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                End If

                DeadBandDegreesMinus = CSng(strDeadBandMinus)
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                'limits for dead band. It is dead band for the Primary R or V

                'check whether the number of degrees not equal to zero
                If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandMinus = StepsDeadBandMinus
                    StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                End If

            End If
        End If


        If RadioButton1.Checked = True Then
            'get the deadband angle of combo box
            strDeadBandDegrees = cboDeadBand.Text

            'convert dead band from string to single
            DeadBandDegrees = CSng(strDeadBandDegrees)

            'calculate the steps for dead band 
            StepsDeadBand = CInt(Math.Abs(DeadBandDegrees) / sngStepDegreesAzimuth)

            'limits for dead band. It is dead band for the Primary R or V

            'check whether the number of degrees not equal to zero
            If Math.Abs(DeadBandDegrees) < sngStepDegreesAzimuth Then
                StartExamineDeadBand = 0
                StopExamineDeadBand = CounterStorageFirstData - 2
            Else
                StartExamineDeadBand = StepsDeadBand
                StopExamineDeadBand = CounterStorageFirstData - StepsDeadBand - 2
            End If

        End If


    End Sub
    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being set. Changes made
    ''' before the device check finishes are ignored.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        If flagFinishCheckDevice = 1 Then

            If flagCorrectDevice = 1 Then
            Else
                ' End stops the whole application at once, so nothing after the message box runs.
                Msg = "The device is not VeriVane!" ' Define message.
                Style = vbOKOnly + vbCritical ' Define buttons.
                Title = "ERROR!"	' Define title.
                ' Display message.
                Response = MsgBox(Msg, Style, Title)

                End

            End If
        Else
            Exit Sub
        End If

        If ErrorOutputFlag = 1 Then
        End If

    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        ' Same gate as RadioButton1: ignored until the device check finishes, and the application
        ' ends if the device is wrong.
        If flagFinishCheckDevice = 1 Then

            If flagCorrectDevice = 1 Then
            Else
                Msg = "The device is not VeriVane!" ' Define message.
                Style = vbOKOnly + vbCritical ' Define buttons.
                Title = "ERROR!"	' Define title.
                ' Display message.
                Response = MsgBox(Msg, Style, Title)

                End

            End If
        Else
            Exit Sub
        End If

        If ErrorOutputFlag = 1 Then
        End If

    End Sub

    '/// <summary>
    '/// Display a message in the List Box.
    '/// </summary>
    '/// <param name="DisplayMessage"></param>
    '/// <remarks>
    '/// The OutputList is used to display messages to the user.
    '/// </remarks>
    Private Sub Display(ByVal DisplayMessage As String)
        ' Add the input string to the output list box.
        Me.OutputList.Items.Add(DisplayMessage)
        'Automatically scroll to the bottom of the list box. 
        'Make the last item in the list the selected item.
        Me.OutputList.SelectedIndex = (Me.OutputList.Items.Count - 1)
    End Sub

    '/// <summary>
    '/// Read the measured angle.
    '/// </summary>

    Private Sub cmdReadPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadPosition.Click

        ' A read is allowed only after the device check has finished, the device was accepted, no
        ' error is pending, and no run, self-verification or dead-band search is in progress.
        If flagFinishCheckDevice = 1 Then

            If flagCorrectDevice = 1 Then

                'Possibility of Error or OK message
                If ErrorOutputFlag = 1 Then
                    Exit Sub
                End If

                If flagStartAlready = 0 Then
                    If flagStartSelfVerification = 0 Then
                        If flagStartSearchDeadBand = 0 Then
                            flagError = 0
                            ' The channel comes from the combo box text, so an empty selection is
                            ' caught here before anything is sent to the module.
                            Channel = cboChannel.Text

                            If Channel = "" Then
                                Msg = "You must choose channel!" ' Define message.
                                Style = vbOKOnly + vbCritical ' Define buttons.
                                Title = "Error"  ' Define title.
                                ' Display message.
                                Response = MsgBox(Msg, Style, Title)

                                ' Clearing flagOKConfigure marks the configuration as not ready
                                ' after an empty channel.
                                flagError = 1
                                flagOKConfigure = 0
                                Exit Sub

                            Else

                                ' Channels 3 to 8 each map to one command character. Any other
                                ' text leaves ChannelSend as it was from the previous read.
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
                                ' The module is switched to continuous voltage and binary mode on
                                ' every click, before the read call.
                                Set_DLP_Module_Continuous_Voltage()

                                Set_DLP_Module_Binary_Mode()

                                Measure_DLP_Module_ReadPosition() 'Read measured angle

                                Display(" ")

                                ' The value shown is the MeasuredValue left after the read call
                                ' above.
                                Display("The measured angle is " & MeasuredValue & " degrees.")

                                Display("--------------------------------------------------------------------------------------------------")
                            End If

                        Else
                            ' The Response from OK or Cancel is not checked, so either button just
                            ' returns to the form.
                            Msg = "Now processing..." ' Define message.
                            Style = vbOKCancel ' Define buttons.
                            Title = "Information"  ' Define title.
                            ' Display message.
                            Response = MsgBox(Msg, Style, Title)

                        End If

                    Else
                        Msg = "Now processing..." ' Define message.
                        Style = vbOKCancel ' Define buttons.
                        Title = "Information"  ' Define title.
                        ' Display message.
                        Response = MsgBox(Msg, Style, Title)

                    End If

                Else
                    Msg = "Now processing..." ' Define message.
                    Style = vbOKCancel ' Define buttons.
                    Title = "Information"  ' Define title.
                    ' Display message.
                    Response = MsgBox(Msg, Style, Title)

                End If

            Else
                Msg = "The device is not VeriVane!" ' Define message.
                Style = vbOKOnly + vbCritical ' Define buttons.
                Title = "ERROR!"	' Define title.
                ' Display message.
                Response = MsgBox(Msg, Style, Title)

                End

            End If
        Else
            ' Reads are refused until the device check has finished and reported OK.
            Msg = "Please wait until an OK message..." ' Define message.
            Style = vbOKOnly + vbCritical ' Define buttons.
            Title = "ERROR!"	' Define title.
            ' Display message.
            Response = MsgBox(Msg, Style, Title)

            Exit Sub
        End If

    End Sub


End Class
