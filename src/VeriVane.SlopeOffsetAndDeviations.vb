' Fits a least-squares line and finds the largest signed deviation, working entirely on shared
' fields. The fit takes the aGeometricalStylitisAngleTestSearchDeadBand samples as x and the
' aGeometricalVaneAngleTestSearchDeadBand samples as y, over a fixed window of 402 samples. It
' writes the slope, the offset, fitted values, residuals and the worst residual to oSheet2, then
' sets NewStatus. The deviation search picks index ranges of aDeviationTest from the dead-band
' fields and the radio buttons, and leaves its result in sngDeviationMax. It may also rewrite
' entries of aDeviationTest in place.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO.Directory
Imports System.IO.DirectoryInfo
Imports System.io.FileInfo
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms
Imports System.Windows

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sums accumulate across calls, so each call clears every array slot and all totals before
    ''' filling them again.
    ''' </summary>
    Sub FindSlopeOffsetFullVerification()
        For i = 0 To 401 Step 1
            aXi(i) = Nothing
            aYi(i) = Nothing
            aXiIn2(i) = Nothing
            aYiIn2(i) = Nothing
            aXiYi(i) = Nothing
            SumXi = Nothing
            SumYi = Nothing
            SumXiIn2 = Nothing
            SumYiIn2 = Nothing
            SumXiYi = Nothing
            AverageXi = Nothing
            AverageYi = Nothing
            FactorA = Nothing
            FactorB = Nothing
        Next
        For i = 0 To 401 Step 1
            aXi(i) = aGeometricalStylitisAngleTestSearchDeadBand(i)
            aYi(i) = aGeometricalVaneAngleTestSearchDeadBand(i)
        Next
        For i = 0 To 401 Step 1
            aXiIn2(i) = aXi(i) ^ 2
            aYiIn2(i) = aYi(i) ^ 2
            aXiYi(i) = aXi(i) * aYi(i)
        Next
        ' Indices 12 to 388 inclusive are 377 samples, which is why 377 serves as the count below;
        ' changing this window means changing all four uses of 377.
        For i = 12 To 388 Step 1
            SumXi = SumXi + aXi(i)
            SumYi = SumYi + aYi(i)
            SumXiIn2 = SumXiIn2 + aXiIn2(i)
            SumYiIn2 = SumYiIn2 + aYiIn2(i)
            SumXiYi = SumXiYi + aXiYi(i)
        Next
        AverageXi = SumXi / 377
        AverageYi = SumYi / 377
        ' Slope = (n·Σxy − Σx·Σy) / (n·Σx² − (Σx)²). If every x in the window is equal, the
        ' denominator is zero.
        FactorA = 377 * SumXiYi - (SumXi * SumYi)
        FactorA = FactorA / (377 * SumXiIn2 - (SumXi) ^ 2)
        ' The intercept is (Σy − slope·Σx) / n, so the line passes through the mean point of the
        ' window.
        FactorB = (SumYi - FactorA * SumXi) / 377

        ' The offset goes to M14 and the slope to M12.
        oSheet2.Range("M14").Value = FactorB
        oSheet2.Range("M12").Value = FactorA

        ' Fitted values and residuals are written for all 402 samples, not just the window. Row n
        ' = 9 + i, so i = 0 lands in N9/O9 and i = 401 in N410/O410.
        For i = 0 To 401 Step 1
            aNewAngleMeasuredRightDirection(i) = FactorA * aXi(i) + FactorB
            n = 9 + i
            collum15 = "N" & n
            oSheet2.Range(collum15).Value = aNewAngleMeasuredRightDirection(i)
            ' Residual = measured − fitted. For example, with slope 1.01, offset −0.5, x = 100 and
            ' y = 100.2, the fitted value is 100.5 and the residual is −0.3.
            aNewAngleMeasuredRightDirectionDeviation(i) = aYi(i) - aNewAngleMeasuredRightDirection(i)
            collum16 = "O" & n
            oSheet2.Range(collum16).Value = aNewAngleMeasuredRightDirectionDeviation(i)
        Next
        ' The search is seeded from the first window sample and keeps the sign of the winner.
        ' Because it uses >=, a later residual of equal size replaces an earlier one, so −2
        ' followed by +2 keeps +2.
        sngMaxDeviationAfterSlopeAndOffset = aNewAngleMeasuredRightDirectionDeviation(12)
        For i = 12 To 388 Step 1
            If Math.Abs(aNewAngleMeasuredRightDirectionDeviation(i)) >= Math.Abs(sngMaxDeviationAfterSlopeAndOffset) Then
                sngMaxDeviationAfterSlopeAndOffset = aNewAngleMeasuredRightDirectionDeviation(i)
            Else
                sngMaxDeviationAfterSlopeAndOffset = sngMaxDeviationAfterSlopeAndOffset
            End If
        Next i
        oSheet2.Range("P9").Value = sngMaxDeviationAfterSlopeAndOffset
        ' The worst residual passes when its magnitude is within sngOffset; for example, −0.4
        ' passes against an sngOffset of 0.5.
        If Math.Abs(sngMaxDeviationAfterSlopeAndOffset) <= sngOffset Then
            NewStatus = "PASS"
        Else
            NewStatus = "FAIL"
        End If
    End Sub

    ''' <summary>
    ''' Sets sngDeviationMax to the signed aDeviationTest value of largest magnitude inside the
    ''' examined range or ranges. The ranges depend on where the dead-band zero points lie and on
    ''' which radio button is checked; each later block that runs overwrites the earlier result.
    ''' </summary>
    Sub FindMaxDeviations()
        'Determine the maximum deviation from 0 - 360 degrees
        ''''''''''''''''First pass for maximum and minimum deviation from 0-360 azimuth
        If RadioButton1.Checked = True Then
            ' With one dead band, only the samples strictly between its start and stop indices are
            ' examined.
            sngDeviationMax = aDeviationTest(StartExamineDeadBand + 1)
            For i = StartExamineDeadBand + 1 To StopExamineDeadBand - 1
                If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
            Next i
        End If

        ''''''For the case of there being 2 dead bands
        If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
            ' Both zero points at or below 180 degrees. When both dead-band widths round below one
            ' azimuth step, a single contiguous range from the plus band to the minus band is
            ' scanned.
            If sngDeadBandZeroPlus <= 180 And sngDeadBandZeroMinus <= 180 Then
                ' CInt rounds to the nearest integer, with halves going to even, so a width of 2.5
                ' counts as 2.
                If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    If RadioButton2.Checked = True Then
                        sngDeviationMax = aDeviationTest(StartExamineDeadBandPlus + 1)
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                    End If

                ElseIf (sngDeadBandZeroPlus >= 0 And sngDeadBandZeroMinus >= 0) Or (sngDeadBandZeroPlus <= 0 And sngDeadBandZeroMinus <= 0) Then
                    If RadioButton2.Checked = True Then
                        ' Values of 180 or more in magnitude are folded to 360 − |value|; for
                        ' example, −350 becomes 10, which also turns the sign positive. The fold
                        ' changes aDeviationTest itself.
                        For i = 1 To StartExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= 180 Then
                                aDeviationTest(i) = 360 - Math.Abs(aDeviationTest(i))
                            End If
                        Next i
                        sngDeviationMax = aDeviationTest(StartExamineDeadBandPlus + 1)
                        For i = 1 To StartExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                        ' This scan stops three samples before CounterStorageFirstData.
                        For i = StartExamineDeadBandPlus + 1 To CounterStorageFirstData - 1 - 2
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                    End If
                Else
                    If RadioButton2.Checked = True Then
                        sngDeviationMax = aDeviationTest(StartExamineDeadBandPlus + 1)
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                    End If
                End If
            End If
            ' Both zero points above 180 degrees. If one zero point is at or below 180 and the
            ' other above, neither block runs, and sngDeviationMax keeps whatever value it already
            ' had.
            If sngDeadBandZeroPlus > 180 And sngDeadBandZeroMinus > 180 Then
                If CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth And CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth Then
                    If RadioButton2.Checked = True Then
                        sngDeviationMax = aDeviationTest(StartExamineDeadBandPlus + 1)
                        For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                    End If
                Else
                    If RadioButton2.Checked = True Then
                        ' This branch seeds from index 1 and scans two ranges without folding
                        ' values past 180 first.
                        sngDeviationMax = aDeviationTest(1)
                        For i = 1 To StartExamineDeadBandMinus - 1
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                        For i = StartExamineDeadBandPlus + 1 To CounterStorageFirstData - 1 - 2
                            If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                        Next i
                    End If
                End If
            End If
        End If

        '''For the case of the dead band zero is on the zero mark
        If sngDeadBandZeroPlus = 0 Then
            ' The minus-side range is scanned before folding, so the fold below affects only the
            ' plus-side range.
            If RadioButton2.Checked = True Then
                sngDeviationMax = aDeviationTest(StartExamineDeadBandMinus + 1)
                For i = StartExamineDeadBandMinus + 1 To StopExamineDeadBandMinus - 1
                    If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                Next i
                'Calculate the deviations on the negative side
                For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus
                    If Math.Abs(aDeviationTest(i)) >= 180 Then
                        aDeviationTest(i) = 360 - Math.Abs(aDeviationTest(i))
                    End If
                Next i
                For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandPlus
                    If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                Next i
            End If
        End If

        ' This can also run when sngDeadBandZeroPlus is 0; since it comes last, its result
        ' replaces the one above.
        If sngDeadBandZeroMinus = 360 Then
            If RadioButton2.Checked = True Then
                'Calculate the deviations on the negative side
                For i = 0 To StartExamineDeadBandMinus - 1
                    ' Folding starts at index 0 here, and the seed is taken from just after the
                    ' plus dead band, which this fold does not touch.
                    If Math.Abs(aDeviationTest(i)) >= 180 Then
                        aDeviationTest(i) = 360 - Math.Abs(aDeviationTest(i))
                    End If
                Next i
                sngDeviationMax = aDeviationTest(StartExamineDeadBandPlus + 1)
                For i = 0 To StartExamineDeadBandMinus - 1
                    If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                Next i
                For i = StartExamineDeadBandPlus + 1 To StopExamineDeadBandMinus - 1
                    If Math.Abs(aDeviationTest(i)) >= Math.Abs(sngDeviationMax) Then sngDeviationMax = aDeviationTest(i) Else sngDeviationMax = sngDeviationMax
                Next i
            End If
        End If
    End Sub

End Class
