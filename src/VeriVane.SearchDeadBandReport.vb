' Works out a wind vane's dead band from two recorded sweeps, decides PASS or FAIL against
' sngOffset, and writes a summary sheet and a results sheet. The form-level arrays for the right
' and inverse sweeps are scanned for samples where the vane reading jumps or sits at exactly 0 or
' 360. The geometrical angles of those samples give the two dead-band edges, which are shown in
' txtDeadBandPlus and txtDeadBandMinus and stored with SaveSetting. The texts are then turned back
' into step windows, and the largest deviations outside those windows decide Status. After
' FindSlopeOffsetFullVerification runs, labels and values go into oSheet1 and oSheet2, so the
' sweep arrays and both sheet references must be set before the call.
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Security
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; everything it reads and leaves behind lives in
    ''' shared fields, the form's controls, the settings store and the two sheets. The fold steps
    ''' below rewrite entries of aDeviationRightSearchDeadBand and aDeviationInverseSearchDeadBand
    ''' in place, so any code reading those arrays afterwards sees the folded values.
    ''' </summary>
    Public Sub FillGeneralDataSearchDeadBand()

        ' A set ErrorOutputFlag makes the method return before it touches any field, text box,
        ' setting or sheet.
        If ErrorOutputFlag = 1 Then
            Exit Sub
        End If

        ' j counts collected dead-band samples. Both search loops append at j, so the
        ' inverse-sweep samples follow the right-sweep ones in the same two arrays.
        j = 0
        n = 0
        ' Clearing all 406 slots keeps values from an earlier run out of this one. Index 0 matters
        ' most: it is read as a seed below even when no sample was collected, and then it starts
        ' at 0.
        For i = 0 To 405
            aDeadBandValues(i) = 0
            aDeadBandGeometricalValues(i) = 0
        Next i

        ' A non-zero flagStopProgramm skips the whole analysis. FindSlopeOffsetFullVerification
        ' and the sheet writing after this block still run, using whatever values the fields
        ' already hold.
        If flagStopProgramm = 0 Then
            'Find Dead Band right direction from 0 to 180 degrees
            'This means tha the windvane stops in this rotation degrees
            'Exactly the same returns for the inverse direction
            'So i believe thaw windvane per dead band value can stop more than two times from 0 to 360 degrees
            For i = 1 To 399 Step 1
                'This means tha the windvane stops in this rotation degrees
                'Exactly the same returns for the inverse direction
                'So i believe thaw windvane per dead band value can stop more than two times from 0 to 360 degrees
                If aGeometricalStylitisAngleTestSearchDeadBand(i) < (aGeometricalStylitisAngleTestSearchDeadBand(i - 1) - 2) Or aGeometricalStylitisAngleTestSearchDeadBand(i) = 0 Or aGeometricalStylitisAngleTestSearchDeadBand(i) = 360 Then
                    ' A right-sweep sample qualifies when its reading falls more than 2 degrees
                    ' below the previous one, or is exactly 0 or 360. For example, 359 followed by
                    ' 1 qualifies because 1 < 357. Starting at 1 keeps i - 1 in range, and index
                    ' 400 is never examined. Every later decision uses the geometrical angle
                    ' stored alongside the reading.
                    aDeadBandValues(j) = aGeometricalStylitisAngleTestSearchDeadBand(i)
                    aDeadBandGeometricalValues(j) = aGeometricalVaneAngleTestSearchDeadBand(i)
                    j = j + 1
                Else
                End If
            Next i
            'If j is greater than 350 the windvane has stopped too often in the right direction, so it seems to be damaged.
            If j > 350 Then
                ' More than 350 qualifying right-sweep samples out of 399 is treated as a damaged
                ' vane. The user gets a modal critical message and flagErrorWindVane is set. The
                ' method then returns before the inverse scan, the settings,
                ' FindSlopeOffsetFullVerification and the sheets.
                Msg = "Please check your windvane! Maybe it is damaged."       ' Define message.
                Style = vbCritical
                Title = "ERROR!"
                Response = MsgBox(Msg, Style, Title)    ' Display message.
                flagErrorWindVane = 1
                Exit Sub

            End If
            'Find Dead Band inverse direction from 0 to 180 degrees
            For i = 1 To 399 Step 1
                ' Mirror rule for the inverse sweep, where readings fall as the vane turns. A rise
                ' of more than 2 degrees over the previous sample, or an exact 0 or 360, is
                ' appended after the right-sweep samples.
                If aGeometricalStylitisAngleTestSearchDeadBandInverse(i) > (aGeometricalStylitisAngleTestSearchDeadBandInverse(i - 1) + 2) Or aGeometricalStylitisAngleTestSearchDeadBandInverse(i) = 0 Or aGeometricalStylitisAngleTestSearchDeadBandInverse(i) = 360 Then
                    aDeadBandValues(j) = aGeometricalStylitisAngleTestSearchDeadBandInverse(i)
                    aDeadBandGeometricalValues(j) = aGeometricalVaneAngleTestSearchDeadBandInverse(i)
                    j = j + 1
                Else
                End If
            Next i


            'Dead Band plus is the aGeometricalVaneAngle for stylitis=0
            k = 0
            ' sngDeadBandZeroPlus becomes the largest geometrical angle from 0 to 180 among the j
            ' samples. It stays 0 when every such sample is 0 or none exists, and the cases below
            ' test for that 0. With j = 0 the bound i is -1, so the loop body never runs.
            sngDeadBandZeroPlus = 0
            i = j - 1
            For k = 0 To i
                'Here the zero but only for right direction
                If aDeadBandGeometricalValues(k) >= 0 And aDeadBandGeometricalValues(k) <= 180 Then
                    If aDeadBandGeometricalValues(k) >= sngDeadBandZeroPlus Then
                        sngDeadBandZeroPlus = aDeadBandGeometricalValues(k)
                    End If
                End If
                If k = i Then Exit For
            Next k

            'Dead Band minus is the aGeometricalVaneAngle for stylitis=360
            sngDeadBandZeroMinus = 360
            ' sngDeadBandZeroMinus becomes the smallest geometrical angle above 180 and up to 360,
            ' or stays 360 if there is none. For example, samples at 2, 3, 357 and 358 give
            ' ZeroPlus = 3 and ZeroMinus = 357.
            i = j - 1
            For k = 0 To i
                If aDeadBandGeometricalValues(k) > 180 And aDeadBandGeometricalValues(k) <= 360 Then
                    If aDeadBandGeometricalValues(k) <= sngDeadBandZeroMinus Then
                        sngDeadBandZeroMinus = aDeadBandGeometricalValues(k)
                    End If
                End If
                If k = i Then Exit For
            Next k

            ' Lower edge missing, upper edge found. Both values are then taken over all collected
            ' samples by absolute value: the largest becomes MaxValue and the smallest becomes
            ' MinValue. Ties go to the later sample because the tests use >= and <=.
            If sngDeadBandZeroPlus = 0 And sngDeadBandZeroMinus <> 360 Then
                'Case that start dead band degrees = 0
                sngDeadBandZeroMinusMaxValue = aDeadBandGeometricalValues(0)
                i = j - 1
                For k = 0 To i

                    If Math.Abs(aDeadBandGeometricalValues(k)) >= Math.Abs(sngDeadBandZeroMinusMaxValue) Then
                        sngDeadBandZeroMinusMaxValue = aDeadBandGeometricalValues(k)
                    Else
                        sngDeadBandZeroMinusMaxValue = sngDeadBandZeroMinusMaxValue
                    End If
                    If k = i Then Exit For
                Next k
                'Find the min degrees before minimum windvane value (Min windvane value is 2 (close to 0). This measurement occur when anemometer is not moving.
                'In this case i want that windvane returns the min value in zero position. This means that the windvane is in the min value between 2 degrees (is very close to zero). So in zero degrees the windvane returns the min is value from -2 to zero
                sngDeadBandZeroMinusMinValue = aDeadBandGeometricalValues(0)
                ' The smallest absolute angle over all samples, seeded with sample 0. Sample 0
                ' still holds 0 when nothing was collected.
                i = j - 1
                For k = 0 To i

                    If Math.Abs(aDeadBandGeometricalValues(k)) <= Math.Abs(sngDeadBandZeroMinusMinValue) Then
                        sngDeadBandZeroMinusMinValue = aDeadBandGeometricalValues(k)
                    Else
                        sngDeadBandZeroMinusMinValue = sngDeadBandZeroMinusMinValue
                    End If
                    If k = i Then Exit For
                Next k

                ' When the smallest value is 0 and the largest is 360, the minimum is searched
                ' again, skipping zero entries. The seed is still sample 0, so if that sample is
                ' itself 0, no non-zero value can satisfy abs <= 0 and the result stays 0.
                If sngDeadBandZeroMinusMinValue = 0 And sngDeadBandZeroMinusMaxValue = 360 Then
                    'Case if min windvane value is zero degrees
                    sngDeadBandZeroMinusMinValue = aDeadBandGeometricalValues(0)
                    i = j - 1
                    For k = 0 To i

                        If Math.Abs(aDeadBandGeometricalValues(k)) <= Math.Abs(sngDeadBandZeroMinusMinValue) And Math.Abs(aDeadBandGeometricalValues(k)) <> 0 Then
                            sngDeadBandZeroMinusMinValue = aDeadBandGeometricalValues(k)
                        Else
                            sngDeadBandZeroMinusMinValue = sngDeadBandZeroMinusMinValue
                        End If
                        If k = i Then Exit For
                    Next k
                Else
                End If


            End If

            'Case that end dead band degrees = 360
            If sngDeadBandZeroMinus = 360 And sngDeadBandZeroPlus <> 0 Then
                ' Upper edge missing, lower edge found: every sample above 180 is exactly 360, or
                ' none exists. The same absolute-value maximum and minimum over all samples fill
                ' the Plus pair.
                sngDeadBandZeroPlusMaxValue = aDeadBandGeometricalValues(0)
                i = j - 1
                For k = 0 To i

                    If Math.Abs(aDeadBandGeometricalValues(k)) >= Math.Abs(sngDeadBandZeroPlusMaxValue) Then
                        sngDeadBandZeroPlusMaxValue = aDeadBandGeometricalValues(k)
                    Else
                        sngDeadBandZeroPlusMaxValue = sngDeadBandZeroPlusMaxValue
                    End If
                    If k = i Then Exit For
                Next k


                sngDeadBandZeroPlusMinValue = aDeadBandGeometricalValues(0)
                i = j - 1
                For k = 0 To i

                    If Math.Abs(aDeadBandGeometricalValues(k)) <= Math.Abs(sngDeadBandZeroPlusMinValue) Then
                        sngDeadBandZeroPlusMinValue = aDeadBandGeometricalValues(k)
                    Else
                        sngDeadBandZeroPlusMinValue = sngDeadBandZeroPlusMinValue
                    End If
                    If k = i Then Exit For
                Next k

            End If

            ' Both edges found. The plus edge is shown as its angle, and the minus edge as its
            ' distance below sngDegress360.
            If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
                'Print deadbands at CalFormVane
                txtDeadBandPlus.Text = "+" & sngDeadBandZeroPlus
                ' The subtraction converts the two CStr results back to numbers. For example, if
                ' sngDegress360 is 360 and the edge is 357, the result is 3 and the text becomes
                ' "-3". sngDeadBandZeroMinus now holds this distance rather than the angle, so
                ' every later test of it against 360 sees the distance.
                sngDeadBandZeroMinus = CStr(sngDegress360) - CStr(sngDeadBandZeroMinus)
                txtDeadBandMinus.Text = "-" & sngDeadBandZeroMinus
                strDeadBandMinus = txtDeadBandMinus.Text
                strDeadBandPlus = txtDeadBandPlus.Text



                ' Each of the three display blocks checks RadioButton2. Their conditions together
                ' cover every combination of the two edges, so the RadioButton2 tests further down
                ' find it checked.
                RadioButton2.Checked = True
                RadioButton1.Checked = False

                ' SaveSetting stores both texts, signs included, in the per-user Visual Basic
                ' settings area of the registry, under application VeriVane and section General
                ' Data.
                SaveSetting("VeriVane", "General Data", "DeadBandMinus", strDeadBandMinus)
                SaveSetting("VeriVane", "General Data", "DeadBandPlus", strDeadBandPlus)

            End If

            ' Lower edge missing. The pair from the absolute-value search is shown, both texts
            ' with a + sign. That pair is computed in this call only when the upper edge was found
            ' as well.
            If sngDeadBandZeroPlus = 0 Then

                'Print deadbands at CalFormVane
                txtDeadBandPlus.Text = "+" & sngDeadBandZeroMinusMaxValue
                txtDeadBandMinus.Text = "+" & sngDeadBandZeroMinusMinValue
                strDeadBandMinus = txtDeadBandMinus.Text
                strDeadBandPlus = txtDeadBandPlus.Text


                RadioButton2.Checked = True
                RadioButton1.Checked = False

                SaveSetting("VeriVane", "General Data", "DeadBandMinus", strDeadBandMinus)
                SaveSetting("VeriVane", "General Data", "DeadBandPlus", strDeadBandPlus)
            End If

            ' Upper edge missing: the Plus pair is shown the same way. When both edges are
            ' missing, this block runs after the previous one, and its texts and saved settings
            ' replace those written there.
            If sngDeadBandZeroMinus = 360 Then

                'Print deadbands at CalFormVane
                txtDeadBandPlus.Text = "+" & sngDeadBandZeroPlusMaxValue
                txtDeadBandMinus.Text = "+" & sngDeadBandZeroPlusMinValue
                strDeadBandMinus = txtDeadBandMinus.Text
                strDeadBandPlus = txtDeadBandPlus.Text


                RadioButton2.Checked = True
                RadioButton1.Checked = False

                SaveSetting("VeriVane", "General Data", "DeadBandMinus", strDeadBandMinus)
                SaveSetting("VeriVane", "General Data", "DeadBandPlus", strDeadBandPlus)
            End If

            'Case that start dead band degrees <> 0
            If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
                ' The texts are read back and converted to numbers by assignment, for example "+3"
                ' gives 3 and "-3" gives -3. Each edge is then turned into a whole number of
                ' azimuth steps: at 0.9 degrees per step, 3 degrees is 3.33, which becomes 3
                ' steps.
                If RadioButton2.Checked = True Then
                    strDeadBandPlus = txtDeadBandPlus.Text
                    strDeadBandMinus = txtDeadBandMinus.Text

                    DeadBandDegreesPlus = strDeadBandPlus
                    ' CInt rounds halves to the even integer, so 2.5 steps becomes 2. When the
                    ' rounded edge is below one step size, nothing is excluded and the window runs
                    ' from 0 to CounterStorageFirstData - 2. Otherwise it starts that many steps
                    ' in and stops that many steps short of CounterStorageFirstData - 2.
                    StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandPlus = 0
                        StopExamineDeadBandPlus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandPlus = StepsDeadBandPlus
                        StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                    End If

                    DeadBandDegreesMinus = strDeadBandMinus
                    ' Same conversion for the minus edge. Math.Abs drops its leading minus sign
                    ' before the step count is formed.
                    StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandMinus = 0
                        StopExamineDeadBandMinus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandMinus = StepsDeadBandMinus
                        StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                    End If


                End If
                'Find Deviation For Right Search From StepsDeadBand To 400
                If RadioButton2.Checked = True Then
                    ' Right-sweep maximum by absolute value, from one sample past the plus start
                    ' to one before the minus stop. This leaves out samples inside either band.
                    ' Ties go to the later index and the sign is kept.
                    sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(StartExamineDeadBandPlus + 1)
                    For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1 Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBand) Then
                            sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(i)
                        Else
                            sngDeviationMaxRightSearchDeadBand = sngDeviationMaxRightSearchDeadBand
                        End If
                    Next i
                End If
                'Find Deviation For Inverse Search From StepsDeadBand To 400
                If RadioButton2.Checked = True Then
                    ' Inverse-sweep maximum over the crossed window: from past the minus start to
                    ' before the plus stop.
                    sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(StartExamineDeadBandMinus + 1)
                    For i = StartExamineDeadBandMinus + 1 To StopExamineDeadBandPlus - 1 Step 1
                        If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
                            sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(i)
                        Else
                            sngDeviationMaxInverseSearchDeadBand = sngDeviationMaxInverseSearchDeadBand
                        End If
                    Next i
                End If

            End If

            'Case that start dead band degrees = 0 THE WINDVANE RETURNS 0 FOR RIGHT AND LEFT DIRECTION
            If sngDeadBandZeroPlus = 0 Then

                ' Lower edge missing. The plus window always stops at CounterStorageFirstData - 2,
                ' whatever the step count.
                If RadioButton2.Checked = True Then
                    strDeadBandPlus = txtDeadBandPlus.Text
                    strDeadBandMinus = txtDeadBandMinus.Text

                    DeadBandDegreesPlus = strDeadBandPlus
                    StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandPlus = 0
                        StopExamineDeadBandPlus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandPlus = StepsDeadBandPlus
                        StopExamineDeadBandPlus = CounterStorageFirstData - 2
                    End If

                    DeadBandDegreesMinus = strDeadBandMinus
                    StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandMinus = 0
                        StopExamineDeadBandMinus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandMinus = 0
                        ' Unlike the other cases, a minus edge of at least one step gives a window
                        ' from 0 to its step count. It covers only the leading samples instead of
                        ' trimming both ends.
                        StopExamineDeadBandMinus = StepsDeadBandMinus

                    End If

                End If

                'Find Deviation For Right Search From StepsDeadBand To 400
                If RadioButton2.Checked = True Then
                    ' Right sweep: the maximum is first taken over the minus window, unfolded. It
                    ' then continues over the plus window after that window is folded.
                    sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(StartExamineDeadBandMinus)
                    'This is for the windvane right direction from 0 to 360
                    For i = StartExamineDeadBandMinus To StopExamineDeadBandMinus - 1 Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBand) Then
                            sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(i)
                        Else
                            sngDeviationMaxRightSearchDeadBand = sngDeviationMaxRightSearchDeadBand
                        End If
                    Next i
                    'here find the real deviation for windvane without dead band
                    'sngDeviationMaxRightSearchDeadBand is the first value of deviation without deadband
                    For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus Step 1
                        ' Deviations of 180 degrees or more in absolute value are replaced in the
                        ' array by 360 minus that value, so -357 becomes 3 and the sign is lost.
                        ' The 12 to 388 search further down reads these folded entries.
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= 180 Then
                            aDeviationRightSearchDeadBand(i) = 360 - Math.Abs(aDeviationRightSearchDeadBand(i))
                        End If
                    Next i
                    ' Continues from the minus-window maximum, so the result is the largest
                    ' absolute deviation across both windows.
                    For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBand) Then
                            sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(i)
                        Else
                            sngDeviationMaxRightSearchDeadBand = sngDeviationMaxRightSearchDeadBand
                        End If
                    Next i
                End If

                'Find Deviation For Inverse Search From StepsDeadBand To 400
                'This is for inverse direction of windvane from 0 to 360
                If RadioButton2.Checked = True Then
                    ' The inverse array is read at mirrored indices 400 - k. For example, a minus
                    ' window of 0 to 3 covers indices 398 to 400.
                    sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(400 - StopExamineDeadBandMinus + 1)
                    For i = 400 - StopExamineDeadBandMinus + 1 To 400 - StartExamineDeadBandMinus Step 1
                        If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
                            sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(i)
                        Else
                            sngDeviationMaxInverseSearchDeadBand = sngDeviationMaxInverseSearchDeadBand
                        End If
                    Next i
                End If
                ' These inverse-sweep steps sit outside the RadioButton2 test. They fold, then
                ' search, the mirrored plus window; a window of 3 to 398 maps to indices 2 to 396.
                For i = 400 - StopExamineDeadBandPlus To 400 - StartExamineDeadBandPlus - 1 Step 1
                    If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= 180 Then
                        aDeviationInverseSearchDeadBand(i) = 360 - Math.Abs(aDeviationInverseSearchDeadBand(i))
                    End If
                Next i
                For i = 400 - StopExamineDeadBandPlus To 400 - StartExamineDeadBandPlus - 1 Step 1
                    If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
                        sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(i)
                    Else
                        sngDeviationMaxInverseSearchDeadBand = sngDeviationMaxInverseSearchDeadBand
                    End If
                Next i

            End If


            'Case that start dead band degrees = 360 THE WINDVANE RETURNS 360 FOR LEFT DIRECTION AND 0 FOR RIGHT DIRECTION


            If sngDeadBandZeroMinus = 360 Then

                ' Upper edge missing: the windows are set as in the both-edges case. When both
                ' edges are missing, this block runs after the lower-edge block and its maxima
                ' replace those found there. The folds made there stay in the arrays.
                If RadioButton2.Checked = True Then
                    strDeadBandPlus = txtDeadBandPlus.Text
                    strDeadBandMinus = txtDeadBandMinus.Text

                    DeadBandDegreesPlus = strDeadBandPlus
                    StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandPlus = 0
                        StopExamineDeadBandPlus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandPlus = StepsDeadBandPlus
                        StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                    End If

                    DeadBandDegreesMinus = strDeadBandMinus
                    StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                    If CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                        StartExamineDeadBandMinus = 0
                        StopExamineDeadBandMinus = CounterStorageFirstData - 2
                    Else
                        StartExamineDeadBandMinus = StepsDeadBandMinus
                        StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                    End If

                End If


                'Find Deviation For Right Search From StepsDeadBand To 400
                If RadioButton2.Checked = True Then
                    ' Right sweep: samples before the minus start are folded first. The maximum,
                    ' seeded from the first sample past the plus start, then runs over those
                    ' samples and over everything after the plus start up to index 400. Indices
                    ' from the minus start through the plus start are not examined.
                    For i = 0 To StartExamineDeadBandMinus - 1 Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= 180 Then
                            aDeviationRightSearchDeadBand(i) = 360 - Math.Abs(aDeviationRightSearchDeadBand(i))
                        End If
                    Next i
                    sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(StartExamineDeadBandPlus + 1)
                    For i = 0 To StartExamineDeadBandMinus - 1 Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBand) Then
                            sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(i)
                        Else
                            sngDeviationMaxRightSearchDeadBand = sngDeviationMaxRightSearchDeadBand
                        End If
                    Next i
                    For i = StartExamineDeadBandPlus + 1 To 400 Step 1
                        If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBand) Then
                            sngDeviationMaxRightSearchDeadBand = aDeviationRightSearchDeadBand(i)
                        Else
                            sngDeviationMaxRightSearchDeadBand = sngDeviationMaxRightSearchDeadBand
                        End If
                    Next i


                End If

                'Find Deviation For Inverse Search From StepsDeadBand To 400
                If RadioButton2.Checked = True Then
                    ' Inverse sweep: an unfolded maximum over 0 to StopPlus - 1 comes first. The
                    ' tail after the minus stop, up to 400, is then folded and joins the same
                    ' maximum.
                    sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(0)

                    For i = 0 To StopExamineDeadBandPlus - 1 Step 1
                        If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
                            sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(i)
                        Else
                            sngDeviationMaxInverseSearchDeadBand = sngDeviationMaxInverseSearchDeadBand
                        End If
                    Next i
                    For i = StopExamineDeadBandMinus + 1 To 400 Step 1
                        If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= 180 Then
                            aDeviationInverseSearchDeadBand(i) = 360 - Math.Abs(aDeviationInverseSearchDeadBand(i))
                        End If
                    Next i

                    For i = StopExamineDeadBandMinus + 1 To 400 Step 1
                        If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
                            sngDeviationMaxInverseSearchDeadBand = aDeviationInverseSearchDeadBand(i)
                        Else
                            sngDeviationMaxInverseSearchDeadBand = sngDeviationMaxInverseSearchDeadBand
                        End If
                    Next i

                End If

            End If

            'Global max deviationm so max deviation for right and inverse search
            'Here the values of Deviation don't have Dead Band, because i have used the Start and Stop Examine Parameters.
            'So, me max deviationm is in real zeros degrees.
            'Vane Verification must be pass if max deviationm is not greater than the accepted offset.
            If Math.Abs(sngDeviationMaxRightSearchDeadBand) <= sngOffset And Math.Abs(sngDeviationMaxInverseSearchDeadBand) <= sngOffset Then
                ' PASS requires both maxima, by absolute value, to be no larger than sngOffset; a
                ' value equal to sngOffset still passes.
                Status = "PASS"
            Else
                Status = "FAIL"
            End If

            'Find Maximum Deviation From 10 To 350 Degrees

            If RadioButton2.Checked = True Then
                ' The 12 to 388 maxima are taken after the folds above, so folded entries count
                ' with their folded values. Both searches are seeded at index 12, keep the sign
                ' and give ties to the later index.
                sngDeviationMaxRightSearchDeadBandFrom10To350Degrees = aDeviationRightSearchDeadBand(12)
                'This is for windvane right direction from 0 to 360
                For i = 12 To 388 Step 1
                    If Math.Abs(aDeviationRightSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxRightSearchDeadBandFrom10To350Degrees) Then
                        sngDeviationMaxRightSearchDeadBandFrom10To350Degrees = aDeviationRightSearchDeadBand(i)
                    Else
                        sngDeviationMaxRightSearchDeadBandFrom10To350Degrees = sngDeviationMaxRightSearchDeadBandFrom10To350Degrees
                    End If
                Next i

                sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees = aDeviationInverseSearchDeadBand(12)
                'THIS IS FOR WINDVANE INVERSE DIRECTION FROM 0 TO 360
                For i = 12 To 388 Step 1
                    If Math.Abs(aDeviationInverseSearchDeadBand(i)) >= Math.Abs(sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees) Then
                        sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees = aDeviationInverseSearchDeadBand(i)
                    Else
                        sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees = sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees
                    End If
                Next i
            End If
        End If

        ' Reached on every path except the two early returns, including when flagStopProgramm
        ' skipped the analysis. FactorA, FactorB, sngMaxDeviationAfterSlopeAndOffset, NewStatus
        ' and MaxExpandedUncertainty are written only after this call returns.
        FindSlopeOffsetFullVerification()

        ' Summary sheet: each label goes in column A, and its value in column B of the same row.
        oSheet1.Range("A8").Value = "Report Name:"
        oSheet1.Range("A9").Value = "Report Description:"
        oSheet1.Range("A10").Value = "FullVerification Place:"

        oSheet1.Range("A17").Value = "Manufacturer:"
        oSheet1.Range("A18").Value = "Type:"
        oSheet1.Range("A19").Value = "Description:"

        oSheet1.Range("A28").Value = "Item Status:"
        oSheet1.Range("A35").Value = "Next FullVerification Date:"

        oSheet1.Range("A37").Value = "VeriVane version:"
        oSheet1.Range("B37").Value = VeriVaneVersion

        oSheet1.Range("A30").Value = "Slope (10-350 Deg):"
        oSheet1.Range("A31").Value = "Offset (10-350 Deg):"
        oSheet1.Range("A32").Value = "Max Deviation After S & O:"
        oSheet1.Range("A33").Value = "New Item Status:"

        oSheet1.Range("A12").Value = "FullVerification Date:"
        oSheet1.Range("A13").Value = "Time Start:"
        oSheet1.Range("A14").Value = "Time Stop:"
        oSheet1.Range("A15").Value = "Report Number:"
        oSheet1.Range("A21").Value = "Item Serial Number:"
        oSheet1.Range("A22").Value = "Operator:"
        oSheet1.Range("A23").Value = "Operation:"
        oSheet1.Range("A24").Value = "Max Deviation Accepted:"
        oSheet1.Range("A25").Value = "Dead Band:"

        oSheet1.Range("A27").Value = "Max Deviation Before S & O:"

        oSheet1.Range("B8").Value = "CalForm Vane FullVerification"
        oSheet1.Range("B9").Value = "Typical FullVerification Test"
        oSheet1.Range("B10").Value = VerificationPlace

        oSheet1.Range("B17").Value = Manufacturer
        oSheet1.Range("B18").Value = [Type]
        ' Fixed description text rather than a field.
        oSheet1.Range("B19").Value = "Ανεμοδείκτης"


        'Here we have the max global deviation
        If Math.Abs(sngDeviationMaxRightSearchDeadBand) <= Math.Abs(sngDeviationMaxInverseSearchDeadBand) Then
            ' B27 gets whichever maximum is larger in absolute value, sign kept. A tie goes to the
            ' inverse sweep.
            oSheet1.Range("B27").Value = sngDeviationMaxInverseSearchDeadBand
        Else
            oSheet1.Range("B27").Value = sngDeviationMaxRightSearchDeadBand
        End If

        oSheet1.Range("B28").Value = Status
        oSheet1.Range("B35").Value = NextCalDate
        ' Status and NewStatus are the only value cells here set bold with palette colour index 3.
        oSheet1.Range("B28").Font.Bold = True
        oSheet1.Range("B28").Font.ColorIndex = 3

        oSheet1.Range("B30").Value = FactorA
        oSheet1.Range("B31").Value = FactorB
        oSheet1.Range("B32").Value = sngMaxDeviationAfterSlopeAndOffset

        oSheet1.Range("B33").Value = NewStatus
        oSheet1.Range("B33").Font.Bold = True
        oSheet1.Range("B33").Font.ColorIndex = 3

        oSheet1.Range("A34").Value = "Max Uncertainty (10-350 Deg):"
        oSheet1.Range("B34").Value = MaxExpandedUncertainty

        oSheet1.Range("B12").Value = RunDate
        oSheet1.Range("B13").Value = StartTime
        oSheet1.Range("B14").Value = StopTime
        oSheet1.Range("B15").Value = ReportNumber

        oSheet1.Range("B21").Value = SerialNumberVane

        oSheet1.Range("B22").Value = OperatorName
        oSheet1.Range("B23").Value = "Continuous"
        oSheet1.Range("B24").Value = sngOffset
        ' The dead band is reported as From the minus text To the plus text, using the strings set
        ' in the display blocks; the both-edges case gives e.g. From -3 To +2. B26 has no matching
        ' label in column A.
        oSheet1.Range("B26").Value = "To " & strDeadBandPlus
        oSheet1.Range("B25").Value = "From " & strDeadBandMinus

        'Sheet2 Results

        oSheet2.Range("A5").Value = "All measurements in Degrees"

        ' Results sheet: row 8 holds headings and row 9 the single maxima. Only the headings of
        ' the per-sample columns are written by this method.
        oSheet2.Range("A8").Value = "Geometrical Value "
        oSheet2.Range("B8").Value = "VaneValue (Right Direction) "
        oSheet2.Range("G8").Value = "Geometrical Value (Inverse Direction) "
        oSheet2.Range("H8").Value = "VaneValue (Inverse Direction) "

        oSheet2.Range("C8").Value = "Deviation (Right Direction) "
        oSheet2.Range("I8").Value = "Deviation (Inverse Direction) "

        oSheet2.Range("D8").Value = "Max Deviation (Right Direction) "
        oSheet2.Range("J8").Value = "Max Deviation (Inverse Direction) "

        oSheet2.Range("D9").Value = sngDeviationMaxRightSearchDeadBand
        oSheet2.Range("J9").Value = sngDeviationMaxInverseSearchDeadBand

        oSheet2.Range("F8").Value = "Max Deviation (Right Direction) From10To350 Degrees "
        oSheet2.Range("L8").Value = "Max Deviation (Inverse Direction) From10To350 Degrees "

        oSheet2.Range("F9").Value = sngDeviationMaxRightSearchDeadBandFrom10To350Degrees
        oSheet2.Range("L9").Value = sngDeviationMaxInverseSearchDeadBandFrom10To350Degrees

        oSheet2.Range("M8").Value = "DeadBand "

        ' M9 and M10 repeat the dead-band range written to B25 and B26 of the summary sheet.
        oSheet2.Range("M9").Value = "From " & strDeadBandMinus
        oSheet2.Range("M10").Value = "To " & strDeadBandPlus


        ' Only the Slope and Offset labels are placed here. This method writes no value next to
        ' either one.
        oSheet2.Range("M11").Value = "Slope "

        oSheet2.Range("M13").Value = "Offset "
        'After Slope and Offset we have:
        oSheet2.Range("N8").Value = "VaneValue (Right Direction)After Slope and Offset "
        oSheet2.Range("O8").Value = "Deviation (Right Direction) After Slope and Offset "
        oSheet2.Range("P8").Value = "Max Deviation (Right Direction) From10To350 Degrees After Slope and Offset"

        oSheet2.Range("E8").Value = "Uncertainty (Right Direction) "
        oSheet2.Range("K8").Value = "Uncertainty (Inverse Direction) "

        'Font Bold....
        oSheet2.Range("A5").Font.Bold = True
        ' Bold and size 10 go on every heading cell written above. The row 9 values keep the
        ' sheet's own format.
        oSheet2.Range("B8").Font.Bold = True
        oSheet2.Range("A8").Font.Bold = True
        oSheet2.Range("C8").Font.Bold = True
        oSheet2.Range("D8").Font.Bold = True
        oSheet2.Range("E8").Font.Bold = True
        oSheet2.Range("F8").Font.Bold = True
        oSheet2.Range("G8").Font.Bold = True
        oSheet2.Range("H8").Font.Bold = True
        oSheet2.Range("I8").Font.Bold = True
        oSheet2.Range("J8").Font.Bold = True
        oSheet2.Range("M8").Font.Bold = True
        oSheet2.Range("K8").Font.Bold = True
        oSheet2.Range("L8").Font.Bold = True




        oSheet2.Range("M11").Font.Bold = True

        oSheet2.Range("M13").Font.Bold = True


        oSheet2.Range("N8").Font.Bold = True
        oSheet2.Range("O8").Font.Bold = True
        oSheet2.Range("P8").Font.Bold = True


        oSheet2.Range("M11").Font.Size = 10

        oSheet2.Range("M13").Font.Size = 10
        oSheet2.Range("N8").Font.Size = 10
        oSheet2.Range("O8").Font.Size = 10
        oSheet2.Range("P8").Font.Size = 10

        oSheet2.Range("A5").Font.Size = 10
        oSheet2.Range("B8").Font.Size = 10
        oSheet2.Range("A8").Font.Size = 10
        oSheet2.Range("C8").Font.Size = 10
        oSheet2.Range("D8").Font.Size = 10
        oSheet2.Range("E8").Font.Size = 10
        oSheet2.Range("F8").Font.Size = 10
        oSheet2.Range("G8").Font.Size = 10
        oSheet2.Range("H8").Font.Size = 10
        oSheet2.Range("I8").Font.Size = 10
        oSheet2.Range("J8").Font.Size = 10
        oSheet2.Range("M8").Font.Size = 10
        oSheet2.Range("K8").Font.Size = 10
        oSheet2.Range("L8").Font.Size = 10


        ' Column A rows 8 to 35 and row 37 are italic and size 10, including rows 11, 16, 20, 26
        ' and 29, which get no label in this method.
        oSheet1.Range("A8").Font.Italic = True
        oSheet1.Range("A9").Font.Italic = True
        oSheet1.Range("A10").Font.Italic = True
        oSheet1.Range("A11").Font.Italic = True
        oSheet1.Range("A12").Font.Italic = True
        oSheet1.Range("A13").Font.Italic = True
        oSheet1.Range("A14").Font.Italic = True
        oSheet1.Range("A15").Font.Italic = True
        oSheet1.Range("A16").Font.Italic = True
        oSheet1.Range("A17").Font.Italic = True
        oSheet1.Range("A18").Font.Italic = True
        oSheet1.Range("A19").Font.Italic = True
        oSheet1.Range("A20").Font.Italic = True
        oSheet1.Range("A21").Font.Italic = True
        oSheet1.Range("A22").Font.Italic = True
        oSheet1.Range("A23").Font.Italic = True
        oSheet1.Range("A24").Font.Italic = True
        oSheet1.Range("A25").Font.Italic = True
        oSheet1.Range("A26").Font.Italic = True
        oSheet1.Range("A27").Font.Italic = True
        oSheet1.Range("A28").Font.Italic = True
        oSheet1.Range("A29").Font.Italic = True
        oSheet1.Range("A30").Font.Italic = True
        oSheet1.Range("A31").Font.Italic = True
        oSheet1.Range("A32").Font.Italic = True
        oSheet1.Range("A33").Font.Italic = True
        oSheet1.Range("A34").Font.Italic = True
        oSheet1.Range("A35").Font.Italic = True
        oSheet1.Range("A37").Font.Italic = True

        oSheet1.Range("A8").Font.Size = 10
        oSheet1.Range("A9").Font.Size = 10
        oSheet1.Range("A10").Font.Size = 10
        oSheet1.Range("A11").Font.Size = 10
        oSheet1.Range("A12").Font.Size = 10
        oSheet1.Range("A13").Font.Size = 10
        oSheet1.Range("A14").Font.Size = 10
        oSheet1.Range("A15").Font.Size = 10
        oSheet1.Range("A16").Font.Size = 10
        oSheet1.Range("A17").Font.Size = 10
        oSheet1.Range("A18").Font.Size = 10
        oSheet1.Range("A19").Font.Size = 10
        oSheet1.Range("A20").Font.Size = 10
        oSheet1.Range("A21").Font.Size = 10
        oSheet1.Range("A22").Font.Size = 10
        oSheet1.Range("A23").Font.Size = 10
        oSheet1.Range("A24").Font.Size = 10
        oSheet1.Range("A25").Font.Size = 10
        oSheet1.Range("A26").Font.Size = 10
        oSheet1.Range("A27").Font.Size = 10
        oSheet1.Range("A28").Font.Size = 10
        oSheet1.Range("A29").Font.Size = 10
        oSheet1.Range("A30").Font.Size = 10
        oSheet1.Range("A31").Font.Size = 10
        oSheet1.Range("A32").Font.Size = 10
        oSheet1.Range("A33").Font.Size = 10
        oSheet1.Range("A34").Font.Size = 10
        oSheet1.Range("A35").Font.Size = 10
        oSheet1.Range("A37").Font.Size = 10


    End Sub
End Class
