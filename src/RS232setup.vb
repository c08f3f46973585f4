' Guides the user through one step of bringing up the PSD as a new serial port, with the step
' chosen by UD_step. In step 1 the OK button records the present port names in ipn. In step 2 a
' timer polls the port list and, once it holds more names than ipn, stores the first name absent
' from ipn in s_portname and closes with OK, so step 2 relies on ipn from an earlier step 1. The
' form fades in when shown and fades out before each Close here.
Imports System.IO.Ports
Imports System.Threading

Partial Public Class RS232setup

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The snapshot is taken before the PSD is powered on, so COM_SEARCHER can later tell which
        ' port is new.
        If UD_step = 1 Then
            ipn = System.IO.Ports.SerialPort.GetPortNames
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            For i = 1 To 100 Step 5
                Me.Opacity = Me.Opacity - 0.05F
                Me.Refresh()
                System.Threading.Thread.Sleep(5)
            Next
            Me.Close()
        End If
        If UD_step = 3 Then
            ' Step 3 only confirms, and no port list is read.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            For i = 1 To 100 Step 5
                Me.Opacity = Me.Opacity - 0.05F
                Me.Refresh()
                System.Threading.Thread.Sleep(5)
            Next
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel works in any step, including step 2 where OK is hidden.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        For i = 1 To 100 Step 5
            Me.Opacity = Me.Opacity - 0.05F
            Me.Refresh()
            System.Threading.Thread.Sleep(5)
        Next
        Me.Close()
    End Sub

    Private Sub RS232setup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starting invisible lets the Shown fade-in rise from 0: twenty passes of 0.05 (i = 1, 6,
        ' ..., 96) reach full opacity.
        Me.Opacity = 0.0
    End Sub

    Private Sub RS232setup_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If UD_step = 1 Then
            COM_SEARCHER.Enabled = False
            Label1.Text = "Power off your PSD."
            Label3.Text = "Connect the PSD to your computer."
            Label2.Text = "Schalten Sie Ihren PSD aus."
            Label4.Text = "Verbinden Sie den PSD mit Ihrem Computer."
            OK_Button.Visible = True
            PictureBox.Image = My.Resources.off_con
        End If
        If UD_step = 2 Then
            Label1.Text = "Press and hold first and last button below LCD."
            Label3.Text = "Power on PSD while pressing buttons."
            Label2.Text = "Druecken und halten Sie die erste und letzte Taste unter dem Display."
            Label4.Text = "Schalten Sie den PSD ein, waehrend Sie die Tasten gedrueckt halten."
            ' In step 2 only the timer finding a new port, or Cancel, closes the dialog.
            OK_Button.Visible = False
            COM_SEARCHER.Enabled = True
            COM_SEARCHER.Start()
            PictureBox.Image = My.Resources.press_on
        End If
        If UD_step = 3 Then
            COM_SEARCHER.Enabled = False
            Label1.Text = ""
            Label2.Text = ""
            OK_Button.Visible = True
        End If
        For i = 1 To 100 Step 5
            Me.Opacity = Me.Opacity + 0.05F
            Me.Refresh()
            System.Threading.Thread.Sleep(5)
        Next
    End Sub

    Private Sub COM_SEARCHER_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COM_SEARCHER.Tick
        ' Stopping the timer first means no further tick arrives during the fade and Close, and
        ' the no-change branch restarts it.
        COM_SEARCHER.Stop()
        Dim was_present As Boolean = False
        cpn = System.IO.Ports.SerialPort.GetPortNames
        ' Only a larger count triggers the search: with ipn = {COM1} and cpn = {COM1, COM3}, COM1
        ' matches and COM3 does not, so COM3 is taken.
        If cpn.Length > ipn.Length Then
            For N1 As Integer = 1 To cpn.Length
                For N2 As Integer = 1 To ipn.Length
                    ' was_present marks that this port was already there; the loops count from 1,
                    ' hence the -1.
                    If cpn(N1 - 1) = ipn(N2 - 1) Then was_present = True
                Next
                If was_present = False Then
                    s_portname = cpn(N1 - 1)
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    For i = 1 To 100 Step 5
                        Me.Opacity = Me.Opacity - 0.05F
                        Me.Refresh()
                        System.Threading.Thread.Sleep(5)
                    Next
                    Me.Close()
                    ' This ends the search at the first new name, and the timer is not restarted.
                    Exit For
                End If
                was_present = False
            Next

        Else
            Array.Clear(cpn, 0, cpn.Length)
            COM_SEARCHER.Start()

        End If

    End Sub

End Class
