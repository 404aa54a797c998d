Imports System

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handler methods bind to these WithEvents fields through Handles clauses, so renaming a field
    ''' means renaming it in every Handles clause that names it.
    ''' </summary>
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
    ''' <summary>
    ''' This box is Public, like the other text boxes marked Public here, so code outside this
    ''' assembly can read and change it. The Friend controls are visible only inside this project.
    ''' </summary>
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
    ''' <summary>
    ''' Assigning a new port object to this WithEvents field detaches its Handles-based handlers
    ''' from the old instance and attaches them to the new one. Handlers added with AddHandler are
    ''' not moved.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents cmdSelfVerification As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboNextVerificationDate As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearchDeadBand As System.Windows.Forms.Button
    Friend WithEvents cmdRealPosition As System.Windows.Forms.Button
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
    ''' <summary>
    ''' Setting this field to Nothing removes its Handles-based handlers.
    ''' </summary>
    Friend WithEvents ServiceController1 As System.ServiceProcess.ServiceController

    '#####################################################################
    Private Sub VeriVane_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

        '  restore the old culture
        System.Threading.Thread.CurrentThread.CurrentCulture = oldCI

    End Sub

End Class
