' The record parse rules of MemoryPAT_Data, and the CSV and XLSX exports that rest on them.
Public Class ParseTests

    ''' <summary>
    ''' The ID 4294967295 is the largest unsigned 32-bit value, so the ID must be read unsigned.
    ''' Insulation 12345678 comes out as 12.3 and earth 500 as 500. Polarity byte 3 stays blank for
    ''' Class 1.
    ''' </summary>
    <Fact>
    Public Sub ClassOne_ReadsEveryFieldButPolarity()
        Dim record As Byte() = TesterFixture.Record(4294967295UI, 0, 500, 12345678)
        Assert.Equal("4294967295,Class 1,Pass,On,20,500,Pass,250,12.3,Pass,", getCSVRecord(record))
        ' The CSV line has 11 fields, the last one empty, so this also checks that the XLSX row
        ' has the same 11 cells in the same order.
        Assert.Equal(getCSVRecord(record).Split(","c), getXLSRecord(record))
    End Sub

    ''' <summary>
    ''' Type 2 blanks the three earth fields. Type 3 blanks power-on but fills polarity, where byte
    ''' 3 reads Pass and byte 2 reads Fail.
    ''' </summary>
    <Fact>
    Public Sub ClassTwoAndPowerCord_BlankTheFieldsTheyLack()
        Assert.Equal("7,Class 2,Pass,On,,,,250,12.3,Pass,", getCSVRecord(TesterFixture.Record(7, 2, 500, 12345678)))
        Assert.Equal("8,Power Cord,Pass,,20,500,Pass,250,12.3,Pass,Pass", getCSVRecord(TesterFixture.Record(8, 3, 500, 12345678)))
        Assert.Equal("9,Power Cord,Pass,,20,500,Pass,250,12.3,Pass,Fail", getCSVRecord(TesterFixture.Record(9, 3, 500, 12345678, polarity:=2)))
    End Sub

    ''' <summary>
    ''' Earth 65535 and insulation above 20000000 print as limits, while 65534 and exactly 20000000
    ''' (shown as 20) print as values. Unknown type 10 shows as hA, power-on 0 is blank and power-on
    ''' 1 is Off.
    ''' </summary>
    <Fact>
    Public Sub OutOfRangeAndLimitValues()
        Assert.Equal("10,UNKNOWN (hA),Pass,,20,>2000,Pass,250,>20.0,Pass,", getCSVRecord(TesterFixture.Record(10, 10, 65535, 20000001, powerOn:=0)))
        Assert.Equal("11,Class 1,Pass,Off,20,65534,Pass,250,20,Pass,", getCSVRecord(TesterFixture.Record(11, 0, 65534, 20000000, powerOn:=1)))
    End Sub
End Class

''' <summary>
''' The collection's TesterFixture creates DataPath's datafiles folder, which the constructor writes
''' into without creating it.
''' </summary>
<Collection("Tester")>
Public Class ExportTests
    ' Five records and 11 bytes of a sixth, which the exports leave out.
    Private ReadOnly stored As Byte() = TesterFixture.Records(5).Concat(New Byte(10) {}).ToArray()

    Public Sub New()
        For Each folder As String In {UserPath & "\csv\", UserPath & "\xls\"}
            Directory.CreateDirectory(folder)
        Next
        File.WriteAllBytes(DataPath & "\datafiles\export.dat", stored)
    End Sub

    ''' <summary>
    ''' The index is zero-based into stored, so record 2 is bytes 42 to 62.
    ''' </summary>
    Private Function StoredRecord(index As Integer) As Byte()
        Return stored.Skip(index * 21).Take(21).ToArray()
    End Function

    <Fact>
    Public Sub ExportCSV_WritesHeaderAndOneLinePerRecord()
        Dim csv As FileInfo = TesterFixture.NewFile(UserPath & "\csv\", Sub() exportCSV("export.dat"))
        Dim lines As String() = File.ReadAllLines(csv.FullName)
        Assert.Equal(".csv", csv.Extension)
        Assert.StartsWith("Unique Test ID, Test type, Overall P/F,", lines(0))
        Assert.Equal("1,UNKNOWN (h1),Pass,On,20,1,Pass,250,1,Pass,", lines(1))
        Assert.Equal(Enumerable.Range(0, 5).Select(Function(i) getCSVRecord(StoredRecord(i))), lines.Skip(1))
    End Sub

    <Fact>
    Public Sub ExportXLS_WritesHeaderRowsAndOneRowPerRecord()
        Dim xlsx As FileInfo = TesterFixture.NewFile(UserPath & "\xls\", Sub() exportXLS("export.dat"))
        Using package As New OfficeOpenXml.ExcelPackage(xlsx)
            Dim sheet As OfficeOpenXml.ExcelWorksheet = package.Workbook.Worksheets("MemoryPAT records")
            Assert.Equal("Test & Overall Outcome", sheet.Cells("A1").Text)
            Assert.Equal("Polarity Test", sheet.Cells("K1").Text)
            Assert.Equal("ID", sheet.Cells("A2").Text)
            Assert.Equal("FFE6E6FA", sheet.Cells("A3").Style.Fill.BackgroundColor.Rgb) ' Lavender
            For i As Integer = 0 To 4
                Dim row As Integer = i + 3
                Assert.Equal(getXLSRecord(StoredRecord(i)), Enumerable.Range(1, 11).Select(Function(column) sheet.Cells(row, column).Text))
            Next
            ' Row 8 follows the fifth record, so the 11-byte remainder adds no row.
            Assert.Equal("", sheet.Cells("A8").Text)
        End Using
    End Sub
End Class
