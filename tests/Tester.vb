Imports System.Threading

' Joins the program's COM port to the stand-in tester as the start command does: socat links a
' pty as COM5 in a new working folder, the WMI stand-in names it, and the tester holds the records
' that each test writes to RecordsFile.
Public Class TesterFixture
    Implements IDisposable

    Public Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public Shared ReadOnly RecordsFile As String = Path.Combine(Folder, "records.dat")
    ' The folder of the test build, which holds the program and the tester.
    Public Shared ReadOnly Bin As String = Path.GetDirectoryName(GetType(TesterFixture).Assembly.Location)
    Private ReadOnly socat As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        File.WriteAllBytes(RecordsFile, New Byte() {})
        Dim tester As String = Path.Combine(Bin, "Tester.exe")
        socat = Process.Start("socat", "pty,raw,echo=0,link=" & Folder & "/COM5 ""EXEC:mono " & tester & " " & RecordsFile & """")
        Do Until File.Exists(Path.Combine(Folder, "COM5"))
            Thread.Sleep(100)
        Loop
        Directory.SetCurrentDirectory(Folder)
        Environment.SetEnvironmentVariable("WMI_SERIAL_CONTROLLERS", "MemoryPAT Tester - SyroVia (COM5)")
        Directory.CreateDirectory(DataPath & "\datafiles\")
    End Sub

    ' One 21-byte record in the tester's layout: big-endian ID, overall P/F, test type, surge
    ' voltage, lead length, power on, earth P/F, earth continuity (2 bytes), insulation P/F,
    ' insulation resistance (4 bytes), 3 unread bytes, polarity.
    Public Shared Function Record(id As UInteger, testType As Byte, earth As UShort, insulation As UInteger,
                                  Optional powerOn As Byte = 2, Optional polarity As Byte = 3) As Byte()
        Dim r As Byte() = {0, 0, 0, 0, 1, testType, 1, 4, powerOn, 1, 0, 0, 1, 0, 0, 0, 0, 0, 0, 0, polarity}
        BigEndian(id).CopyTo(r, 0)
        Array.Copy(BigEndian(earth), 2, r, 10, 2)
        BigEndian(insulation).CopyTo(r, 13)
        Return r
    End Function

    ' Records 1 to count, of every test type in turn.
    Public Shared Function Records(count As Integer) As Byte()
        Return Enumerable.Range(1, count).SelectMany(Function(i) Record(CUInt(i), CByte(i Mod 4), CUShort(i), CUInt(i * 1000000))).ToArray()
    End Function

    ' The one file that the action adds to the folder.
    Public Shared Function NewFile(folder As String, action As Action) As FileInfo
        Dim before As String() = New DirectoryInfo(folder).GetFiles().Select(Function(f) f.Name).ToArray()
        action()
        Return New DirectoryInfo(folder).GetFiles().Single(Function(f) Not before.Contains(f.Name))
    End Function

    Private Shared Function BigEndian(value As UInteger) As Byte()
        Dim bytes As Byte() = BitConverter.GetBytes(value)
        Array.Reverse(bytes)
        Return bytes
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        disconnectMemoryPAT()
        socat.Kill()
    End Sub
End Class

<CollectionDefinition("Tester")>
Public Class TesterCollection
    Implements ICollectionFixture(Of TesterFixture)
End Class
