' Stand-in for an RX113 in serial boot mode, since no chip is to be had here: socat joins its standard input and
' output to a pseudo-terminal. It answers the sync, erase and program commands, checks each SUM and address
' alignment, keeps the flash as pages, and at the program's end command writes the pages that it holds to the
' file named on its command line, one line a page: the address, a space and the 256 bytes, in hex.
Module Program
    ReadOnly Host As Stream = Console.OpenStandardInput(), Device As Stream = Console.OpenStandardOutput()
    ReadOnly Flash As New SortedDictionary(Of UInteger, Byte())

    ' Reads n more bytes of the command; ends when the host is gone.
    Sub Take(command As List(Of Byte), n As Integer)
        For i = 1 To n
            Dim b = Host.ReadByte()
            If b < 0 Then End
            command.Add(CByte(b))
        Next
    End Sub

    Function Address(command As List(Of Byte), at As Integer) As UInteger
        Return BitConverter.ToUInt32(command.GetRange(at, 4).AsEnumerable().Reverse().ToArray(), 0)
    End Function

    ' 06 for a command whose SUM and address alignment are right, else the error byte and its code.
    Function Check(command As List(Of Byte), a As UInteger, mask As UInteger, errorByte As Byte) As Byte()
        If (command.Sum(Function(b) CInt(b)) And &HFF) <> 0 Then Return {errorByte, &H11}
        If a <> &HFFFFFFFFUI AndAlso (a And mask) <> 0 Then Return {errorByte, &H2A}
        Return {6}
    End Function

    Sub Main(args As String())
        Do
            Dim command As New List(Of Byte)
            Take(command, 1)
            Dim reply As Byte() = {6}
            Select Case command(0)
                Case 0
                    reply = {0}
                Case &H55
                    reply = {&HE6}
                Case &H58
                    Take(command, 6)
                    Dim a = Address(command, 2)
                    reply = Check(command, a, &H3FF, &HD8)
                    If reply(0) = 6 AndAlso a <> &HFFFFFFFFUI Then
                        For i = 0 To 3
                            Flash.Remove(a + CUInt(i * 256))
                        Next
                    End If
                Case &H50
                    Take(command, 4)
                    Dim a = Address(command, 1)
                    Take(command, If(a = &HFFFFFFFFUI, 1, 257))
                    reply = Check(command, a, &HFF, &HD0)
                    If reply(0) <> 6 Then
                    ElseIf a = &HFFFFFFFFUI Then
                        File.WriteAllLines(args(0), Flash.Select(Function(p) p.Key.ToString("X8") & " " & BitConverter.ToString(p.Value).Replace("-", "")))
                    ElseIf Flash.ContainsKey(a) AndAlso Flash(a).Any(Function(b) b <> &HFF) Then
                        reply = {&HD0, &H53}
                    Else
                        Flash(a) = command.GetRange(5, 256).ToArray()
                    End If
            End Select
            Device.Write(reply, 0, reply.Length)
            Device.Flush()
        Loop
    End Sub
End Module
