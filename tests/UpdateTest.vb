<Collection("Module1")>
Public Class UpdateTest
    Implements IDisposable

    ' A port name that no real device takes.
    Private Const Port As String = "/dev/ttyUSB9"
    Private psd As Process

    ' Starts the PSD stand-in on Port and waits until it has linked the port.
    Private Sub PowerOn()
        psd = Process.Start(New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PsdStandIn.exe") & " " & Port) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        psd.StandardOutput.ReadLine()
    End Sub

    ' Powers the stand-in off and returns the records it printed.
    Private Function PowerOff() As String()
        psd.StandardInput.Close()
        Dim records As String() = psd.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        psd.WaitForExit()
        Return records
    End Function

    ' Powers the stand-in off when a test failed before it did, so that the link goes with it.
    Public Sub Dispose() Implements IDisposable.Dispose
        If psd IsNot Nothing AndAlso Not psd.HasExited Then PowerOff()
    End Sub

    ' Runs the update screen and clicks EXIT once the update has ended; returns the screen's state then.
    Private Function RunUpdate(ByVal update As Download) As String
        Dim state As String = Nothing
        AddHandler update.Shown,
            Sub()
                state = String.Join("|", update.Label3.Text, update.download_progress.Value, update.Button1.Enabled)
                update.Button1.PerformClick()
            End Sub
        Application.Run(update)
        Return state
    End Function

    <Fact>
    Public Sub StepTwoTakesTheNewPort()
        ipn = SerialPort.GetPortNames()
        UD_step = 2
        Dim setup As New RS232setup
        AddHandler setup.Shown, Sub() PowerOn()

        Assert.Equal(DialogResult.OK, setup.ShowDialog())
        PowerOff()
        Assert.Equal(Port, s_portname)
    End Sub

    <Fact>
    Public Sub UpdateSendsBothImages()
        fw = {"fw title", ":0100000011EE", ":00000001FF"}
        ps = {"ps title", ":0100000022DD", ":0100010033CB", ":00000001FF"}
        s_portname = Port
        PowerOn()

        Assert.Equal("Firmware update successful.|100|True", RunUpdate(New Download))
        Assert.Equal({"fw: :0100000011EE", "fw: :00000001FF", "ps: :0100000022DD", "ps: :0100010033CB", "ps: :00000001FF"}, PowerOff())
    End Sub

    <Fact>
    Public Sub UpdateFailsWithoutDevice()
        s_portname = Port
        Dim update As New Download

        Assert.Equal("Firmware Update failed!|0|True", RunUpdate(update))
        Assert.True(update.IsDisposed)
    End Sub

End Class
