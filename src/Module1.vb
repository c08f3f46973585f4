''' <summary>
''' The values the forms share, and the start: the splash, the three setup steps, then the update.
''' </summary>
Module Module1

    Public UD_step As Integer
    Public ipn As String()
    Public cpn As String()
    Public s_portname As String
    Public _serialPort As SerialPort
    Public line_index As Integer
    Public r_s As String
    ' The two firmware images, one line an element; element 0 is a title line that is never sent.
    Public fw As String()
    Public ps As String()

    Sub Main()
        fw = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fw.hex"))
        ps = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ps.hex"))

        Dim splash_screen As New Splash
        splash_screen.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(2000)
        splash_screen.Close()

        For UD_step = 1 To 3
            If My.Forms.RS232setup.ShowDialog() <> DialogResult.OK Then Exit Sub
        Next
        Application.Run(New Download)
    End Sub

End Module
