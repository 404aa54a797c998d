''' <summary>
''' These tests cover the device check that starting the form runs. Each test asserts the exact list
''' of messages shown, the flagCorrectDevice and flagFinishCheckDevice values in Module1, and, when
''' a module answers, the settings stored beforehand with SaveSetting.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub TheCheckFindsTheModuleBringsBackTheSettingsAndRefusesClicksUntilItEnds()
        SaveSetting("VeriVane", "General Data", "SerialNumber", "SN-41")
        SaveSetting("VeriVane", "General Data", "Operator", "Eleni")
        Using New Device()
            Ui.Run(Sub(ui)
                       ' A click while Load probes the first port: the window is not yet selectable,
                       ' so the button's Click is raised as the mouse would raise it.
                       Dim clicked = False
                       ' The handler is attached before Start, so it fires when Load first sets
                       ' the port box, and the clicked flag lets it fire only once.
                       Dim form = ui.Start(Sub(f) AddHandler f.cboSerialPort.TextChanged,
                                               Sub()
                                                   If clicked Then Return
                                                   clicked = True
                                                   GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.cmdReadPosition, {EventArgs.Empty})
                                               End Sub)
                       ' Only these two messages appear, so the click made during the check added
                       ' none of its own.
                       Assert.Equal({"Please wait until an OK message...", "VeriVane found on /dev/ttyUSB0. OK!"}, ui.Messages)
                       Assert.Equal(1, Global.VeriVane.Module1.flagCorrectDevice)
                       Assert.Equal("SN-41", form.txtSerialNumber.Text)
                       Assert.Equal("Eleni", form.cboOperatorName.Text)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheModuleTheCheckSaysSo()
        Ui.Run(Sub(ui)
                   ui.Start()
                   ' With no Device open, the check ends after one message, sets
                   ' flagFinishCheckDevice and leaves flagCorrectDevice at 0.
                   Assert.Equal({"No VeriVane module answered on the serial ports."}, ui.Messages)
                   Assert.Equal(1, Global.VeriVane.Module1.flagFinishCheckDevice)
                   Assert.Equal(0, Global.VeriVane.Module1.flagCorrectDevice)
               End Sub)
    End Sub

End Class
