Namespace RX113_Flash_win7
    ' Reads a Motorola S-record file into 256-byte pages and writes them into the RX113 through its serial boot mode.
    Module Flash
        ' The lower half of the 512 KB code flash, where the board keeps its font.
        Const FontStart As UInteger = &HFFF80000UI, FontEnd As UInteger = &HFFFBFFFFUI

        ' The pages that the S1, S2 and S3 records of the file give, by address; bytes that no record gives are FF.
        Function ReadMot(path As String, skipFont As Boolean) As SortedDictionary(Of UInteger, Byte())
            Dim pages As New SortedDictionary(Of UInteger, Byte())
            For Each line In File.ReadAllLines(path)
                line = line.Trim()
                If line.Length < 4 OrElse line(0) <> "S"c OrElse line(1) < "1"c OrElse line(1) > "3"c Then Continue For
                Dim b(line.Length \ 2 - 2) As Byte
                For i = 0 To b.Length - 1
                    b(i) = Convert.ToByte(line.Substring(2 + 2 * i, 2), 16)
                Next
                If (b.Sum(Function(x) CInt(x)) And &HFF) <> &HFF Then Throw New InvalidDataException("Checksum error: " & line)
                Dim size = Val(line(1)) + 1, address As UInteger = 0
                For i = 1 To size
                    address = address << 8 Or b(i)
                Next
                For i = size + 1 To b.Length - 2
                    Dim a = address + CUInt(i - size - 1), page As Byte() = Nothing
                    If skipFont AndAlso a >= FontStart AndAlso a <= FontEnd Then Continue For
                    If Not pages.TryGetValue(a And &HFFFFFF00UI, page) Then
                        page = Enumerable.Repeat(CByte(&HFF), 256).ToArray()
                        pages.Add(a And &HFFFFFF00UI, page)
                    End If
                    page(CInt(a And &HFF)) = b(i)
                Next
            Next
            Return pages
        End Function

        ' The boot-mode exchange: sync, erase the blocks that hold the pages, then program the pages.
        Sub Write(port As SerialPort, pages As SortedDictionary(Of UInteger, Byte()), log As Action(Of String))
            port.ReadTimeout = 100
            For i = 1 To 30
                port.Write({0}, 0, 1)
                Try
                    If port.ReadByte() = 0 Then Exit For
                Catch ex As TimeoutException
                End Try
            Next
            port.ReadTimeout = 2000
            Command(port, &HE6, &H55)
            log("Erasing")
            Command(port, 6, &H48)
            For Each block In pages.Keys.Select(Function(a) a And &HFFFFFC00UI).Distinct()
                Command(port, 6, &H58, 4, block)
            Next
            Command(port, 6, &H58, 4, &HFFFFFFFFUI)
            log("Programming")
            Command(port, 6, &H43)
            For Each page In pages
                Command(port, 6, &H50, page.Key, page.Value)
                Application.DoEvents()
            Next
            Command(port, 6, &H50, &HFFFFFFFFUI)
        End Sub

        ' Sends bytes, big-endian addresses and data, with SUM after them when there is more than one byte,
        ' and checks the answer; a device that refuses sends an error byte and then its code.
        Private Sub Command(port As SerialPort, answer As Byte, ParamArray parts() As Object)
            Dim bytes As New List(Of Byte)
            For Each part In parts
                If TypeOf part Is UInteger Then part = BitConverter.GetBytes(CUInt(part)).Reverse().ToArray()
                If TypeOf part Is Byte() Then bytes.AddRange(part) Else bytes.Add(CByte(part))
            Next
            If bytes.Count > 1 Then bytes.Add(CByte(-bytes.Sum(Function(x) CInt(x)) And &HFF))
            port.Write(bytes.ToArray(), 0, bytes.Count)
            Dim got = port.ReadByte()
            If got = answer Then Return
            Dim message = "Device answered " & Hex(got)
            If got = &HD8 OrElse got = &HD0 Then message &= ", error " & Hex(port.ReadByte())
            Throw New IOException(message)
        End Sub
    End Module
End Namespace
