''' <summary>
''' Runs the real start-up with a 200 ms timer that records the four labels of each visible setup
''' step once its texts and picture are set, then cancels that step and closes any update screen.
''' Cancelling step one must end Main with no other step shown and UD_step left at 1.
''' </summary>
<Collection("Module1")>
Public Class StartTest

    <Fact>
    Public Sub MainShowsStepOneAndEndsOnExit()
        Dim seen As New List(Of String)
        Dim clicker As New Timer With {.Interval = 200}
        AddHandler clicker.Tick,
            Sub()
                For Each setup In Application.OpenForms.OfType(Of RS232setup).ToList()
                    ' A label still reading "Label1" means the step has not filled in its texts
                    ' yet.
                    If setup.Visible AndAlso setup.Label1.Text <> "Label1" AndAlso setup.PictureBox.Image IsNot Nothing Then
                        seen.Add(String.Join("|", setup.Label1.Text, setup.Label2.Text, setup.Label3.Text, setup.Label4.Text))
                        setup.Cancel_Button.PerformClick()
                    End If
                Next
                For Each update In Application.OpenForms.OfType(Of Download).ToList()
                    update.Close()
                Next
            End Sub
        clicker.Start()
        Module1.Main()
        clicker.Stop()

        Assert.Equal({"Power off your PSD.|Schalten Sie Ihren PSD aus.|Connect the PSD to your computer.|Verbinden Sie den PSD mit Ihrem Computer."}, seen)
        Assert.Equal(1, UD_step)
    End Sub

End Class
