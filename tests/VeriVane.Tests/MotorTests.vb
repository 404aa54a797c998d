''' <summary>
''' Each test opens a Device inside Using, runs the form through Ui.Run, sets cboChannel, clicks its
''' buttons and reads the result with Ui.LastMeasuredAngle. ui.When pairs a time condition with an
''' action, and the tests register it before the click whose wait that action ends.
''' </summary>
Public Class MotorTests

    <Fact>
    Public Sub ReadPositionShowsTheVanesAngleOnChannelFour()
        ' The Device options put the vane at 90 degrees on channel 4, and the asserted range
        ' allows half a degree either way.
        Using New Device("--channel 4 --offset 90")
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       form.cboChannel.Text = "4"
                       form.cmdReadPosition.PerformClick()
                       Assert.InRange(Ui.LastMeasuredAngle(form), 89.5, 90.5)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ReadPositionEndsWithAMessageWhenTheModuleDoesNotAnswer()
        Using device As New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       form.cboChannel.Text = "3"
                       device.Signal("STOP")
                       Dim asked = Date.Now
                       ui.When(Function() Date.Now > asked.AddSeconds(4), Sub() device.Signal("CONT"))
                       form.cmdReadPosition.PerformClick()
                       Assert.Equal("The module does not answer!", ui.Messages.Last())
                       ' With no angle read, nothing is placed between "is" and "degrees", which
                       ' leaves the doubled space.
                       Assert.Contains("The measured angle is  degrees.", form.OutputList.Items.Cast(Of String)())
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ContinuousModeTurnsTheMotorUntilStopped()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       form.cboChannel.Text = "3"
                       Dim started = Date.Now
                       ' Stop is clicked two seconds after the start, which ends continuous mode
                       ' before the position is read.
                       ui.When(Function() Date.Now > started.AddSeconds(2), Sub() form.cmdStopContinueMode.PerformClick())
                       form.cmdStartContinueMode.PerformClick()
                       form.cmdReadPosition.PerformClick()
                       ' 0.9 degrees is taken as one step here, so an angle of 2.7 gives 3 steps.
                       Dim steps = Ui.LastMeasuredAngle(form) / 0.9
                       Assert.True(steps > 1.7, "the motor turned at least twice")
                       ' The angle must lie within 0.3 of a whole step, so 2.6 degrees (2.89
                       ' steps) passes.
                       Assert.InRange(steps - Math.Round(steps), -0.3, 0.3)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub JogButtonsTurnOneStepEach()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       form.cboChannel.Text = "3"
                       form.GeometricalRightButton.PerformClick()
                       form.GeometricalRightButton.PerformClick()
                       form.GeometricalRightButton.PerformClick()
                       ' Three steps right and one step left leave two steps, 1.8 degrees, inside
                       ' the range of 1.5 to 2.1.
                       form.GeometricalLeftButton.PerformClick()
                       form.cmdReadPosition.PerformClick()
                       Assert.InRange(Ui.LastMeasuredAngle(form), 1.5, 2.1)
                   End Sub)
        End Using
    End Sub

End Class
