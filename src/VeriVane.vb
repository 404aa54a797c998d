' The code is the load and close handlers of a Windows Forms window for a serial-connected module.
' On load it fills the option lists and restores the last entries from the per-user settings
' store. It then tries each serial port in turn through Set_DLP_Module until one answers, and
' records the outcome in shared flags that the other handlers read. The thread culture captured at
' load is assigned back when the window closes.
Imports System

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents GeometricalLeftButton As System.Windows.Forms.Button
    Friend WithEvents GeometricalRightButton As System.Windows.Forms.Button

    Friend WithEvents Average As System.Windows.Forms.GroupBox
    Friend WithEvents chkAverageTimes As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAverageTimes As System.Windows.Forms.TextBox


    Friend WithEvents cboOperatorName As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cboManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    Friend WithEvents cboSerialPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboChannel As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboVerificationPlace As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label


    Public WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Public WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents cmdStartContinueMode As System.Windows.Forms.Button
    Friend WithEvents cmdStopContinueMode As System.Windows.Forms.Button

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboOperation As System.Windows.Forms.ComboBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents cmdSelfVerification As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboNextVerificationDate As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearchDeadBand As System.Windows.Forms.Button
    Friend WithEvents cmdReadPosition As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents txtDeadBandPlus As System.Windows.Forms.TextBox
    Public WithEvents txtDeadBandMinus As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents cboDeadBand As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OutputList As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ServiceController1 As System.ServiceProcess.ServiceController

    '#####################################################################
    ''' <summary>
    ''' Shows the window first, then fills the lists, brings back the entries saved by the last run
    ''' and probes each serial port for the module. The found port stays open. The check ends with
    ''' a message; only then do the handlers act on clicks.
    ''' </summary>
    Private Sub VeriVane_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Show()
        ' The culture is captured before anything else runs, so that FormClosed can assign this
        ' exact value back to the thread.
        oldCI = System.Threading.Thread.CurrentThread.CurrentCulture

        cboChannel.Items.AddRange(New Object() {"3", "4", "5", "6", "7", "8"})
        cboOperation.Items.AddRange(New Object() {"Continuous", "Non-Continuous"})
        cboNextVerificationDate.Items.AddRange(New Object() {"6", "12", "24"})
        ' Dead band widths are whole motor steps of 0.9 degrees.
        For i = 0 To 10
            ' The loop gives 11 entries, from 0 to 9. CSng rounds off the Double product, so for i
            ' = 3 the entry is 2.7 and not 2.7000000000000002. The items are stored as Single
            ' values, not strings.
            cboDeadBand.Items.Add(CSng(i * 0.9))
        Next
        ' The port names are added in the order GetPortNames returns them, which is also the order
        ' the probe loop tries them in. If there are no ports, the loop below does not run and the
        ' error message is shown.
        cboSerialPort.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())

        ' cboVerificationPlace holds no items, so setting its text selects none and shows no box.
        cboVerificationPlace.Text = GetSetting("VeriVane", "General Data", "VerificationPlace", "")
        ' Each value is read from the "General Data" section under the "VeriVane" application
        ' name. A key that was never saved returns the "" default, so on a first run every field
        ' starts blank.
        cboOperatorName.Text = GetSetting("VeriVane", "General Data", "Operator", "")
        cboManufacturer.Text = GetSetting("VeriVane", "General Data", "Manufacturer", "")
        txtSerialNumber.Text = GetSetting("VeriVane", "General Data", "SerialNumber", "")
        txtType.Text = GetSetting("VeriVane", "General Data", "Type", "")
        txtOffset.Text = GetSetting("VeriVane", "General Data", "Offset", "")
        txtDeadBandPlus.Text = GetSetting("VeriVane", "General Data", "DeadBandPlus", "")
        txtDeadBandMinus.Text = GetSetting("VeriVane", "General Data", "DeadBandMinus", "")

        ' Set_DLP_Module probes the port named in cboSerialPort and keeps it open if it answers.
        flagFindPort = 0
        For k = 0 To cboSerialPort.Items.Count - 1
            ' Setting the text to one of the list items selects that port, and Set_DLP_Module
            ' reads it from this box.
            cboSerialPort.Text = cboSerialPort.Items(k)
            Set_DLP_Module()
            ' This runs after every probe. When the loop ends, SerialPortLast holds the answering
            ' port, or the last port tried if none answered.
            SerialPortLast = SerialPort
            ' The loop stops at the first port that answers. Later ports are not probed, and the
            ' box keeps showing the port that was found.
            If flagFindPort = 1 Then Exit For
        Next

        If flagFindPort = 1 Then
            ' The port is open: the handlers must not open it again, and Exit closes it.
            flagOpenPortCorrectly = 0
            Msg = "VeriVane found on " & SerialPort & ". OK!"
            Style = vbOKOnly + vbInformation
            Title = "OK"
        Else
            Msg = "No VeriVane module answered on the serial ports."
            Style = vbOKOnly + vbCritical
            Title = "ERROR!"
        End If
        ' MsgBox blocks until it is dismissed, so the flags below are set only after the user
        ' closes the message.
        Response = MsgBox(Msg, Style, Title)
        ' The value is 1 when a port answered and 0 otherwise. flagFinishCheckDevice is set to 1
        ' in both cases, so finishing the check does not mean a device was found.
        flagCorrectDevice = flagFindPort
        flagFinishCheckDevice = 1

    End Sub

    '#####################################################################
    Private Sub VeriVane_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '  restore the old culture
        System.Threading.Thread.CurrentThread.CurrentCulture = oldCI

    End Sub

End Class
