' Turns the operator's dead-band settings into step counts and start/stop indices that bound a
' range of stored azimuth samples, and sends single-character commands over SerialPort1 to switch
' a DLP module's mode. FindLimitsDeadBandSelf reads either a plus/minus pair (RadioButton2) or one
' symmetric value (RadioButton1), converts degrees to steps with sngStepDegreesAzimuth and writes
' the results into shared form fields. It depends on sngStepDegreesAzimuth and
' CounterStorageFirstData being set before it runs. The two mode methods return at once when
' ErrorOutputFlag or flagStopProgramm is 1, and otherwise clear pending input before and between
' their writes.
Imports System.Globalization
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

#Region "Dead Band Limits Self"
    Public Sub FindLimitsDeadBandSelf()
        If Me.RadioButton2.Checked = True Then
            strDeadBandPlus = txtDeadBandPlus.Text
            strDeadBandMinus = txtDeadBandMinus.Text
            ' Swaps '.' and ',' so that whichever separator the user typed becomes the one the
            ' current culture's currency format uses, before the implicit string-to-Single
            ' conversion, which reads the current culture.
            If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                strDeadBandPlus = Replace(strDeadBandPlus, ".", ",")
                strDeadBandMinus = Replace(strDeadBandMinus, ".", ",")
            End If
            If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                strDeadBandPlus = Replace(strDeadBandPlus, ",", ".")
                strDeadBandMinus = Replace(strDeadBandMinus, ",", ".")
            End If
            sngDeadBandZeroPlus = strDeadBandPlus
            sngDeadBandZeroMinus = strDeadBandMinus
        End If
        ' 0 and 360 degrees are the same azimuth, so a minus limit of 0 becomes 360 and a plus
        ' limit of 360 becomes 0; each boundary can then be tested against a single value. If
        ' RadioButton2 is unchecked, these tests act on whatever values an earlier call left.
        If sngDeadBandZeroMinus = 0 Then
            sngDeadBandZeroMinus = 360
        End If
        If sngDeadBandZeroPlus = 360 Then
            sngDeadBandZeroPlus = 0
        End If
        ' General case, with neither limit on the 0/360 boundary: each side trims its own step
        ' count from both ends of the sample range.
        If sngDeadBandZeroPlus <> 0 And sngDeadBandZeroMinus <> 360 Then
            If Me.RadioButton2.Checked = True Then
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",")
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",")
                End If
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".")
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".")
                End If
                sngDeadBandZeroPlus = strDeadBandPlus
                sngDeadBandZeroMinus = strDeadBandMinus
                DeadBandDegreesPlus = strDeadBandPlus
                ' Degrees become whole steps, and CInt rounds half to even. For example, 9 degrees
                ' with a 1.8-degree step gives 5 steps; with CounterStorageFirstData = 200 the
                ' window runs from 5 to 193.
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                ' Degrees are rounded to an integer before the comparison, so 0.4 degrees with a
                ' 1.8-degree step gives CInt 0, which leaves the full window from 0 to
                ' CounterStorageFirstData - 2.
                If (CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus
                    StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                End If
                DeadBandDegreesMinus = strDeadBandMinus
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                If (CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandMinus = StepsDeadBandMinus
                    StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                End If
            End If
        End If
        ' Plus limit at zero: the plus window is trimmed only at its start, and the minus window
        ' runs from 0 up to its own step count. For example, a minus limit of 9 degrees at 1.8
        ' degrees per step gives a window of 0 to 5.
        If sngDeadBandZeroPlus = 0 Then
            If Me.RadioButton2.Checked = True Then
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",")
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",")
                End If
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".")
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".")
                End If
                DeadBandDegreesPlus = strDeadBandPlus
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                If (CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                End If
                DeadBandDegreesMinus = strDeadBandMinus
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                If (CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = StepsDeadBandMinus
                End If
            End If
        End If
        ' Minus limit at 360 uses the same windows as the general case. When the plus limit is
        ' also 0, both this block and the one above run, and the values set here are the ones that
        ' remain.
        If sngDeadBandZeroMinus = 360 Then
            If Me.RadioButton2.Checked = True Then
                strDeadBandPlus = txtDeadBandPlus.Text
                strDeadBandMinus = txtDeadBandMinus.Text
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ".", ",")
                    strDeadBandMinus = Replace(strDeadBandMinus, ".", ",")
                End If
                If CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    strDeadBandPlus = Replace(strDeadBandPlus, ",", ".")
                    strDeadBandMinus = Replace(strDeadBandMinus, ",", ".")
                End If
                DeadBandDegreesPlus = strDeadBandPlus
                StepsDeadBandPlus = CInt(Math.Abs(DeadBandDegreesPlus) / sngStepDegreesAzimuth)
                If (CInt(Math.Abs(DeadBandDegreesPlus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandPlus = 0
                    StopExamineDeadBandPlus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandPlus = StepsDeadBandPlus
                    StopExamineDeadBandPlus = CounterStorageFirstData - StepsDeadBandPlus - 2
                End If
                DeadBandDegreesMinus = strDeadBandMinus
                StepsDeadBandMinus = CInt(Math.Abs(DeadBandDegreesMinus) / sngStepDegreesAzimuth)
                If (CInt(Math.Abs(DeadBandDegreesMinus)) < sngStepDegreesAzimuth) Then
                    StartExamineDeadBandMinus = 0
                    StopExamineDeadBandMinus = CounterStorageFirstData - 2
                Else
                    StartExamineDeadBandMinus = StepsDeadBandMinus
                    StopExamineDeadBandMinus = CounterStorageFirstData - StepsDeadBandMinus - 2
                End If
            End If
        End If
        ' Symmetric mode takes one value from the combo box with no separator swap, so its text
        ' must already use the separator the current culture expects.
        If Me.RadioButton1.Checked = True Then
            strDeadBandDegrees = cboDeadBand.Text
            DeadBandDegrees = strDeadBandDegrees
            ' Same degrees-to-steps rule as the paired limits: one step count trims both ends of
            ' the window alike.
            StepsDeadBand = CInt(Math.Abs(DeadBandDegrees) / sngStepDegreesAzimuth)
            If (CInt(Math.Abs(DeadBandDegrees)) < sngStepDegreesAzimuth) Then
                StartExamineDeadBand = 0
                StopExamineDeadBand = CounterStorageFirstData - 2
            Else
                StartExamineDeadBand = StepsDeadBand
                StopExamineDeadBand = CounterStorageFirstData - StepsDeadBand - 2
            End If
        End If
    End Sub
#End Region
#Region "DLP-Module Binary Mode"
    Public Sub Set_DLP_Module_Binary_Mode()
        ' Both guards skip all serial traffic once an error has been reported or a stop has been
        ' requested.
        If ErrorOutputFlag = 1 Then Exit Sub
        If flagStopProgramm = 1 Then Exit Sub
        ' Clears whatever the module has already sent, so that later reads see only replies to
        ' these writes. strReadFirstBuffer is overwritten on each read, so only the last read is
        ' kept.
        strReadFirstBuffer = SerialPort1.ReadExisting
        'Sendet das ordinary character \ = 92 in beliebiger Kombination
        'erste \
        SerialPort1.Write("\")
        'zweite \
        strReadFirstBuffer = SerialPort1.ReadExisting
        ' Three backslashes go out in total, with the input buffer cleared between them.
        SerialPort1.Write("\")
        'dritte \
        strReadFirstBuffer = SerialPort1.ReadExisting
        SerialPort1.Write("\")
        'vierte \
        strReadFirstBuffer = SerialPort1.ReadExisting
    End Sub
#End Region


#Region "DLP-Module Continuous Mode"
    Public Sub Set_DLP_Module_Continuous_Voltage()
        If ErrorOutputFlag = 1 Then Exit Sub
        If flagStopProgramm = 1 Then Exit Sub
        ' Same guard-then-drain pattern as the binary-mode routine, here with "Y" written twice.
        strReadFirstBuffer = SerialPort1.ReadExisting
        'Char(Y) = 59
        SerialPort1.Write("Y")
        strReadFirstBuffer = SerialPort1.ReadExisting
        SerialPort1.Write("Y")
        ' The final read clears any reply to the second "Y" and leaves it in strReadFirstBuffer.
        strReadFirstBuffer = SerialPort1.ReadExisting
    End Sub
#End Region

End Class
