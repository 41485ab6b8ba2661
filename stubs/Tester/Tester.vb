' Stand-in for the MemoryPAT tester, a device. It speaks the tester's side of the frame protocol
' (STX, type, length, data, ETX; the types of the program's Command enum) on its standard input
' and output, which socat joins to a pty that the program opens as its COM port. Its stored tests
' are the 21-byte records in the file named on its command line, read again at every command.
Imports System.IO

Module Tester
    Const STX As Byte = &H2, ETX As Byte = &H3
    Const NAK As Byte = 0, ACK As Byte = 1, D_DATA As Byte = 2, E_DATA As Byte = 3, R_COUNT As Byte = 7
    ' Downloads go out in data frames of the protocol's largest size.
    Const RECORDSIZE As Integer = 21, MAX_DATA As Integer = 225

    Private ReadOnly input As Stream = Console.OpenStandardInput()
    Private ReadOnly output As Stream = Console.OpenStandardOutput()

    Sub Main(args As String())
        Dim recordsFile As String = args(0)
        ' What a download still has to send, or Nothing when no download is under way.
        Dim pending As Byte() = Nothing
        Dim type As Byte, data As Byte() = Nothing

        While ReadFrame(type, data)
            Select Case type
                Case NAK
                    pending = Nothing
                    SendFrame(ACK, New Byte() {})
                Case R_COUNT
                    SendFrame(R_COUNT, BigEndian(File.ReadAllBytes(recordsFile).Length \ RECORDSIZE))
                Case D_DATA
                    Array.Reverse(data)
                    Dim records As Byte() = File.ReadAllBytes(recordsFile)
                    Dim skip As Integer = Math.Min(Math.Max(BitConverter.ToInt32(data, 0) - 1, 0) * RECORDSIZE, records.Length)
                    pending = New Byte(records.Length - skip - 1) {}
                    Array.Copy(records, skip, pending, 0, pending.Length)
                    pending = SendNext(pending)
                Case ACK
                    If pending Is Nothing Then
                        SendFrame(NAK, New Byte() {})
                    Else
                        pending = SendNext(pending)
                    End If
                Case E_DATA
                    File.WriteAllBytes(recordsFile, New Byte() {})
                    SendFrame(ACK, New Byte() {})
                Case Else
                    SendFrame(NAK, New Byte() {})
            End Select
        End While
    End Sub

    ' Sends the next D_DATA frame of a download and returns what is left, or, with nothing left,
    ' ends the download with an ACK frame and returns Nothing.
    Private Function SendNext(pending As Byte()) As Byte()
        If pending.Length = 0 Then
            SendFrame(ACK, New Byte() {})
            Return Nothing
        End If
        Dim size As Integer = Math.Min(pending.Length, MAX_DATA)
        Dim chunk(size - 1) As Byte, rest(pending.Length - size - 1) As Byte
        Array.Copy(pending, chunk, size)
        Array.Copy(pending, size, rest, 0, rest.Length)
        SendFrame(D_DATA, chunk)
        Return rest
    End Function

    Private Function BigEndian(value As Integer) As Byte()
        Dim bytes As Byte() = BitConverter.GetBytes(value)
        Array.Reverse(bytes)
        Return bytes
    End Function

    ' Reads one frame; False at the end of the input.
    Private Function ReadFrame(ByRef type As Byte, ByRef data As Byte()) As Boolean
        Dim b As Integer
        Do
            b = input.ReadByte()
            If b < 0 Then Return False
        Loop Until b = STX
        type = CByte(ReadOne())
        data = New Byte(ReadOne() - 1) {}
        For i As Integer = 0 To data.Length - 1
            data(i) = CByte(ReadOne())
        Next
        ReadOne() ' ETX
        Return True
    End Function

    Private Function ReadOne() As Integer
        Dim b As Integer = input.ReadByte()
        If b < 0 Then Throw New EndOfStreamException()
        Return b
    End Function

    Private Sub SendFrame(type As Byte, data As Byte())
        Dim frame(data.Length + 3) As Byte
        frame(0) = STX
        frame(1) = type
        frame(2) = CByte(data.Length)
        data.CopyTo(frame, 3)
        frame(frame.Length - 1) = ETX
        output.Write(frame, 0, frame.Length)
        output.Flush()
    End Sub
End Module
