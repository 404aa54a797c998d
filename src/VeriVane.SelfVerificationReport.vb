' Builds the two sheets of a self-verification report, unless an error flag is set. It first runs
' the dead-band and deviation helpers, then decides ACCEPT or NOT ACCEPT from the two extreme
' deviations. It then writes the labels and values to oSheet1 and the column headers and average
' to oSheet2. Last, it applies fonts. The helper calls must come before the status test and the
' deviation cell, which read the deviation fields.
Imports System.IO.Ports
Imports System.Net.Dns
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    Sub FillGeneralDataSelf()
        ' When ErrorOutputFlag is 1, nothing is computed or written, so both sheets keep whatever
        ' they already held.
        If ErrorOutputFlag = 1 Then Exit Sub
        ' These two calls run before anything reads the deviation and average fields, so the
        ' results they produce are in place for the test below.
        FindLimitsDeadBandSelf()
        FindMaxDeviationsSelf()
        ' Both limits are inclusive. The positive extreme is compared as it stands and the
        ' negative one by size. With an accuracy of 0.5, a max of 0.3 and a min of -0.6, the
        ' second test fails (0.6 > 0.5), so the result is NOT ACCEPT.
        If sngAngleMaxSelfDifSumPositionwithAverage <= sngAngle3BitAccuracy And Math.Abs(sngAngleMinSelfDifSumPositionwithAverage) <= sngAngle3BitAccuracy Then
            Status = "ACCEPT"
        Else
            Status = "NOT ACCEPT"
        End If
        oSheet1.Range("A29").Value = "Allowed limit (Deg):"
        oSheet1.Range("A30").Value = "Verivane deviation (Deg):"
        ' Three decimals, with a leading zero forced, so 0.5 is written as 0.500. The deviation
        ' shown is the larger in size of the largest positive and the largest negative one.
        oSheet1.Range("B29").Value = FormatNumber(sngAngle3BitAccuracy, 3, TriState.True)
        ' With a max of 0.3 and a min of -0.6, the larger size is 0.6, written as 0.600.
        oSheet1.Range("B30").Value = FormatNumber(Math.Max(Math.Abs(sngAngleMaxSelfDifSumPositionwithAverage), Math.Abs(sngAngleMinSelfDifSumPositionwithAverage)), 3, TriState.True)
        oSheet1.Range("A8").Value = "Report Name:"
        oSheet1.Range("A9").Value = "Report Description:"
        oSheet1.Range("A10").Value = "SelfVerification Place:"
        oSheet1.Range("A17").Value = "Manufacturer:"
        oSheet1.Range("A18").Value = "Type:"
        oSheet1.Range("A19").Value = "Description:"
        oSheet1.Range("A26").Value = "Item Status:"
        oSheet1.Range("A27").Value = "Next SelfVerification Date:"
        oSheet1.Range("A37").Value = "VeriVane version:"
        oSheet1.Range("B37").Value = VeriVaneVersion
        oSheet1.Range("A12").Value = "SelfVerification Date:"
        oSheet1.Range("A13").Value = "Time Start:"
        oSheet1.Range("A14").Value = "Time Stop:"
        oSheet1.Range("A15").Value = "Report Number:"
        oSheet1.Range("A21").Value = "Item Serial Number:"
        oSheet1.Range("A22").Value = "Operator:"
        oSheet1.Range("A23").Value = "Dead Band:"
        oSheet1.Range("B8").Value = "CalForm Vane SelfVerification"
        oSheet1.Range("B9").Value = "Typical SelfVerification Test"
        oSheet1.Range("B10").Value = VerificationPlace
        oSheet1.Range("B17").Value = Manufacturer
        oSheet1.Range("B18").Value = Type
        oSheet1.Range("B19").Value = "Ανεμοδείκτης"
        oSheet1.Range("B26").Value = Status
        oSheet1.Range("B27").Value = NextCalDate
        ' The status cell is bold red whichever result it holds.
        oSheet1.Range("B26").Font.Bold = True
        oSheet1.Range("B26").Font.ColorIndex = 3                    'Red
        oSheet1.Range("B12").Value = RunDate
        oSheet1.Range("B13").Value = StartTime
        oSheet1.Range("B14").Value = StopTime
        oSheet1.Range("B15").Value = ReportNumber
        oSheet1.Range("B21").Value = SerialNumberVane
        oSheet1.Range("B22").Value = OperatorName
        ' The first option writes the dead band as one value in B23.
        If RadioButton1.Checked = True Then
            oSheet1.Range("B23").Value = strDeadBandDegrees
        End If
        ' The second option writes a range: the lower bound in B23 and the upper in B24. If both
        ' buttons were checked, this block overwrites B23. If neither is checked, B23 and B24 stay
        ' unwritten.
        If RadioButton2.Checked = True Then
            oSheet1.Range("B24").Value = "To " & strDeadBandPlus
            oSheet1.Range("B23").Value = "From " & strDeadBandMinus
        End If
        'oSheet2
        oSheet2.Range("A5").Value = "All measurements in Degrees"
        oSheet2.Range("A8").Value = "GeometricalValue "
        oSheet2.Range("B8").Value = "VaneValue (Right Polarity) "
        oSheet2.Range("C8").Value = "VaneValue (Inverse Polarity) "
        oSheet2.Range("D8").Value = "Sum Positions (Right And Inverse Polarity) "
        oSheet2.Range("E8").Value = "Average Sum Positions "
        ' The average is a single value, placed once in E9 under its header rather than once per
        ' row.
        oSheet2.Range("E9").Value = sngAverageSelfSumPositions
        oSheet2.Range("F8").Value = "Difference Position with Average Sum Positions "

        ' Only the header cells are set bold and size 10; the data rows below them keep the
        ' sheet's default style.
        oSheet2.Range("A5").Font.Bold = True
        oSheet2.Range("B8").Font.Bold = True
        oSheet2.Range("A8").Font.Bold = True
        oSheet2.Range("C8").Font.Bold = True
        oSheet2.Range("D8").Font.Bold = True
        oSheet2.Range("E8").Font.Bold = True
        oSheet2.Range("F8").Font.Bold = True

        oSheet2.Range("A5").Font.Size = 10
        oSheet2.Range("B8").Font.Size = 10
        oSheet2.Range("A8").Font.Size = 10
        oSheet2.Range("C8").Font.Size = 10
        oSheet2.Range("D8").Font.Size = 10
        oSheet2.Range("E8").Font.Size = 10
        oSheet2.Range("F8").Font.Size = 10

        ' Italics cover A8 through A28, including rows with no label here. The labels in A29, A30
        ' and A37 get no italics.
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

        ' Size 10 covers A8 through A27 only, one row fewer than the italic block above.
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


    End Sub
End Class
