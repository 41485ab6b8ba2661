' MemoryPAT_Comms against the stand-in tester on a pty, as the program's jobs call it.
<Collection("Tester")>
Public Class CommsTests
    Private ReadOnly datafiles As String = DataPath & "\datafiles\"

    Public Sub New()
        Directory.CreateDirectory(datafiles)
    End Sub

    ' The count's reply data, 00 00 00 03, holds a 3 just before the ETX: processResponse reads on
    ' to the ETX position all the same.
    <Fact>
    Public Sub Connect_ReadsRecordCount()
        File.WriteAllBytes(TesterFixture.RecordsFile, TesterFixture.Records(3))
        disconnectMemoryPAT()
        Assert.Equal(3, getRecordCount())
    End Sub

    ' As the window reads the count and a click on Download follows with 5 chosen: two data
    ' frames, each acknowledged.
    <Fact>
    Public Sub Download_FromStartRecord_SavesThoseRecords()
        Dim stored As Byte() = TesterFixture.Records(12)
        File.WriteAllBytes(TesterFixture.RecordsFile, stored)
        Assert.Equal(12, getRecordCount())
        RecordStart = 5
        NumOfRecords = 8
        downloadingData = True
        Dim saved As FileInfo = TesterFixture.NewFile(datafiles, AddressOf downloadRawDataToFile)
        Assert.Matches("^MemoryPAT - \d{4}\.\d\d\.\d\d - \d\d\.\d\d\.\d\d - 8 records\.dat$", saved.Name)
        Assert.Equal(stored.Skip(4 * 21), File.ReadAllBytes(saved.FullName))
        Assert.False(downloadingData)
    End Sub

    <Fact>
    Public Sub Erase_EmptiesTester()
        File.WriteAllBytes(TesterFixture.RecordsFile, TesterFixture.Records(2))
        Assert.True(eraseMemoryPAT())
        Assert.Equal(0, getRecordCount())
    End Sub
End Class
