Namespace RX113_Flash_win7
    ' The main window: a terminal on the serial port with ten stored commands, and the flash writer.
    Public Class Form1
        Inherits Form

        ''' <summary>
        ''' The terminal's own connection. The flash writer opens a separate SerialPort on the same
        ''' port name, so WriteButton_Click closes this one first and the two are never open
        ''' together.
        ''' </summary>
        Friend Port As New SerialPort()
        Friend PortBox As New ComboBox()
        Friend BaudBox As New ComboBox()
        Friend WithEvents OpenButton As New Button() With {.Text = "Open"}
        Friend EchoBox As New CheckBox() With {.Text = "Echo"}
        Friend CrLfBox As New CheckBox() With {.Text = "CR+LF"}
        Friend MotBox As New TextBox()
        Friend WithEvents BrowseButton As New Button() With {.Text = "..."}
        Friend FlashBaudBox As New ComboBox()
        Friend SkipFontBox As New CheckBox() With {.Text = "Skip font"}
        Friend WithEvents WriteButton As New Button() With {.Text = "Write"}
        Friend WithEvents Terminal As New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
        ''' <summary>
        ''' Ticks every 50 ms from construction onwards, but Poll_Tick reads only while Port is
        ''' open.
        ''' </summary>
        Private WithEvents Poll As New Timer() With {.Interval = 50, .Enabled = True}

        Public Sub New()
            Text = "RX113 Flash"
            ClientSize = New Size(620, 392)
            ' Port names are read once, at construction. PortBox stays editable and is bound to
            ' the comm setting, so a name can also be typed in.
            PortBox.Items.AddRange(SerialPort.GetPortNames())
            ' The rates are stored as text and turned into numbers with CInt only when a port
            ' opens. A typed rate that isn't a number fails there and its message is logged.
            For Each box In {BaudBox, FlashBaudBox}
                box.Items.AddRange({"9600", "19200", "38400", "57600", "115200"})
            Next
            Place(PortBox, 8, 8, 140, "comm")
            Place(BaudBox, 152, 8, 80, "baud")
            Place(OpenButton, 236, 8, 60)
            Place(EchoBox, 302, 8, 60, "echo")
            Place(CrLfBox, 366, 8, 70, "crlf")
            Place(MotBox, 8, 36, 260, "mot")
            Place(BrowseButton, 272, 36, 30)
            Place(FlashBaudBox, 306, 36, 80, "baudFlash")
            Place(SkipFontBox, 390, 36, 90, "skipFont")
            Place(WriteButton, 484, 36, 60)
            Place(Terminal, 8, 64, 360)
            Terminal.Height = 320
            ' Ten rows, 32 pixels apart from y=64, so row 9 sits at 64+288=352. The boxes are
            ' named cmd0 to cmd9 and each name is also the box's setting, while the buttons are
            ' send0 to send9; the tests find both by these names.
            For i = 0 To 9
                Dim box As New TextBox() With {.Name = "cmd" & i}
                Dim button As New Button() With {.Name = "send" & i, .Text = "Send"}
                Place(box, 376, 64 + 32 * i, 180, box.Name)
                Place(button, 560, 64 + 32 * i, 52)
                ' The lambda captures the box declared inside this pass of the loop, so each
                ' button sends its own row's text, read at click time, with the line end chosen at
                ' that moment.
                AddHandler button.Click, Sub() Send(box.Text & LineEnd())
            Next
        End Sub

        ' Puts a control on the form and binds it to the named setting, which follows it as the user types.
        Private Sub Place(c As Control, x As Integer, y As Integer, width As Integer, Optional setting As String = Nothing)
            ' Each control keeps its own default height; only Terminal is given a height
            ' afterwards.
            c.SetBounds(x, y, width, c.Height)
            Controls.Add(c)
            If setting IsNot Nothing Then
                My.Settings(setting) = My.Settings(setting) ' Mono saves a value still at its default as empty
                ' CheckBoxes bind Checked and everything else binds Text. OnPropertyChanged writes
                ' the setting on every change, so LineEnd, Send and both click handlers read what
                ' the user has just typed.
                c.DataBindings.Add(If(TypeOf c Is CheckBox, "Checked", "Text"), My.Settings, setting, False, DataSourceUpdateMode.OnPropertyChanged)
            End If
        End Sub

        Private Function LineEnd() As String
            ' Serves both the Enter key and the Send buttons.
            Return If(My.Settings.crlf, vbCrLf, vbCr)
        End Function

        ' Sends text to the open port, and shows it too when echo is set.
        Private Sub Send(text As String)
            ' With the port closed, the text is dropped and not echoed.
            If Not Port.IsOpen Then Return
            Port.Write(text)
            If My.Settings.echo Then Terminal.AppendText(text)
        End Sub

        Private Sub Log(message As String)
            Terminal.AppendText(message & vbCrLf)
        End Sub

        Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click
            Try
                If Port.IsOpen Then
                    Port.Close()
                Else
                    Port.PortName = My.Settings.comm
                    Port.BaudRate = CInt(My.Settings.baud)
                    Port.Open()
                End If
            Catch ex As Exception
                Log(ex.Message)
            End Try
            ' Set after the Try, so a port that failed to open keeps the "Open" caption and its
            ' message stays in the terminal.
            OpenButton.Text = If(Port.IsOpen, "Close", "Open")
        End Sub

        ' A key typed into the terminal goes to the open port instead of into the box.
        Friend Sub Terminal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Terminal.KeyPress
            If Not Port.IsOpen Then Return
            ' Handled is set only while the port is open, so with it closed the keys type into the
            ' box as normal text.
            e.Handled = True
            ' Enter becomes LineEnd(); any other key is sent as its one character. The key reaches
            ' the box only through the echo in Send.
            Send(If(e.KeyChar = vbCr, LineEnd(), e.KeyChar))
        End Sub

        ' Mono raises no DataReceived, so what arrives is polled.
        Private Sub Poll_Tick(sender As Object, e As EventArgs) Handles Poll.Tick
            ' Whatever arrived between ticks appears at most one tick later.
            If Port.IsOpen AndAlso Port.BytesToRead > 0 Then Terminal.AppendText(Port.ReadExisting())
        End Sub

        Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
            Using dialog As New OpenFileDialog() With {.Filter = "Motorola S-record (*.mot)|*.mot", .FileName = MotBox.Text}
                If dialog.ShowDialog() = DialogResult.OK Then MotBox.Text = dialog.FileName
            End Using
        End Sub

        Private Sub WriteButton_Click(sender As Object, e As EventArgs) Handles WriteButton.Click
            ' Frees the port name for the writer's own SerialPort. The terminal has to be reopened
            ' by hand afterwards.
            Port.Close()
            OpenButton.Text = "Open"
            Try
                ' The file is read before any port is opened, so a checksum error or a bad path
                ' stops the write before anything is sent.
                Dim pages = Flash.ReadMot(My.Settings.mot, My.Settings.skipFont)
                ' Uses the flash baud rate, not the terminal's. Using closes the port whether
                ' Write returns or throws.
                Using device As New SerialPort(My.Settings.comm, CInt(My.Settings.baudFlash))
                    device.Open()
                    ' Runs on the UI thread: Log appends straight to Terminal, and the DoEvents
                    ' inside Write keeps the window alive between pages.
                    Flash.Write(device, pages, AddressOf Log)
                End Using
                ' The count is of pages after the font area was dropped.
                Log("Wrote " & pages.Count & " pages")
            Catch ex As Exception
                Log(ex.Message)
            End Try
        End Sub
    End Class
End Namespace
