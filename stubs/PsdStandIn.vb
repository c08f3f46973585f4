''' <summary>
''' Stand-in for the PSD powered on in update mode; no real device is rebuilt here. It creates a
''' pseudo-terminal and links it as a new serial port (default /dev/ttyUSB0), answers the updater
''' as the PSD does and prints each firmware record it takes. Enter, end of input or Ctrl+C powers
''' it off and removes the link.
''' </summary>
Module PsdStandIn

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100

    <DllImport("libc")> Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Function open(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function read(ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function write(ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function tcgetattr(ByVal fd As Integer, ByVal termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Sub cfmakeraw(ByVal termios As Byte())
    End Sub
    <DllImport("libc")> Private Function tcsetattr(ByVal fd As Integer, ByVal actions As Integer, ByVal termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function

    Private master As Integer
    ' update: waits for "w0300 BE"; fw and ps: takes records until the end-of-file record;
    ' bootloader: answers "w0300 BE" with its banner, and "P" starts the second image.
    Private state As String = "update"

    Function Main(ByVal args As String()) As Integer
        Dim link As String = If(args.Length > 0, args(0), "/dev/ttyUSB0")
        master = posix_openpt(O_RDWR Or O_NOCTTY)
        grantpt(master)
        unlockpt(master)
        Dim slave_name As String = Marshal.PtrToStringAnsi(ptsname(master))
        ' Holding the slave side open keeps the pty alive while the updater closes and reopens it.
        Dim slave As Integer = open(slave_name, O_RDWR Or O_NOCTTY)
        Dim termios(255) As Byte
        tcgetattr(slave, termios)
        cfmakeraw(termios)
        tcsetattr(slave, 0, termios)
        If symlink(slave_name, link) <> 0 Then
            Console.Error.WriteLine("Cannot create " & link & ".")
            Return 1
        End If
        AddHandler Console.CancelKeyPress, Sub() File.Delete(link)
        Console.WriteLine("PSD on " & link & " (" & slave_name & "); press Enter to power it off.")
        Dim reader As New Thread(AddressOf Serve)
        reader.IsBackground = True
        reader.Start()
        Console.ReadLine()
        File.Delete(link)
        Return 0
    End Function

    Private Sub Serve()
        Dim buffer(255) As Byte
        Dim line As New StringBuilder
        Dim count As Integer = read(master, buffer, New IntPtr(buffer.Length))
        While count > 0
            For i As Integer = 0 To count - 1
                If buffer(i) = 10 Then
                    Take(line.ToString().TrimEnd(ChrW(13)))
                    line.Clear()
                Else
                    line.Append(ChrW(buffer(i)))
                End If
            Next
            count = read(master, buffer, New IntPtr(buffer.Length))
        End While
    End Sub

    Private Sub Take(ByVal line As String)
        Select Case state
            Case "update"
                If line = "w0300 BE" Then state = "fw"
            Case "fw", "ps"
                Console.WriteLine(state & ": " & line)
                If line = ":00000001FF" Then
                    Answer("F" & vbCrLf)
                    state = "bootloader"
                End If
            Case "bootloader"
                If line = "w0300 BE" Then Answer("/* Bootloader */" & vbCrLf)
                If line = "P" Then state = "ps"
        End Select
    End Sub

    Private Sub Answer(ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
        write(master, bytes, New IntPtr(bytes.Length))
    End Sub

End Module
