' Form1's jobs, against the stand-ins that stubs/run.sh starts, and the rules of reading a .mot file.
Public Class FormTests
    ''' <summary>
    ''' The first two are opened as serial port names; FlashOut is the file the boot-mode device
    ''' writes its pages to.
    ''' </summary>
    Const LoopPort = "/tmp/rx113-loop", BootPort = "/tmp/rx113-boot", FlashOut = "/tmp/rx113-flash.txt"
    ' A page outside the font area and one inside it.
    ReadOnly Records As String() = {"S00600004844521B", "S30EFFFC0010000D0A1113037F80FEAB", "S306FFF80000AA58", "S705FFFC0000FF"}

    ' Form1 shown, with the Port box set as a user types it.
    Private Shared Function Start(port As String) As Form1
        Dim form As New Form1()
        form.Show()
        ' Through the data binding this sets the comm setting, which both click handlers read.
        form.PortBox.Text = port
        Return form
    End Function

    ' Lets the form's timer run until the terminal shows text, and gives what it shows.
    Private Shared Function WaitFor(form As Form1, text As String) As String
        ' Gives up after five seconds and returns whatever is shown, so a failing assert prints
        ' the actual terminal text.
        Dim giveUp = Now.AddSeconds(5)
        While Not form.Terminal.Text.Contains(text) AndAlso Now < giveUp
            ' Lets the Poll timer tick on this thread while the test waits.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return form.Terminal.Text
    End Function

    Private Shared Function Mot(ParamArray lines As String()) As String
        ' GetTempFileName creates an empty file, which WriteAllLines then overwrites.
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Return path
    End Function

    <Fact>
    Sub TypedLineIsSentEchoedAndWhatComesBackShown()
        Using form = Start(LoopPort)
            form.EchoBox.Checked = True
            form.CrLfBox.Checked = True
            form.OpenButton.PerformClick()
            For Each key In "ver" & vbCr
                form.Terminal_KeyPress(form.Terminal, New KeyPressEventArgs(key))
            Next
            ' The line shows twice: once from the echo and once as it comes back from the port.
            ' Enter became vbCrLf because CR+LF is checked.
            Dim twice = "ver" & vbCrLf & "ver" & vbCrLf
            Assert.Equal(twice, WaitFor(form, twice))
            form.OpenButton.PerformClick()
        End Using
    End Sub

    <Fact>
    Sub StoredCommandButtonSendsItsText()
        Using form = Start(LoopPort)
            form.EchoBox.Checked = False
            form.CrLfBox.Checked = False
            form.Controls("cmd3").Text = "led 1"
            form.OpenButton.PerformClick()
            CType(form.Controls("send3"), Button).PerformClick()
            Assert.Equal("led 1" & vbCr, WaitFor(form, "led 1" & vbCr))
            ' The binding wrote the typed text to the setting without the box losing focus.
            Assert.Equal("led 1", Global.My.Settings.cmd3)
            form.OpenButton.PerformClick()
        End Using
    End Sub

    <Fact>
    Sub PortThatCannotBeOpenedGivesAMessage()
        Using form = Start("/tmp/rx113-none")
            form.OpenButton.PerformClick()
            Assert.False(form.Port.IsOpen)
            Assert.NotEmpty(form.Terminal.Text)
        End Using
    End Sub

    <Fact>
    Sub WriteWithSkipFontLeavesTheFontArea()
        ' Deleting first means output left by an earlier run can't make the test pass.
        File.Delete(FlashOut)
        Using form = Start(BootPort)
            form.MotBox.Text = Mot(Records)
            form.SkipFontBox.Checked = True
            form.WriteButton.PerformClick()
            Assert.Contains("Wrote 1 pages", form.Terminal.Text)
        End Using
        ' The record at FFFC0010 gives 9 bytes at offset 16 of page FFFC0000, so the page is 16 FF
        ' bytes (32 F's), 18 hex digits of data, then 256-16-9=231 FF bytes (462 F's). The record
        ' at FFF80000 lies in the font area and is skipped.
        Dim page = New String("F"c, 32) & "000D0A1113037F80FE" & New String("F"c, 462)
        Assert.Equal({"FFFC0000 " & page}, File.ReadAllLines(FlashOut))
    End Sub

    <Fact>
    Sub DeviceThatAnswersWronglyStopsTheWrite()
        ' The loop port returns the sync byte 0, so sync succeeds. It then returns 55 where E6 was
        ' expected, so Command throws.
        Using form = Start(LoopPort)
            form.MotBox.Text = Mot(Records)
            form.WriteButton.PerformClick()
            Assert.Contains("Device answered 55", form.Terminal.Text)
        End Using
    End Sub

    <Fact>
    Sub RecordsGiveTwoThreeAndFourByteAddresses()
        ' S104123401B4 puts 01 at 1234, so page 1200, offset 34; offset 35 stays FF. The keys come
        ' out ascending because the dictionary is sorted.
        Dim pages = Flash.ReadMot(Mot("S104123401B4", "S205123456025C", "S306FFFFFFFF03FA"), False)
        Assert.Equal(New UInteger() {&H1200UI, &H123400UI, &HFFFFFF00UI}, pages.Keys)
        Assert.Equal({1, &HFF, 2, 3}, {pages(&H1200UI)(&H34), pages(&H1200UI)(&H35), pages(&H123400UI)(&H56), pages(&HFFFFFF00UI)(&HFF)})
    End Sub

    <Fact>
    Sub WrongChecksumIsRefused()
        ' 04+12+34+01+B5 is 100 hex, whose low byte 00 is not FF.
        Assert.Throws(Of InvalidDataException)(Function() Flash.ReadMot(Mot("S104123401B5"), False))
    End Sub
End Class
