' Averages the summed position readings in aAngleTestSelfSumPosition over index ranges chosen by
' the deadband mode. It then writes each reading's difference from that average to column F of
' oSheet2 and keeps the largest and smallest difference in
' sngAngleMaxSelfDifSumPositionwithAverage and sngAngleMinSelfDifSumPositionwithAverage.
' RadioButton1 selects one range between StartExamineDeadBand and StopExamineDeadBand.
' RadioButton2 selects one or two ranges using the bounds sngDeadBandZeroPlus and
' sngDeadBandZeroMinus, the Plus/Minus start and stop indices and CounterStorageFirstData; when
' there are two ranges, each is averaged into its own factor and the two factors are combined. The
' extremes pass repeats the same branch selection, so it scans the indices the average came from,
' and every input and result is a shared form field that must be set before the call.
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the readings array, the radio buttons and the deadband and index fields. It leaves its
    ''' results in sngAverageSelfSumPositions, the max and min difference fields and
    ''' sngAngle3BitAccuracy, and it overwrites every element of
    ''' aAngleTestSelfDifSumPositionwithAverage along with rows 9 to 410 of column F.
    ''' </summary>
    Public Sub FindMaxDeviationsSelf()
        ' Starts from 0, so a mode or bound combination that no branch below matches leaves the
        ' average at 0 instead of a value from an earlier call.
        sngAverageSelfSumPositions = 0
        ' Single-range mode: one contiguous run of readings, with both end indices left out.
        If Me.RadioButton1.Checked = True Then
            '0 Degrees Deadband
            For i = StartExamineDeadBand + 1 To StopExamineDeadBand - 1
                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
            Next
            ' Divides by the number of indices the loop visited: Start = 10 and Stop = 20 give
            ' indices 11 to 19 and a divisor of 19 - 11 + 1 = 9. At least one reading must lie
            ' between them.
            sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBand - 1) - (StartExamineDeadBand + 1) + 1)
        End If
        ' Two-range mode. The blocks below are separate If statements picked by the bounds: both
        ' strictly inside (Plus not 0 and Minus not 360), Plus exactly 0, or Minus exactly 360.
        If Me.RadioButton2.Checked = True Then
            sngAverageSelfSumPositions = 0
            ' If one bound is at or below 180 and the other above 180, neither the following block
            ' nor the one for bounds above 180 runs, and the average stays 0.
            If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
                ' Both bounds at or below 180. The first case compares both deadband magnitudes,
                ' rounded by CInt (banker's rounding, so 2.5 becomes 2), with the azimuth step.
                ' With a step of 5, magnitudes 4.4 and 3.0 become 4 and 3, and one range is
                ' averaged.
                If sngDeadBandZeroPlus <= 180 And sngDeadBandZeroMinus <= 180 Then
                    'cross zero degrees
                    If CInt(System.Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(System.Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                        If Me.RadioButton2.Checked = True Then
                            ' One range from StartExamineDeadBandPlus+1 up to
                            ' StopExamineDeadBandMinus-1, with both ends left out.
                            For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            ' The divisor equals the number of visited indices:
                            ' StartExamineDeadBandPlus = 40 and StopExamineDeadBandMinus = 60 give
                            ' indices 41 to 59, which is 19 readings.
                            sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBandMinus - 1) - (StartExamineDeadBandPlus + 1) + 1)
                        End If
                    ElseIf sngDeadBandZeroPlus >= 0 And sngDeadBandZeroMinus >= 0 Or sngDeadBandZeroPlus <= 0 And sngDeadBandZeroMinus <= 0 Then
                        If Me.RadioButton2.Checked = True Then
                            ' Index 0 is not part of this first range.
                            For i = 1 To StartExamineDeadBandMinus - 1
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            ' A range whose readings sum to exactly 0 counts as empty: its factor
                            ' is 0 and no division takes place. This covers
                            ' StartExamineDeadBandMinus = 1, where the loop 1 To 0 runs no times
                            ' and the divisor would be 0.
                            If sngAverageSelfSumPositions = 0 Then
                                sngAverageSelfSumPositionsFactor1 = 0
                                sngAverageSelfSumPositions = 0
                            Else
                                ' (StartExamineDeadBandMinus-1)-1+1 reduces to
                                ' StartExamineDeadBandMinus-1, the count of indices 1 to
                                ' StartExamineDeadBandMinus-1. A value of 6 gives 5 readings.
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StartExamineDeadBandMinus - 1) - 1 + 1)
                                ' The factor keeps this range's mean, and the accumulator is then
                                ' cleared so the second range is summed from 0.
                                sngAverageSelfSumPositionsFactor1 = sngAverageSelfSumPositions
                                sngAverageSelfSumPositions = 0
                            End If
                            ' The upper limit (CounterStorageFirstData-1)-2 stops three indices
                            ' short of CounterStorageFirstData. With CounterStorageFirstData = 100
                            ' and StartExamineDeadBandPlus = 80, this visits 81 to 97.
                            For i = StartExamineDeadBandPlus + 1 To (CounterStorageFirstData - 1) - 2
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            If sngAverageSelfSumPositions = 0 Then
                                sngAverageSelfSumPositionsFactor2 = 0
                                sngAverageSelfSumPositions = 0
                            Else
                                ' The divisor counts the same indices: for the example above,
                                ' (100-3)-(80+1)+1 = 17.
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((CounterStorageFirstData - 3) - (StartExamineDeadBandPlus + 1) + 1)
                                sngAverageSelfSumPositionsFactor2 = sngAverageSelfSumPositions
                                sngAverageSelfSumPositions = 0
                            End If

                            ' Combines the two factors. If one is 0, the other is used alone; if
                            ' both are 0, the result is 0. Otherwise their plain mean is taken, so
                            ' factors 0.2 and 0.4 give 0.3 however many readings each range held.
                            If sngAverageSelfSumPositionsFactor1 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor2
                            If sngAverageSelfSumPositionsFactor2 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor1
                            If sngAverageSelfSumPositionsFactor2 <> 0 And sngAverageSelfSumPositionsFactor1 <> 0 Then sngAverageSelfSumPositions = (sngAverageSelfSumPositionsFactor1 + sngAverageSelfSumPositionsFactor2) / 2
                        End If
                    Else
                        ' Bounds of opposite sign: one range, the same as in the first case.
                        If Me.RadioButton2.Checked = True Then
                            For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            ' (StopExamineDeadBandMinus-1)-StartExamineDeadBandPlus-1+1 reduces to
                            ' StopExamineDeadBandMinus-StartExamineDeadBandPlus-1, the same count
                            ' as the first case: 40 and 60 give 19.
                            sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBandMinus - 1) - (StartExamineDeadBandPlus)-1 + 1)
                        End If
                    End If
                End If

                ' Both bounds above 180. The rounded-magnitude test repeats the one for bounds at
                ' or below 180. If it holds, one range is averaged; if not, the two ranges of the
                ' same-sign case are averaged.
                If sngDeadBandZeroPlus > 180 And sngDeadBandZeroMinus > 180 Then
                    If CInt(System.Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(System.Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                        If Me.RadioButton2.Checked = True Then
                            For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            ' Reduces to StopExamineDeadBandMinus-StartExamineDeadBandPlus-1, the
                            ' count of indices strictly between the two.
                            sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBandMinus - 1) - (StartExamineDeadBandPlus) - 1 + 1)
                        End If
                    Else
                        ' Uses the same two ranges, the same zero-sum handling and the same factor
                        ' combination as the same-sign case.
                        If Me.RadioButton2.Checked = True Then
                            For i = 1 To StartExamineDeadBandMinus - 1
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            If sngAverageSelfSumPositions = 0 Then
                                sngAverageSelfSumPositionsFactor1 = 0
                                sngAverageSelfSumPositions = 0
                            Else
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StartExamineDeadBandMinus - 1) - 1 + 1)
                                sngAverageSelfSumPositionsFactor1 = sngAverageSelfSumPositions
                                sngAverageSelfSumPositions = 0
                            End If

                            ' Same upper limit as before, three indices short of
                            ' CounterStorageFirstData.
                            For i = StartExamineDeadBandPlus + 1 To (CounterStorageFirstData - 1) - 2
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                            Next
                            If sngAverageSelfSumPositions = 0 Then
                                sngAverageSelfSumPositionsFactor2 = 0
                                sngAverageSelfSumPositions = 0
                            Else
                                sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((CounterStorageFirstData - 3) - (StartExamineDeadBandPlus + 1) + 1)
                                sngAverageSelfSumPositionsFactor2 = sngAverageSelfSumPositions
                                sngAverageSelfSumPositions = 0
                            End If

                            If sngAverageSelfSumPositionsFactor1 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor2
                            If sngAverageSelfSumPositionsFactor2 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor1
                            If sngAverageSelfSumPositionsFactor2 <> 0 And sngAverageSelfSumPositionsFactor1 <> 0 Then sngAverageSelfSumPositions = (sngAverageSelfSumPositionsFactor1 + sngAverageSelfSumPositionsFactor2) / 2
                        End If
                    End If
                End If
            End If
            ' Plus bound exactly 0. The block above is skipped in this case, so the accumulator
            ' still holds the 0 from the reset. The two ranges run from
            ' StartExamineDeadBandMinus+1 to StopExamineDeadBandMinus-1 and from
            ' StartExamineDeadBandPlus+1 to StopExamineDeadBandPlus.
            If sngDeadBandZeroPlus = 0 Then
                If Me.RadioButton2.Checked = True Then
                    For i = StartExamineDeadBandMinus + 1 To StopExamineDeadBandMinus - 1
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                    Next
                    If sngAverageSelfSumPositions = 0 Then
                        sngAverageSelfSumPositionsFactor1 = 0
                        sngAverageSelfSumPositions = 0
                    Else
                        ' The divisor reduces to
                        ' StopExamineDeadBandMinus-StartExamineDeadBandMinus-1: 10 and 15 give
                        ' indices 11 to 14, which is 4 readings.
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBandMinus - 1) - (StartExamineDeadBandMinus) - 1 + 1)
                        sngAverageSelfSumPositionsFactor1 = sngAverageSelfSumPositions
                        sngAverageSelfSumPositions = 0
                    End If

                    ' This range includes its stop index, unlike the other ranges in this method.
                    For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                    Next
                    If sngAverageSelfSumPositions = 0 Then
                        sngAverageSelfSumPositionsFactor2 = 0
                        sngAverageSelfSumPositions = 0
                    Else
                        ' Because the stop index is included, the count is
                        ' StopExamineDeadBandPlus-StartExamineDeadBandPlus: 0 and 5 give indices 1
                        ' to 5, which is 5 readings.
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions / (StopExamineDeadBandPlus - StartExamineDeadBandPlus)
                        sngAverageSelfSumPositionsFactor2 = sngAverageSelfSumPositions
                        sngAverageSelfSumPositions = 0
                    End If

                    If sngAverageSelfSumPositionsFactor1 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor2
                    If sngAverageSelfSumPositionsFactor2 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor1
                    If sngAverageSelfSumPositionsFactor2 <> 0 And sngAverageSelfSumPositionsFactor1 <> 0 Then sngAverageSelfSumPositions = (sngAverageSelfSumPositionsFactor1 + sngAverageSelfSumPositionsFactor2) / 2
                End If
            End If

            ' Minus bound exactly 360. The first range starts at index 0 and ends at
            ' StartExamineDeadBandMinus-1; the second runs from StartExamineDeadBandPlus+1 to
            ' StopExamineDeadBandMinus-1.
            If sngDeadBandZeroMinus = 360 Then
                If Me.RadioButton2.Checked = True Then
                    For i = 0 To StartExamineDeadBandMinus - 1
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                    Next
                    If sngAverageSelfSumPositions = 0 Then
                        sngAverageSelfSumPositionsFactor1 = 0
                        sngAverageSelfSumPositions = 0
                    Else
                        ' The range 0 to StartExamineDeadBandMinus-1 holds
                        ' StartExamineDeadBandMinus readings: 4 gives indices 0 to 3.
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions / (StartExamineDeadBandMinus)
                        sngAverageSelfSumPositionsFactor1 = sngAverageSelfSumPositions
                        sngAverageSelfSumPositions = 0
                    End If

                    For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions + aAngleTestSelfSumPosition(i)
                    Next
                    If sngAverageSelfSumPositions = 0 Then
                        sngAverageSelfSumPositionsFactor2 = 0
                        sngAverageSelfSumPositions = 0
                    Else
                        ' The same count as in the one-range case,
                        ' StopExamineDeadBandMinus-StartExamineDeadBandPlus-1.
                        sngAverageSelfSumPositions = sngAverageSelfSumPositions / ((StopExamineDeadBandMinus - 1) - (StartExamineDeadBandPlus)-1 + 1)
                        sngAverageSelfSumPositionsFactor2 = sngAverageSelfSumPositions
                        sngAverageSelfSumPositions = 0
                    End If

                    If sngAverageSelfSumPositionsFactor1 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor2
                    If sngAverageSelfSumPositionsFactor2 = 0 Then sngAverageSelfSumPositions = sngAverageSelfSumPositionsFactor1
                    If sngAverageSelfSumPositionsFactor2 <> 0 And sngAverageSelfSumPositionsFactor1 <> 0 Then sngAverageSelfSumPositions = (sngAverageSelfSumPositionsFactor1 + sngAverageSelfSumPositionsFactor2) / 2
                End If
            End If


        End If

        ' Recomputes all 402 entries, indices 0 to 401, against the average found above, including
        ' entries outside the examined ranges. A positive difference means the reading lies below
        ' the average.
        For i = 0 To 401
            aAngleTestSelfDifSumPositionwithAverage(i) = sngAverageSelfSumPositions - aAngleTestSelfSumPosition(i)
            ' Rows start at 9: index 0 goes to F9 and index 401 to F410.
            n = i + 9
            collum7 = "F" & n
            ' FormatNumber rounds to five decimals with a leading zero (TriState.True). The result
            ' replaces the array entry, so the extremes below are found from the same values that
            ' are written to the sheet.
            aAngleTestSelfDifSumPositionwithAverage(i) = FormatNumber(aAngleTestSelfDifSumPositionwithAverage(i), 5, TriState.True)
            oSheet2.Range(collum7).Value = aAngleTestSelfDifSumPositionwithAverage(i)
        Next

        ' Single-range extremes use the same indices as their average. Each scan starts from the
        ' range's first entry. Using >= and <= only decides which of several equal values is kept,
        ' not the value itself.
        If Me.RadioButton1.Checked = True Then
            '0 Degrees Deadband
            sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBand + 1))
            For i = StartExamineDeadBand + 1 To StopExamineDeadBand - 1

                If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                    sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                Else
                    sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                End If
            Next

            sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBand + 1))
            For i = StartExamineDeadBand + 1 To StopExamineDeadBand - 1

                If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                    sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                Else
                    sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                End If
            Next
        End If

        ' The two-range extremes repeat the averaging pass's branch selection case for case, so
        ' each scan covers exactly the ranges its average came from. In two-range mode, when no
        ' case matches, the max and min fields are not assigned here and keep the values they held
        ' before the call.
        If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
            If sngDeadBandZeroPlus <= 180 And sngDeadBandZeroMinus <= 180 Then
                'cross zero degrees
                If CInt(System.Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(System.Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    If Me.RadioButton2.Checked = True Then

                        ' One range: max and min are tracked together in a single pass, and both
                        ' start from the range's first index.
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1

                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                    End If
                ElseIf sngDeadBandZeroPlus >= 0 And sngDeadBandZeroMinus >= 0 Or sngDeadBandZeroPlus <= 0 And sngDeadBandZeroMinus <= 0 Then
                    If Me.RadioButton2.Checked = True Then

                        ' Both extremes start from StartExamineDeadBandPlus+1, the first index of
                        ' the second range, and are carried through both loops. The result
                        ' therefore covers both ranges together.
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        For i = 1 To StartExamineDeadBandMinus - 1

                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                        ' Same upper limit as the averaging loop, three indices short of
                        ' CounterStorageFirstData.
                        For i = StartExamineDeadBandPlus + 1 To (CounterStorageFirstData - 1) - 2
                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                    End If
                Else
                    ' Bounds of opposite sign: one range, the same as in the first case.
                    If Me.RadioButton2.Checked = True Then

                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1

                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next


                    End If
                End If
            End If

            ' Bounds above 180: the same rounded-magnitude test and the same ranges as in the
            ' averaging pass.
            If sngDeadBandZeroPlus > 180 And sngDeadBandZeroMinus > 180 Then
                If CInt(System.Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(System.Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    If Me.RadioButton2.Checked = True Then

                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1

                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                    End If
                Else
                    If Me.RadioButton2.Checked = True Then

                        ' This variant starts both extremes from index 1, the first index of the
                        ' first range.
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(1)
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(1)
                        For i = 1 To StartExamineDeadBandMinus - 1

                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                        ' The second range, carried on from the extremes of the first loop.
                        For i = StartExamineDeadBandPlus + 1 To (CounterStorageFirstData - 1) - 2
                            If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                            End If

                            If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                            Else
                                sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                            End If
                        Next

                    End If
                End If
            End If
        End If


        ' Plus bound exactly 0: the two ranges of the matching averaging block.
        If sngDeadBandZeroPlus = 0 Then
            If Me.RadioButton2.Checked = True Then
                ' Both extremes start from the first index of the first range.
                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandMinus + 1))
                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandMinus + 1))
                For i = StartExamineDeadBandMinus + 1 To StopExamineDeadBandMinus - 1
                    If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                    End If

                    If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                    End If
                Next
                ' The stop index is included, matching the averaging loop for this range.
                For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus
                    If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                    End If

                    If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                    End If
                Next
            End If
        End If

        ' Minus bound exactly 360: the first range starts at index 0. Both extremes start from
        ' StartExamineDeadBandPlus+1, the beginning of the second range, and are carried through
        ' both loops.
        If sngDeadBandZeroMinus = 360 Then
            If Me.RadioButton2.Checked = True Then
                sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage((StartExamineDeadBandPlus + 1))
                For i = 0 To StartExamineDeadBandMinus - 1
                    If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                    End If

                    If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                    End If
                Next
                ' Second range, strictly between StartExamineDeadBandPlus and
                ' StopExamineDeadBandMinus.
                For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                    If aAngleTestSelfDifSumPositionwithAverage(i) >= sngAngleMaxSelfDifSumPositionwithAverage Then
                        sngAngleMaxSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMaxSelfDifSumPositionwithAverage = sngAngleMaxSelfDifSumPositionwithAverage
                    End If

                    If aAngleTestSelfDifSumPositionwithAverage(i) <= sngAngleMinSelfDifSumPositionwithAverage Then
                        sngAngleMinSelfDifSumPositionwithAverage = aAngleTestSelfDifSumPositionwithAverage(i)
                    Else
                        sngAngleMinSelfDifSumPositionwithAverage = sngAngleMinSelfDifSumPositionwithAverage
                    End If
                Next
            End If
        End If

        ' Set to the same constant on every call, whichever branch ran above.
        sngAngle3BitAccuracy = 1.0557184
    End Sub


End Class
