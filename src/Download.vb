Imports System.IO.Ports
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Download
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Download))
        Me.download_progress = New System.Windows.Forms.ProgressBar
        Me.Prog_Val = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'download_progress
        '
        Me.download_progress.Location = New System.Drawing.Point(12, 210)
        Me.download_progress.Name = "download_progress"
        Me.download_progress.Size = New System.Drawing.Size(400, 23)
        Me.download_progress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.download_progress.TabIndex = 11
        Me.download_progress.Tag = ""
        '
        'Prog_Val
        '
        Me.Prog_Val.Location = New System.Drawing.Point(12, 235)
        Me.Prog_Val.Name = "Prog_Val"
        Me.Prog_Val.Size = New System.Drawing.Size(400, 22)
        Me.Prog_Val.TabIndex = 16
        Me.Prog_Val.Text = "0%"
        Me.Prog_Val.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(151, 293)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(123, 23)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "EXIT"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 177)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(400, 23)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "AKTUALISIERUNG LAEUFT!"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 157)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(400, 23)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "UPDATE IN PROGRESS!"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 54)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 54)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Firmware update in progress, please release buttons. Do not turn off or disconne" & _
            "ct your PSD before progress bar has reached 100%. The PSD may restart several ti" & _
            "mes during the firmware update."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Download
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(424, 334)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Prog_Val)
        Me.Controls.Add(Me.download_progress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Download"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents download_progress As System.Windows.Forms.ProgressBar
    Friend WithEvents Prog_Val As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts disabled and is enabled only when the update succeeds or in IO_Error, so with
    ''' ControlBox off the dialog offers no exit while lines are being sent.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Opacity starts at zero so Download_Shown can fade the form in.
    ''' </summary>
    Private Sub Download_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Opacity = 0.0
    End Sub

    Private Sub Download_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Twenty steps of 0.05 take opacity from 0 to 1. The whole update runs on the UI thread,
        ' so Refresh is needed to paint each step.
        For a As Integer = 1 To 100 Step 5
            Me.Opacity = Me.Opacity + 0.05F
            Me.Refresh()
            System.Threading.Thread.Sleep(5)
        Next
        download_progress.Value = 0

        _serialPort = New SerialPort()
        Try : _serialPort.PortName = s_portname : Catch ex As Exception : IO_Error() : Exit Sub : End Try

        _serialPort.BaudRate = 19200
        _serialPort.DataBits = 8
        _serialPort.Parity = Parity.None
        _serialPort.StopBits = StopBits.One
        _serialPort.Handshake = Handshake.XOnXOff
        _serialPort.ReadTimeout = 1000
        _serialPort.WriteTimeout = 1000

        Try : _serialPort.Open() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.WriteLine("w0300 BE" & vbCr) : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        System.Threading.Thread.Sleep(2000)

        'start writing firmware file
        line_index = 1
        ' Lines are sent from index 1 up to fw.Length - 1, so element 0 is never sent.
        While line_index <> fw.Length
            Try : _serialPort.WriteLine(fw(line_index)) : Catch ex As Exception : IO_Error() : Exit Sub : End Try
            System.Threading.Thread.Sleep(5)
            ' Progress counts both files together. With 300 lines in fw, 100 in ps and line_index
            ' 150, the value is 150/400*100 = 37.5, which truncates to 37.
            download_progress.Value = Int(line_index / (fw.Length + ps.Length) * 100)
            ' Str puts a leading space before a positive number, as in " 37", so Mid from position
            ' 2 drops it before "%" is added.
            Prog_Val.Text = Mid(Str(Int((line_index / (fw.Length + ps.Length)) * 100)), 2, Len(Str(Int((line_index / (fw.Length + ps.Length)) * 100)))) + "%"
            Prog_Val.Refresh()
            line_index = line_index + 1
        End While
        ' Reads one character at a time until an "F" arrives, then discards the next two
        ' characters. With the 1000 ms ReadTimeout, a silent device raises an exception and goes
        ' to IO_Error.
        Try : Do : Loop Until Chr(_serialPort.ReadChar()) = "F" : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.ReadChar() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.ReadChar() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.Close() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        System.Threading.Thread.Sleep(3000)


        Try : _serialPort.Open() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.WriteLine("w0300 BE" & vbCr) : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        r_s = ""
        ' Only the first 13 characters of each received line are compared. A result of "-1" from
        ' read_string means a read failed.
        While r_s <> "/* Bootloader"
            r_s = Mid(read_string(), 1, 13)
            If r_s = "-1" Then IO_Error() : Exit Sub
        End While

        Try : _serialPort.WriteLine("P") : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        line_index = 1
        While line_index <> ps.Length
            Try : _serialPort.WriteLine(ps(line_index)) : Catch ex As Exception : IO_Error() : Exit Sub : End Try
            System.Threading.Thread.Sleep(5)
            ' Adds fw.Length to line_index so the bar continues from where the first stage left
            ' off. It stays below 100 until the final reply sets it.
            download_progress.Value = Int(((fw.Length + line_index) / (fw.Length + ps.Length)) * 100)
            Prog_Val.Text = Mid(Str(Int(((fw.Length + line_index) / (fw.Length + ps.Length)) * 100)), 2, Len(Str(Int(((fw.Length + line_index) / (fw.Length + ps.Length)) * 100)))) + "%"
            Prog_Val.Refresh()
            line_index = line_index + 1
        End While
        Try : Do : Loop Until Chr(_serialPort.ReadChar()) = "F" : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.ReadChar() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        Try : _serialPort.ReadChar() : Catch ex As Exception : IO_Error() : Exit Sub : End Try
        download_progress.Value = 100
        download_progress.ForeColor = Color.Green
        Prog_Val.Text = "100%"
        Button1.Enabled = True
        Label1.Text = "PSD can be disconnected from Computer."
        Label2.Text = "Der PSD kann vom Computer getrennt werden."
        Label3.Text = "Firmware update successful."
        Label4.Text = "Firmwareaktualisierung erfolgreich."
        Try : _serialPort.Close() : Catch ex As Exception : IO_Error() : End Try

    End Sub

    ''' <summary>
    ''' Reads characters until a carriage return is directly followed by a line feed, and returns
    ''' the text without either. For example, "AB", CR, LF gives "AB". A read failure returns "-1".
    ''' </summary>
    Private Function read_string()
        Dim str As String = ""
        Dim readb As Integer
        Dim cr As Integer = 0
        While ((readb = 10 And cr = 1) = False)
            Try
                readb = _serialPort.ReadChar
            Catch ex As Exception
                Return "-1"
            End Try
            If (cr = 1 And readb <> 10) Then cr = 0
            If (readb = 13) Then cr = 1
            If (readb <> 13 And readb <> 10) Then str = str + Chr(readb)
        End While
        Return str
    End Function

    ''' <summary>
    ''' Puts the form in its failed state and closes the port, ignoring any close error. Callers
    ''' return right after calling it.
    ''' </summary>
    Private Sub IO_Error()

        download_progress.ForeColor = Color.Red
        Label3.Text = "Firmware Update failed!"
        Label4.Text = "Firmwareaktualisierung fehlgeschlagen!"
        Label1.Text = ""
        Label2.Text = ""
        Try
            _serialPort.Close()
        Catch
        End Try
        Button1.Enabled = True
        System.Threading.Thread.Sleep(500)
    End Sub

End Class
