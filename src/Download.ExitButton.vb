' Closes the Download form when Button1 is clicked, after fading it out in twenty 0.05 opacity
' steps with 5 ms pauses.
Imports System.IO.Ports
Imports System.Threading

Partial Public Class Download
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        For i = 1 To 100 Step 5
            Me.Opacity = Me.Opacity - 0.05F
            Me.Refresh()
            System.Threading.Thread.Sleep(5)
        Next
        Me.Close()
    End Sub
End Class
