' MemoryPAT_Comms against the stand-in tester on a pty, as the program's jobs call it.
<Collection("Tester")>
Public Class CommsTests
    Private ReadOnly datafiles As String = DataPath & "\datafiles\"

    ' The count's reply data, 00 00 00 03, holds a 3 just before the ETX: processResponse reads on
    ' to the ETX position all the same.
    <Fact>
    Public Sub Connect_ReadsRecordCount()
        File.WriteAllBytes(TesterFixture.RecordsFile, TesterFixture.Records(3))
        disconnectMemoryPAT()
        Assert.Equal(3, getRecordCount())
    End Sub

    ' As the window reads the count and a click on Download follows with 5 chosen: a 225-byte
    ' data frame and a 122-byte one, each acknowledged. The 11 bytes after record 20 are saved
    ' but not counted in the name. Then from 17 with the port closed, so the command reconnects
    ' before it is written.
    <Fact>
    Public Sub Download_FromStartRecord_SavesThoseRecords()
        Dim stored As Byte() = TesterFixture.Records(20).Concat(New Byte(10) {}).ToArray()
        File.WriteAllBytes(TesterFixture.RecordsFile, stored)
        Assert.Equal(20, getRecordCount())
        For Each start As Integer In {5, 17}
            RecordStart = start
            NumOfRecords = 21 - start
            downloadingData = True
            Dim saved As FileInfo = TesterFixture.NewFile(datafiles, AddressOf downloadRawDataToFile)
            Assert.Matches("^MemoryPAT - \d{4}\.\d\d\.\d\d - \d\d\.\d\d\.\d\d - " & (21 - start) & " records\.dat$", saved.Name)
            Assert.Equal(stored.Skip((start - 1) * 21), File.ReadAllBytes(saved.FullName))
            Assert.False(downloadingData)
            disconnectMemoryPAT()
        Next
    End Sub

    <Fact>
    Public Sub Erase_EmptiesTester()
        File.WriteAllBytes(TesterFixture.RecordsFile, TesterFixture.Records(2))
        Assert.True(eraseMemoryPAT())
        Assert.Equal(0, getRecordCount())
    End Sub
End Class
