Imports System.IO.Ports
Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    Sub CompareValuesSearchDeadBand()
        'Compare values and stores data
        If ErrorOutputFlag = 1 Then Exit Sub 'Checks if there will be an error with Excel
        If flagStopProgramm = 1 Then Exit Sub 'Stops the program 
        ' The inverse pass writes to oSheet2 without opening a workbook, so a right-direction pass
        ' at counter 0 must run first to create oExcel, oBook and the sheet references.
        If CounterStorageFirstData = 0 Then
            'This happens only at the first value stored
            If flagSearchDeadBandRightDirection = 1 Then
                'Open Excel Application workbook in first Sheet
                oExcel = CreateObject("Excel.Application")
                oExcel.Visible = True
                oBook = oExcel.Workbooks.Open(SelectedPath & SelectedFile)
                oSheet1 = oBook.Worksheets(1)
                oSheet2 = oBook.Worksheets(2)
            End If
        End If
        MeasuredValue = FormatNumber(MeasuredValue, 3, TriState.True) 'Rounds the value to 3 digits
        If flagSearchDeadBandRightDirection = 1 Then
            'Store in Arrays
            aGeometricalStylitisVoltageTestSearchDeadBand(CounterStorageFirstData) = CSng(MeasuredValue)
            'Converts to degrees
            MeasuredValue = MeasuredValue * 72 '1 Volt = 72°
            aGeometricalStylitisAngleTestSearchDeadBand(CounterStorageFirstData) = CSng(MeasuredValue)
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            'Store in Arrays
            aGeometricalStylitisVoltageTestSearchDeadBandInverse(CounterStorageFirstData) = CSng(MeasuredValue)
            'Converts to degrees
            MeasuredValue = MeasuredValue * 72 '1 Volt = 72°
            aGeometricalStylitisAngleTestSearchDeadBandInverse(CounterStorageFirstData) = CSng(MeasuredValue)
        End If
        If flagSearchDeadBandRightDirection = 1 Then
            ' Each motor step is 0.9°. For example, 10 steps per position at position 4 gives 10 *
            ' 4 * 0.9 = 36°.
            ValueVane = intStepsAzimuthPerPosition * CounterPositionsAzimuth * 0.9 'Converts from steps to angles
            ValueVane = FormatNumber(ValueVane, 3, TriState.True) 'Rounds the value to 3 digits
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            ' The inverse direction counts down from sngDegress360. If it is 360, the same 36° of
            ' travel gives 360 - 36 = 324°.
            ValueVane = sngDegress360 - intStepsAzimuthPerPosition * CounterPositionsAzimuth * 0.9 'Converts from steps to angles
            ValueVane = FormatNumber(ValueVane, 3, TriState.True) 'Rounds the value to 3 digits
        End If
        ' Clamping keeps the geometric angle within one turn, 0 to 360 degrees.
        If ValueVane > 360 Then ValueVane = 360 'Starts lower
        If ValueVane < 0 Then ValueVane = 0 'Starts higher
        If flagSearchDeadBandRightDirection = 1 Then
            'Store in Arrays
            aGeometricalVaneAngleTestSearchDeadBand(CounterStorageFirstData) = ValueVane
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            'Store in Arrays
            aGeometricalVaneAngleTestSearchDeadBandInverse(CounterStorageFirstData) = ValueVane
        End If
        If flagSearchDeadBandRightDirection = 1 Then
            'Deviation and uncertainty
            aDeviationRightSearchDeadBand(CounterStorageFirstData) = CDbl(CStr(aGeometricalVaneAngleTestSearchDeadBand(CounterStorageFirstData))) - CDbl(CStr(aGeometricalStylitisAngleTestSearchDeadBand(CounterStorageFirstData)))
            aUncertaintyRightSearchDeadBand(CounterStorageFirstData) = strExpandedUncertainty
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            'Deviation and uncertainty
            aDeviationInverseSearchDeadBand(CounterStorageFirstData) = CDbl(CStr(aGeometricalVaneAngleTestSearchDeadBandInverse(CounterStorageFirstData))) - CDbl(CStr(aGeometricalStylitisAngleTestSearchDeadBandInverse(CounterStorageFirstData)))
            aUncertaintyInverseSearchDeadBand(CounterStorageFirstData) = strExpandedUncertainty
        End If
        n = CounterStorageFirstData + 9 'Sets the number of variables to store the data
        If flagSearchDeadBandRightDirection = 1 Then
            'Variables for the collums in Excel
            collum1 = "A" & n
            collum2 = "B" & n
            collum5 = "C" & n
            collum7 = "E" & n
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            'Variables for the collums in Excel
            collum3 = "G" & n
            collum4 = "H" & n
            collum6 = "I" & n
            collum8 = "K" & n
        End If
        If flagSearchDeadBandRightDirection = 1 Then
            'Stores data to the First Storage Table
            'First up on the 1st second page of Excel
            strOutputGeometricalAngleSearchDeadBand = aGeometricalVaneAngleTestSearchDeadBand(CounterStorageFirstData)
            strOutputMeasuredAngleSearchDeadBand = aGeometricalStylitisAngleTestSearchDeadBand(CounterStorageFirstData)
            strOutputDeviationSearchDeadBand = aDeviationRightSearchDeadBand(CounterStorageFirstData)
            strOutputUncertaintySearchDeadBand = aUncertaintyRightSearchDeadBand(CounterStorageFirstData)
            'First Storage Table Columns
            oSheet2.Range(collum1).Value = strOutputGeometricalAngleSearchDeadBand
            oSheet2.Range(collum2).Value = strOutputMeasuredAngleSearchDeadBand
            oSheet2.Range(collum5).Value = strOutputDeviationSearchDeadBand
            oSheet2.Range(collum7).Value = strOutputUncertaintySearchDeadBand
            'Displat the informations
            Display("The geometrical angle is " & aGeometricalVaneAngleTestSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("The measured angle is " & aGeometricalStylitisAngleTestSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("The deviation is " & aDeviationRightSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("The uncertainty is " & aUncertaintyRightSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("--------------------------------------------------------------------------------------------------")
        ElseIf flagSearchDeadBandRightDirection = 0 Then
            'Stores data to the First Storage Table
            'First up on the 1st second page of Excel
            strOutputGeometricalAngleSearchDeadBandInverse = aGeometricalVaneAngleTestSearchDeadBandInverse(CounterStorageFirstData)
            strOutputMeasuredAngleSearchDeadBandInverse = aGeometricalStylitisAngleTestSearchDeadBandInverse(CounterStorageFirstData)
            strOutputDeviationSearchDeadBandInverse = aDeviationInverseSearchDeadBand(CounterStorageFirstData)
            strOutputUncertaintySearchDeadBandInverse = aUncertaintyInverseSearchDeadBand(CounterStorageFirstData)
            'First Storage Table Columns
            oSheet2.Range(collum3).Value = strOutputGeometricalAngleSearchDeadBandInverse
            oSheet2.Range(collum4).Value = strOutputMeasuredAngleSearchDeadBandInverse
            oSheet2.Range(collum6).Value = strOutputDeviationSearchDeadBandInverse
            oSheet2.Range(collum8).Value = strOutputUncertaintySearchDeadBandInverse
            'Displat the informations
            Display("The geometrical angle is " & aGeometricalVaneAngleTestSearchDeadBandInverse(CounterStorageFirstData) & " degrees.")
            Display("The measured angle is " & aGeometricalStylitisAngleTestSearchDeadBandInverse(CounterStorageFirstData) & " degrees.")
            Display("The deviation is " & aDeviationInverseSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("The uncertainty is " & aUncertaintyInverseSearchDeadBand(CounterStorageFirstData) & " degrees.")
            Display("--------------------------------------------------------------------------------------------------")
        End If
        ' The increment must come after all array and sheet writes, because the counter is both
        ' the array index and the row offset.
        CounterStorageFirstData = CounterStorageFirstData + 1
        ' A ProgressBar throws if Value goes outside Minimum to Maximum, so Maximum must cover
        ' FirstValueBar plus the last azimuth position.
        ProgressBar1.Value = FirstValueBar + CounterPositionsAzimuth
    End Sub
End Class
