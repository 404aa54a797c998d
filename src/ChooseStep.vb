''' <summary>
''' Lets the user pick a step angle in multiples of 0.9 degrees, then checks it on OK against a
''' fixed 0–360 degree sweep. It stores the step and the computed step count in shared variables,
''' sets flagOKConfigure to 1 and hides the form. Closing the form clears that flag instead, so the
''' caller can tell an accepted setup from a cancelled one.
''' </summary>
Public Class ChooseStep

    Private Sub ChooseStep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        Me.Show()
        indexStep = 1


        ' Do...Loop Until runs the body before testing, so indexes 1 to 400 give 400 entries: 0.9,
        ' 1.8, up to 360.
        Do
            StepDegrees = indexStep * 0.9
            cboStepDegrees.Items.Add(StepDegrees)
            indexStep += 1
        Loop Until indexStep > 400


        indexStart = 0

        ' Starting from index 0 gives 401 entries, from 0 to 360.
        Do
            StartDegrees = indexStart * 0.9
            cboStartDegrees.Items.Add(StartDegrees)
            indexStart += 1
        Loop Until indexStart > 400

        indexStop = 1

        Do
            StopDegrees = indexStop * 0.9
            cboStopDegrees.Items.Add(StopDegrees)
            indexStop += 1
        Loop Until indexStop > 400

        cboStepDegrees.Text = cboStepDegrees.Items.Item(0)

        ' Item 399 is 400 × 0.9 = 360.
        cboStopDegrees.Text = cboStopDegrees.Items.Item(399)

        cboStartDegrees.Text = cboStartDegrees.Items.Item(0)

    End Sub

    Private Sub cmdOKConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOKConfigure.Click
        ChoosingStartPoint = 0
        ChoosingStopPoint = 360
        ' Text that is not a number counts as 0, and is refused below with steps under one motor step.
        ChoosingStepPoint = If(IsNumeric(cboStepDegrees.Text), CSng(cboStepDegrees.Text), 0)
        ChoosingTotalDegrees = ChoosingStopPoint - ChoosingStartPoint
        ' A step of 0.9 against a total of 360 passes, while 0.5 or 400 is refused.
        If ChoosingTotalDegrees < ChoosingStepPoint Or ChoosingStepPoint < 0.9F Then
            Msg = "Step Degrees must be from 0.9 up to total Degrees!"
            Style = vbCritical
            Title = "Error"
            Response = MsgBox(Msg, Style, Title)

        Else
            ' A step of 1.8 gives 360 / 1.8 = 200 steps.
            TotalSteps = ChoosingTotalDegrees / ChoosingStepPoint
            flagOKConfigure = 1
            Me.Hide()
        End If
    End Sub

    Private Sub cboStartDegrees_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStartDegrees.SelectedIndexChanged
        ' Any choice here is put back to 0, matching the fixed start that cmdOKConfigure_Click
        ' uses.
        cboStartDegrees.Text = "0"
    End Sub

    Private Sub cboStopDegrees_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStopDegrees.SelectedIndexChanged
        cboStopDegrees.Text = "360"
    End Sub

    Private Sub ChooseStep_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A zero flag here tells the caller the dialog ended without OK.
        flagOKConfigure = 0
        Me.Hide()
    End Sub
End Class
