Imports System.Management
Imports System.IO.Ports
Imports System.Runtime.InteropServices.Marshal

Module MemoryPAT_Comms

#Const DEBUG = False

    Public Const DEBUG As Boolean = False

    ''' <summary>
    ''' Each value is the command byte sent on the wire. The order must match PacketTypes, which is
    ''' indexed by the same byte for debug text.
    ''' </summary>
    Enum Command
        NAK
        ACK
        D_DATA
        E_DATA
        M_MODE
        D_FAULT
        P_TEST
        R_COUNT
    End Enum

    ''' <summary>
    ''' A frame is STX, type, data length, data, ETX, so a command without data is always four
    ''' bytes.
    ''' </summary>
    Enum Packet
        STX = &H2
        ETX = &H3
        NO_DATA = &H0
        MAX_SIZE = &HE1
    End Enum

    Declare Function AllocConsole Lib "kernel32" () As Int32
    Declare Function FreeConsole Lib "kernel32" () As Int32


    Private WithEvents COMPort As New SerialPort

    Private PacketData() As Byte
    Private PacketType As Byte

    Public NumOfRecords As Integer
    Public RecordStart As Integer

    Public UserPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MemoryPAT"
    Public DataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\MemoryPAT"

    Private NumOfDataRecords As Integer
    Public downloadingData As Boolean = False


    ''' <summary>
    ''' Indexed by the command or reply type byte. A type above 7 throws IndexOutOfRangeException,
    ''' because the debugc calls build their text even when debug output is off.
    ''' </summary>
    Private PacketTypes() As String = New String() {"NAK", "ACK", "D_DATA", "E_DATA", "M_MODE", "D_FAULT", "P_TEST", "R_COUNT"}

    Public Sub connectMemoryPAT()

        Dim strPortName As String = ""

        Dim PortsToTry As Dictionary(Of String, String)
        PortsToTry = findCOM("MemoryPAT Tester - SyroVia") ' finds all devices called this name

        ' If several ports match, the last one the loop visits is used.
        For Each entry In PortsToTry
            strPortName = "COM" & entry.Key
        Next

        If strPortName = "" Then
            MsgBox("MemoryPAT could not be found. The software will now close.")
            Main.Close()
        End If

        COMPort.PortName = strPortName
        COMPort.BaudRate = 9200
        COMPort.ReadTimeout = 30000

        ' Try to connect
        Try
            COMPort.Open()
        Catch ex As Exception
            MsgBox("MemoryPAT COM Port Error (" & strPortName & "): " & ex.Message & ". Chances are this is a driver problem, unplug the MemoryPAT then reconnect it and run the software again.")
            Main.Close()
        End Try

        ' Clear out all devices
        executeCommand(Command.NAK)
        processResponse()
        executeCommand(Command.NAK)
        processResponse()
    End Sub

    Public Sub disconnectMemoryPAT()

        Try
            If COMPort.IsOpen Then
                COMPort.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Holds bytes received so far divided by 21 while a download runs, and is reset to 0 when it
    ''' finishes.
    ''' </summary>
    Public Function downloadedRecords()
        Return NumOfDataRecords
    End Function

    ''' <summary>
    ''' Returns True only when the reply type is ACK. Any other reply means the erase was not
    ''' confirmed.
    ''' </summary>
    Public Function eraseMemoryPAT()
        executeCommand(Command.E_DATA)
        processResponse()
        If PacketType = Command.ACK Then
            Return True
        End If
        Return False
    End Function

    Public Sub exportCSV(ByVal fileName As String) ' test feature
        Dim rawData() As Byte
        rawData = LoadRawData(fileName)
        dataToCSV(rawData)
    End Sub

    Public Sub exportXLS(ByVal fileName As String) ' test feature
        Dim rawData() As Byte
        rawData = LoadRawData(fileName)
        dataToXLS(rawData)
    End Sub

    ''' <summary>
    ''' The name is relative to the datafiles folder under DataPath. An empty file gives an empty
    ''' array.
    ''' </summary>
    Public Function LoadRawData(ByVal fileName As String) As Byte()
        Dim info As New System.IO.FileInfo(DataPath & "\datafiles\" & fileName)
        Dim arrByte() As Byte = {}
        Dim file As System.IO.FileStream
        Dim intSize As Long

        file = info.OpenRead()
        intSize = file.Length()

        If (intSize > 0) Then
            ReDim arrByte(intSize - 1)
            file.Read(arrByte, 0, intSize)
            file.Close()
            Return arrByte
        End If

        file.Close()
        Return arrByte

    End Function

    Public Sub downloadRawDataToFile()

        ' The variables we use
        Dim ByteArray() As Byte = {}
        Dim CurrentLength As Integer
        Dim strFileName As String
        Dim RStart() As Byte
        Dim file As System.IO.FileStream

        ' Set the record count, just incase we have to reconnect
        NumOfDataRecords = 0

        ' Start downloading data
        RStart = BitConverter.GetBytes(RecordStart)
        ' The start record is sent as four big-endian bytes, e.g. 300 goes out as 00 00 01 2C.
        Array.Reverse(RStart)
        executeCommand(Command.D_DATA, RStart)
        processResponse()   ' The Packetdata should contain DATA (192 bytes/Max: 225 bytes)... we hope!

        ' Every reply that is not an ACK is treated as data and appended. Each chunk is
        ' acknowledged to request the next, and an ACK reply ends the transfer.
        While Not PacketType = Command.ACK

            CurrentLength = ByteArray.Length
            Array.Resize(ByteArray, CurrentLength + PacketData.Length)
            Array.Copy(PacketData, 0, ByteArray, CurrentLength, PacketData.Length)
            executeCommand(Command.ACK)
            ' Integer division leaves out a partial record, e.g. 192 bytes \ 21 gives 9.
            NumOfDataRecords = (ByteArray.Length) \ 21          ' 1 result take up 21 bytes
            processResponse()  ' Return the next set of data... we hope!

        End While

        ' The record is COMPLETE!!! ---> Create a file, copy the data to the file

        Dim strNow As String
        Dim Now As Date = Date.Now

        ' Construct a File Name (dots instead of slashes and colons)
        strNow = Now.ToString("yyyy.MM.dd - HH.mm.ss")
        strNow = strNow.Replace(":", ".")
        ' The name carries the record count, e.g. "... - 9 records.dat", and FileMode.Create
        ' overwrites a file with the same name.
        strFileName = DataPath & "\datafiles\" & "MemoryPAT - " & strNow.Replace("/", ".") & " - " & NumOfDataRecords & " records.dat"

        file = New System.IO.FileStream(strFileName, IO.FileMode.Create)
        file.Write(ByteArray, 0, ByteArray.Length)
        file.Close()

        NumOfDataRecords = 0
        downloadingData = False


    End Sub
    Public Function getRecordCount()

        ' Ask the question
        executeCommand(Command.R_COUNT)
        processResponse()

        ' Process the answer
        Dim Count As Integer
        ' The reverse happens in place. The reply must hold at least four big-endian bytes, e.g.
        ' 00 00 00 0A gives 10.
        Array.Reverse(PacketData)
        Count = BitConverter.ToInt32(PacketData, 0)

        Return Count
    End Function
    ''' <summary>
    ''' Reads one reply frame into PacketType and PacketData, and blocks until the frame's ETX
    ''' position is reached.
    ''' </summary>
    Public Sub processResponse()

        Dim index As Integer
        Dim dataLeft As Integer
        Dim Details(Packet.MAX_SIZE + 3) As Byte

        ' Read in the data ... assume length is PacketSize + 4
        index = 0
        ' The start value of 255 keeps the loop running until the length byte at index 2 has been
        ' read.
        dataLeft = &HFF ' 255


        Details(index) = CByte(COMPort.ReadByte)


        ' After the length byte, dataLeft counts down once per byte and reaches -1 exactly at the
        ' ETX position, e.g. length 0 gives -1 at index 3. A data byte equal to 3 therefore does
        ' not end the read.
        While Not (Details(index) = Packet.ETX And dataLeft < 0)

            While COMPort.BytesToRead > 0
                index += 1
                Details(index) = CByte(COMPort.ReadByte)

                If index = 2 Then
                    dataLeft = Details(index)
                Else
                    dataLeft -= 1
                End If

            End While

        End While

        ' The type byte uses the same values as Command.
        PacketType = Details(1)

        ' A non-zero length byte counts as True.
        If (Details(2)) Then ' length found

            ReDim PacketData(Details(2) - 1)

            For iter = 0 To Details(2) - 1
                ' Data starts after the STX, type and length bytes.
                PacketData(iter) = Details(iter + 3) ' offset of 3
            Next

            debugc("<-- " & PacketTypes(PacketType) & "  " & PacketData.Length)

        Else ' NO DATA

            ReDim PacketData(-1)

        End If


    End Sub

    Public Sub debugc(ByVal note As String)
#If DEBUG Then
        Console.WriteLine(note)
#End If
    End Sub


    ''' <summary>
    ''' Builds STX, cmd, length, data, ETX, e.g. a 4-byte start record gives an 8-byte frame. The
    ''' data length must fit in a byte, and PacketData is emptied afterwards so no reply data is
    ''' left stale.
    ''' </summary>
    Public Sub executeCommand(ByVal cmd As Byte, ByVal data() As Byte)

        ' Reset the packet data and packet type
        PacketType = 255
        ReDim PacketData(-1)

        Array.Resize(PacketData, data.Length + 4)

        ' Build the command
        PacketData(0) = Packet.STX
        PacketData(1) = cmd
        PacketData(2) = data.Length
        Array.Copy(data, 0, PacketData, 3, data.Length)
        PacketData(PacketData.Length - 1) = Packet.ETX

        debugc("Length: " & data.Length)

        Try

            ' Reconnecting sends its own NAKs through the one-argument overload before this write,
            ' and their replies replace PacketData, so the built command is kept aside meanwhile.
            If COMPort.IsOpen = False Then
                Dim Frame() As Byte = PacketData
                connectMemoryPAT()
                PacketData = Frame
            End If

            ' Write the command
            COMPort.Write(PacketData, 0, PacketData.Length)

        Catch ex As Exception
            MsgBox("MemoryPAT Connection Error: " & ex.Message)
            Main.Close()
        End Try

        debugc("--> " & PacketTypes(cmd) & "  " & ByteArrayToString(PacketData))

        ReDim PacketData(-1)

    End Sub

    Public Sub executeCommand(ByVal cmd As Byte)

        ' Reset the packet data and packet type
        PacketType = 255
        ReDim PacketData(-1)

        Try

            If COMPort.IsOpen = False Then
                connectMemoryPAT()
            End If

            ' Write the command
            COMPort.Write(New Byte() {Packet.STX, cmd, Packet.NO_DATA, Packet.ETX}, 0, 4)

        Catch ex As Exception
            MsgBox("MemoryPAT Connection Error: " & ex.Message)
            Main.Close()
        End Try

        debugc("--> " & PacketTypes(cmd))

    End Sub

    ''' <summary>
    ''' Returns COM number mapped to full device name, e.g. "Device (COM3)" gives key "3". WMI
    ''' failures give an empty result, and strName matching is case-sensitive.
    ''' </summary>
    Private Function findCOM(ByVal strName As String)

        Dim Names As New Dictionary(Of String, String)

        Try

            Dim searcher As New ManagementObjectSearcher( _
                "\root\CIMV2", "SELECT Name FROM CIM_SerialController")

            For Each Serial As ManagementObject In searcher.Get()

                If Serial("Name").ToString().ToUpper.Contains("(COM") Then

                    Dim Key, Value As String
                    Value = Serial("Name").ToString()
                    Key = Serial("Name").ToString().Substring(Serial("Name").ToString().IndexOf("(COM") + 4)
                    Key = Key.TrimEnd(")"c)
                    Names.Add(Key, Value)

                End If

            Next

        Catch ex As Exception

        End Try

        ' Remove any extra COMS that do not contain the requested name
        Dim Filtered As New Dictionary(Of String, String)

        For Each entry In Names
            If entry.Value.Contains(strName) Then
                Filtered.Add(entry.Key, entry.Value)
            End If
        Next

        Return Filtered

    End Function

End Module
