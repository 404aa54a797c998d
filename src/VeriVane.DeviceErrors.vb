' Turns a device status code held in the string field strflagCorrectDevice into a modal critical
' error dialog, and pins the averaging text box to 20, ending the application when the device
' check has finished with a failing result. OutputErrorsMSg reads a code that other form code
' leaves in strflagCorrectDevice. It writes the dialog's text, style and title into the form
' fields Msg, Style and Title before each MsgBox call. The text box handler reads
' flagFinishCheckDevice and flagCorrectDevice, so what it does depends on whether the device check
' has already run and what it found.
#Region "Imports"

Imports System
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.Drawing


#End Region

Partial Public Class VeriVane
    Inherits System.Windows.Forms.Form

#Region "Error And Output Methods"

#Region "Device errorHandle"

    ''' <summary>
    ''' Each test below is a separate If, not ElseIf, so every comparison runs on each call. Because
    ''' strflagCorrectDevice holds one value and the tests are exact matches, at most one dialog
    ''' appears per call. A value not listed, such as "13", shows nothing, and Nothing compares like
    ''' an empty string, so it matches no case either.
    ''' </summary>
    Public Sub OutputErrorsMSg()

        ' The Then branch is empty and the work sits in Else, so the dialog shows only when the
        ' code equals "12". Any new code should keep this shape or use a plain equality test.
        If Not strflagCorrectDevice = "12" Then
        Else

            Msg = "Failed status=12."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            ' vbCritical alone gives a single OK button, so Response only records that the box was
            ' dismissed. The call blocks until the user closes it.
            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "316" Then
        Else

            Msg = "Failed status=3 and code=16."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "4" Then
        Else

            Msg = "Failed status=4."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "5" Then
        Else

            Msg = "Failed status=5."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "6" Then
        Else

            Msg = "Failed status=6 and code=M."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "7" Then
        Else

            Msg = "Failed status=7 and code=S."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "8" Then
        Else

            Msg = "Failed status=8 and code=D."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "9" Then
        Else

            Msg = "Failed status=9 and code=MID."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        ' The "11" test sits between "9" and "10", but order has no effect here because the tests
        ' are independent exact matches. It is also the one code whose message does not repeat a
        ' status number.
        If Not strflagCorrectDevice = "11" Then
        Else

            Msg = "Error! Overflow."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "10" Then
        Else

            Msg = "Failed status=10 and code=CID."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        ' From "501" through "517" the message is built from the code itself, so "507" produces
        ' "Failed status=F and code=507.". Each of these blocks differs only in the value it
        ' compares against.
        If Not strflagCorrectDevice = "501" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
      
        If Not strflagCorrectDevice = "502" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "503" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "504" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "505" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "506" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "507" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "508" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "509" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "510" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        If Not strflagCorrectDevice = "511" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "512" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        
        If Not strflagCorrectDevice = "513" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If
        
        If Not strflagCorrectDevice = "514" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "515" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        If Not strflagCorrectDevice = "516" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

        ' This is the last listed code. Anything beyond "517" falls through with no dialog.
        If Not strflagCorrectDevice = "517" Then
        Else

            Msg = "Failed status=F and code=" & strflagCorrectDevice & "."
            Style = vbCritical
            ' Define title.
            Title = "Error"

            Response = MsgBox(Msg, Style, Title)
        End If

    End Sub

#End Region ' Device errorHandle

    ''' <summary>
    ''' Runs on every change to the text box, so whatever the user types is replaced by "20" unless
    ''' the device check ended with a failing result.
    ''' </summary>
    Private Sub txtAverageTimes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAverageTimes.TextChanged

        ' Both flags are compared with 1, so any other value counts as not finished or not
        ' correct.
        If flagFinishCheckDevice = 1 Then

            If flagCorrectDevice = 1 Then

                ' Assigning Text from inside its own TextChanged handler changes the text and can
                ' raise this event again. The repeated call sees the same flags and assigns "20"
                ' once more.
                txtAverageTimes.Text = "20"
            Else

                Msg = "The device is not VeriVane!"     ' Define message.
                Style = vbCritical                      ' Define buttons.
                ' Define title.
                Title = "ERROR!"
                ' The box is modal, so End runs only after the user dismisses it. End then stops
                ' the whole application at once, without the normal form closing sequence.
                Response = MsgBox(Msg, Style, Title)
                End
            End If
        Else

            ' Before the check finishes, the value is forced to "20" regardless of
            ' flagCorrectDevice. This means no error can appear from this handler until
            ' flagFinishCheckDevice is set to 1.
            txtAverageTimes.Text = "20"
        End If

        If ErrorOutputFlag = 1 Then


        End If

    End Sub

#End Region

End Class
