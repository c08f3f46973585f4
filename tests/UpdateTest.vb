<Collection("Module1")>
Public Class UpdateTest
    Implements IDisposable

    ' A port name that no real device takes.
    Private Const Port As String = "/dev/ttyUSB9"
    Private ReadOnly psds As New List(Of Process)

    ' Starts a PSD stand-in on Port, or on the port given, and waits until it has linked the port.
    Private Sub PowerOn(Optional ByVal name As String = Port)
        Dim psd As Process = Process.Start(New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PsdStandIn.exe") & " " & name) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        psd.StandardOutput.ReadLine()
        psds.Add(psd)
    End Sub

    ' Powers the stand-ins off and returns the records they printed.
    Private Function PowerOff() As String()
        Dim records As New List(Of String)
        For Each psd In psds
            psd.StandardInput.Close()
            records.AddRange(psd.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
            psd.WaitForExit()
        Next
        psds.Clear()
        Return records.ToArray()
    End Function

    ' Powers the stand-ins off when a test failed before it did, so that the links go with them.
    Public Sub Dispose() Implements IDisposable.Dispose
        PowerOff()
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

    ' Step 2 keeps the first port that is new since step 1, with one PSD powered on or two at once.
    <Theory>
    <InlineData(Port)>
    <InlineData(Port, "/dev/ttyUSB8")>
    Public Sub StepTwoTakesTheFirstNewPort(ByVal ParamArray ports As String())
        ipn = SerialPort.GetPortNames()
        UD_step = 2
        Dim setup As New RS232setup
        AddHandler setup.Shown, Sub() Array.ForEach(ports, AddressOf PowerOn)

        Assert.Equal(DialogResult.OK, setup.ShowDialog())
        Dim found As String() = SerialPort.GetPortNames().Except(ipn).ToArray()
        PowerOff()
        Assert.Equal(ports.OrderBy(Function(name) name), found.OrderBy(Function(name) name))
        Assert.Equal(found(0), s_portname)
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
