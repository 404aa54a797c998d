Imports VeriVaneModule = VeriVane.Module1

''' <summary>
''' The rules the reports rest on, run on measured data as a sweep leaves it: the window is made
''' but not started, and the sheets are those of a template opened through the Excel stand-in.
''' </summary>
Public Class RuleTests

    Private Shared Function OpenTemplate(ByVal file As String) As Global.VeriVane.VeriVane
        Dim book = CreateObject("Excel.Application").Workbooks.Open("C:\VeriVane_Version_2.0.0\CalDocs\" & file)
        VeriVaneModule.oSheet1 = book.Worksheets(1)
        VeriVaneModule.oSheet2 = book.Worksheets(2)
        ' As before the start's device check, whatever an earlier test's window left: the settings
        ' handlers (the dead band buttons that a report selects) then wait instead of ending the program.
        VeriVaneModule.flagFinishCheckDevice = 0
        Return New Global.VeriVane.VeriVane()
    End Function

    ''' <summary>
    ''' A 9 degree verification stores 42 positions, 0 to 360 and 360 again. Every deviation is
    ''' 0.5 but the one given; the MaxDeviation accepted is 1.
    ''' </summary>
    <Theory>
    <InlineData("0", -1, 0.0, "PASS")>
    <InlineData("0", 20, 1.5, "FAIL")>
    <InlineData("0", 1, -1.5, "FAIL")>
    <InlineData("9", 1, 1.5, "PASS")>
    Public Sub VerificationPassesWhenTheLargestDeviationOutsideTheDeadBandIsWithinTheMaximum(ByVal deadBand As String, ByVal index As Integer, ByVal deviation As Double, ByVal expected As String)
        Ui.Run(Sub(ui)
                   Dim form = OpenTemplate("CalForm Vane Standar.xls")
                   form.cboDeadBand.Text = deadBand
                   VeriVaneModule.sngStepDegreesAzimuth = 9
                   VeriVaneModule.CounterStorageFirstData = 42
                   For i = 0 To 41
                       VeriVaneModule.aGeometricalVaneAngleTest(i) = Math.Min(i * 9, 360)
                       VeriVaneModule.aDeviationTest(i) = 0.5
                   Next
                   If index >= 0 Then VeriVaneModule.aDeviationTest(index) = deviation
                   VeriVaneModule.sngOffset = 1
                   form.FillGeneralData()
                   Assert.Equal(expected, VeriVaneModule.Status)
                   Assert.Equal(expected, VeriVaneModule.oSheet1.Range("B28").Value)
               End Sub)
    End Sub

    ''' <summary>
    ''' Self-verification adds each position's forward and inverted reading; a sound vane gives the
    ''' same sum everywhere. One sum off by more than 1.0557 degrees is not accepted, and the report
    ''' shows the largest deviation from the average, above or below it.
    ''' </summary>
    <Theory>
    <InlineData(0.5, "ACCEPT", "0.499")>
    <InlineData(2.5, "NOT ACCEPT", "2.494")>
    <InlineData(-2.5, "NOT ACCEPT", "2.494")>
    Public Sub SelfVerificationAcceptsSumsThatStayNearTheirAverage(ByVal error200 As Single, ByVal expected As String, ByVal deviation As String)
        Ui.Run(Sub(ui)
                   Dim form = OpenTemplate("CalForm Vane SelfVerification.xls")
                   form.cboDeadBand.Text = "0"
                   VeriVaneModule.sngStepDegreesAzimuth = 0.9
                   VeriVaneModule.CounterStorageFirstData = 402
                   For i = 0 To 401
                       VeriVaneModule.aAngleTestSelfSumPosition(i) = 360
                   Next
                   VeriVaneModule.aAngleTestSelfSumPosition(200) = 360 + error200
                   form.FillGeneralDataSelf()
                   Assert.Equal(expected, VeriVaneModule.Status)
                   Assert.Equal(deviation, VeriVaneModule.oSheet1.Range("B30").Value)
               End Sub)
    End Sub


    ''' <summary>
    ''' A dead band search: the forward sweep counts 0 to 360 in 0.9 degree steps, the reverse one
    ''' 360 down to 0. The vane reads its angle plus its offset, and 0 in its dead band just below
    ''' 360 degrees. A deviation of the reverse sweep at 2.7 degrees, between 0 and the band, counts.
    ''' </summary>
    <Theory>
    <InlineData(0.0, 0.0, "+354.6", "+359.1", "PASS")>
    <InlineData(2.0, 0.0, "+352.8", "+357.3", "FAIL")>
    <InlineData(0.0, 1.5, "+354.6", "+359.1", "FAIL")>
    Public Sub DeadBandSearchFindsTheBandAndJudgesTheDeviationsOutsideIt(ByVal offset As Double, ByVal reverseAt2point7 As Single, ByVal bandFrom As String, ByVal bandTo As String, ByVal expected As String)
        Ui.Run(Sub(ui)
                   Dim form = OpenTemplate("CalForm Vane FullVerification.xls")
                   Dim reads = Function(angle As Single) As Single
                                   Dim vane = (angle + offset) Mod 360
                                   Return If(vane >= 355.5, 0, CSng(vane))
                               End Function
                   For i = 0 To 401
                       VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBand(i) = Math.Min(i * 0.9F, 360)
                       VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBandInverse(i) = Math.Max(360 - i * 0.9F, 0)
                       VeriVaneModule.aGeometricalStylitisAngleTestSearchDeadBand(i) = reads(VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBand(i))
                       VeriVaneModule.aGeometricalStylitisAngleTestSearchDeadBandInverse(i) = reads(VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBandInverse(i))
                       VeriVaneModule.aDeviationRightSearchDeadBand(i) = VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBand(i) - VeriVaneModule.aGeometricalStylitisAngleTestSearchDeadBand(i)
                       VeriVaneModule.aDeviationInverseSearchDeadBand(i) = VeriVaneModule.aGeometricalVaneAngleTestSearchDeadBandInverse(i) - VeriVaneModule.aGeometricalStylitisAngleTestSearchDeadBandInverse(i)
                   Next
                   VeriVaneModule.aDeviationInverseSearchDeadBand(397) += reverseAt2point7
                   VeriVaneModule.sngStepDegreesAzimuth = 0.9
                   VeriVaneModule.CounterStorageFirstData = 402
                   VeriVaneModule.flagStopProgramm = 0
                   VeriVaneModule.sngOffset = 1
                   form.FillGeneralDataSearchDeadBand()
                   Assert.Equal({bandFrom, bandTo}, {form.txtDeadBandMinus.Text, form.txtDeadBandPlus.Text})
                   Assert.Equal(expected, VeriVaneModule.Status)
               End Sub)
    End Sub

End Class
