Imports OfficeOpenXml

Module MemoryPAT_Data

    ''' <summary>
    ''' Tables are indexed by the raw byte, and out-of-range values become "UNKNOWN (hXX)". The
    ''' parsers compare against the TT(2) and TT(3) texts, so editing them changes which fields are
    ''' blanked.
    ''' </summary>
    Private PF() As String = New String() {"Fail", "Pass"}
    Private TT() As String = New String() {"Class 1", "UNKNOWN (h1)", "Class 2", "Power Cord"}
    Private SV() As String = New String() {"500", "250"}
    Private LL() As String = New String() {"1", "5", "10", "15", "20", "25", "30", "35", "40", "45", "50"}

    ''' <summary>
    ''' Value 0 gives an empty cell.
    ''' </summary>
    Private PO_PF() As String = New String() {"", "Off", "On"}
    ''' <summary>
    ''' Only value 3 reads Pass, and 0 to 2 read Fail.
    ''' </summary>
    Private P_PF() As String = New String() {"Fail", "Fail", "Fail", "Pass"}

    ''' <summary>
    ''' Record offsets: 0-3 ID, 4 overall P/F, 5 test type, 6 surge voltage, 7 lead length, 8 power
    ''' on, 9 earth P/F, 10-11 earth continuity, 12 insulation P/F, 13-16 insulation resistance, 20
    ''' polarity. Bytes 17-19 are not read.
    ''' </summary>
    Const RECORDSIZE = 21
    ''' <summary>
    ''' There are two header rows, so record n goes on row n + 3.
    ''' </summary>
    Const HEADER_OFFSET = 2

    Public Sub dataToXLS(ByRef downData() As Byte)

        Try
            Dim ByteArray() As Byte

            Dim Now As Date
            Dim strFileName As String

            ' Create a file...
            Now = Date.Now
            ' The current-culture date text has ":" and "/" replaced because they are not allowed
            ' in file names.
            strFileName = Now
            strFileName = strFileName.Replace(":", ".")
            strFileName = UserPath & "\xls\" & strFileName.Replace("/", "-") & ".xlsx"
            Dim NewFile As New System.IO.FileInfo(strFileName)

            ' Create the Excel package
            Dim pck As New ExcelPackage(NewFile)

            ' and the first worksheet
            Dim ws As ExcelWorksheet = pck.Workbook.Worksheets.Add("MemoryPAT records")

            ''''' Create fancy column headers and borders
            ws.Cells("A1:K1").Style.Font.Bold = True

            ws.Cells("A1").Value = "Test & Overall Outcome"
            ws.Cells("D1").Value = "Power ON Test"
            ws.Cells("E1").Value = "Earth Continuity Test"
            ws.Cells("H1").Value = "Insulation Resistance Test"
            ws.Cells("K1").Value = "Polarity Test"

            ' Fill the header
            ws.Cells("A:K").Style.Fill.PatternType = Style.ExcelFillStyle.Solid
            ws.Cells("A:C").Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.Lavender)
            ws.Cells("D:D").Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.PaleGreen)
            ws.Cells("E:G").Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.LightSalmon)
            ws.Cells("H:J").Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.PaleGoldenrod)
            ws.Cells("K:K").Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.LightCyan)

            ' Build a fancy box
            ws.Cells("A1:K1").Style.Border.Top.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("A2:K2").Style.Border.Bottom.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("A1:A2").Style.Border.Left.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("D1:D2").Style.Border.Left.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("E1:E2").Style.Border.Left.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("H1:H2").Style.Border.Left.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("K1:K2").Style.Border.Left.Style = Style.ExcelBorderStyle.Medium
            ws.Cells("K1:K2").Style.Border.Right.Style = Style.ExcelBorderStyle.Medium


            ' Input the column headers... one cell at a time
            Dim ColHeaders() As String = New String() {"ID", "Test type", "Pass / Fail", "On / Off", "Length (Mtrs)", "Milliohms", "Pass / Fail", "Voltage", "Megaohms", "Pass / Fail", "Pass / Fail"}
            Dim ColIter As Integer = 1

            For Each ColHeader As String In ColHeaders

                ws.Cells(2, ColIter).Style.Font.Bold = True
                ws.Cells(2, ColIter).Value = ColHeader
                ColIter = ColIter + 1

            Next


            ' Get the total number of records (21 bytes per record)
            Dim Records As Integer = (downData.Length) \ RECORDSIZE

            ReDim ByteArray(RECORDSIZE)

            ' Write each record, one after another
            For CurrentRecordIter = 0 To (Records - 1)

                ' Copy one record
                Array.Copy(downData, (CurrentRecordIter * RECORDSIZE), ByteArray, 0, RECORDSIZE)

                ' Write the data, onto the file
                Dim iter As Integer = 1

                ' Values are written as strings, so Excel stores the numbers as text.
                For Each Str As String In getXLSRecord(ByteArray)

                    ' Write the data
                    ws.Cells(CurrentRecordIter + HEADER_OFFSET + 1, iter).Value = Str
                    iter = iter + 1

                Next

            Next

            ' Finally, finish up with some fiddly bits
            pck.Workbook.Properties.Title = "MemoryPAT Results"
            pck.Workbook.Properties.Author = "SyroVia Ltd."
            pck.Workbook.Properties.Comments = "This file will contain data downloaded from you MemoryPAT"
            pck.Workbook.Properties.Company = "SyroVia Ltd."

            ' Automatically adjust the columns
            ws.Cells("A2:C" & (Records + HEADER_OFFSET)).AutoFitColumns()
            ws.Cells("D1:D" & (Records + HEADER_OFFSET)).AutoFitColumns()
            ws.Cells("E2:G" & (Records + HEADER_OFFSET)).AutoFitColumns()
            ws.Cells("H2:J" & (Records + HEADER_OFFSET)).AutoFitColumns()
            ws.Cells("K1:K" & (Records + HEADER_OFFSET)).AutoFitColumns()

            ' Freeze the first 2 rows... so we can always see the header row
            ws.View.FreezePanes(3, 1)

            ' Save the file to disk
            pck.Save()
            pck.Dispose()


            ' Open the file...
            Process.Start(strFileName)


        Catch ex As IO.IOException
            MsgBox(ex.ToString)
        End Try

    End Sub

    Public Sub dataToCSV(ByRef downData() As Byte)

        Try
            Dim ByteArray() As Byte

            Dim Now As Date
            Dim strFileName As String

            ' Create a file...
            Now = Date.Now
            strFileName = Now
            strFileName = strFileName.Replace(":", ".")
            strFileName = UserPath & "\csv\" & strFileName.Replace("/", "-") & ".csv"
            Dim textWriter As System.IO.TextWriter = New System.IO.StreamWriter(strFileName)

            ' Get the total number of records (21 bytes per record)
            Dim Records As Integer = (downData.Length) \ RECORDSIZE


            ReDim ByteArray(RECORDSIZE)


            ' Write the headers
            textWriter.WriteLine("Unique Test ID, Test type, Overall P/F, Power On Test P/F, Long lead, Earth Continuity, Earth Continuity P/F, Surge voltage, Insulation Resitance MΩ, Insulation Resistance P/F, Polarity P/F")
            textWriter.Flush()


            ' Write each record, one after another
            For CurrentRecordIter = 0 To (Records - 1)

                ' Copy one record
                Array.Copy(downData, (CurrentRecordIter * RECORDSIZE), ByteArray, 0, RECORDSIZE)

                ' Write the data, onto the file
                textWriter.WriteLine(getCSVRecord(ByteArray))
                textWriter.Flush()

            Next

            textWriter.Close()
            textWriter = Nothing

            ' Open the file...
            Process.Start(strFileName)

        Catch ex As IO.IOException
            MsgBox(ex.ToString)
        End Try

    End Sub

    Public Function getCSVRecord(ByRef record() As Byte) As String

        ' Fields are not quoted, which works because none of the parsed values contain commas.
        getCSVRecord = parseID(record) & "," & parseTT(record) & "," & parseOVPF(record) & "," & parsePOPF(record) & "," & parseLL(record) & "," & parseEC(record) & "," & parseECPF(record) & "," & parseSV(record) & "," & parseIR(record) & "," & parseIRPF(record) & "," & parsePPF(record)

    End Function

    Public Function getXLSRecord(ByRef record() As Byte) As String()

        getXLSRecord = New String() {parseID(record), parseTT(record), parseOVPF(record), parsePOPF(record), parseLL(record), parseEC(record), parseECPF(record), parseSV(record), parseIR(record), parseIRPF(record), parsePPF(record)}

    End Function

    ''' <summary>
    ''' The ID is unsigned 32-bit big-endian. Zero-padding to 8 bytes before ToInt64 keeps high
    ''' values positive, e.g. FF FF FF FF gives 4294967295.
    ''' </summary>
    Private Function parseID(ByRef record() As Byte) As String

        ' Unique Test IDs are 32 bits (4 bytes)
        Dim ID(3) As Byte
        Array.Copy(record, 0, ID, 0, 4)

        ' Flip the endianness
        Array.Reverse(ID)

        ' Now we need to resize it for the .Net conversion method
        Array.Resize(ID, 8)
        Return BitConverter.ToInt64(ID, 0)

    End Function

    Public Function parseOVPF(ByRef record() As Byte) As String

        ' Overall Pass/Fail is 8 bits (1 byte)
        Return genericParse(record(4), PF)

    End Function

    Public Function parseTT(ByRef record() As Byte) As String

        ' Test Type is 8 bits (1 byte)
        Return genericParse(record(5), TT)

    End Function

    Public Function parseSV(ByRef record() As Byte) As String

        ' SV is 8 bits (1 byte)
        Return genericParse(record(6), SV)

    End Function

    Public Function parseLL(ByRef record() As Byte) As String

        ' Long Lead is 8 bits (1 byte)... but doesn't exist if the Test Type is Class II
        If Not parseTT(record) = TT(2) Then
            Return genericParse(record(7), LL)
        End If

        Return ""

    End Function

    Public Function parsePOPF(ByRef record() As Byte) As String

        ' Power ON Test is 8 bits (1 byte)... but doesn't exist if the Test Type is power cord
        If Not parseTT(record) = TT(3) Then
            Return genericParse(record(8), PO_PF)
        End If

        Return ""
    End Function

    Public Function parseECPF(ByRef record() As Byte) As String

        ' PF is 8 bits (1 byte)... but doesn't exist if the Test Type is Class II
        If Not parseTT(record) = TT(2) Then
            Return genericParse(record(9), PF)
        End If

        Return ""

    End Function

    ''' <summary>
    ''' This is unsigned 16-bit big-endian, e.g. 01 F4 gives 500. 65535 is shown as "&gt;2000".
    ''' </summary>
    Private Function parseEC(ByRef record() As Byte) As String
        ' Earth continuity is 16 bits (2 bytes)... but doesn't exist if the Test Type is Class II
        If Not parseTT(record) = TT(2) Then

            Dim EC(1) As Byte
            Array.Copy(record, 10, EC, 0, 2)
            Array.Reverse(EC)
            Array.Resize(EC, 4)
            Dim ECnum As Double = BitConverter.ToInt32(EC, 0)

            If ECnum = 65535 Then Return ">2000"
            Return ECnum
        End If
        Return ""
    End Function

    Public Function parseIRPF(ByRef record() As Byte) As String

        ' Insulation resistance PF is 8 bits (1 byte)
        Return genericParse(record(12), PF)

    End Function

    ''' <summary>
    ''' The raw value is unsigned 32-bit big-endian divided by 1,000,000, e.g. 12,345,678 gives
    ''' 12.3. Only values above 20 show "&gt;20.0".
    ''' </summary>
    Private Function parseIR(ByRef record() As Byte) As String

        ' Insulation resistance is (0.0 to 20.0)
        Dim IR(3) As Byte
        Array.Copy(record, 13, IR, 0, 4)

        ' Flip the endianness
        Array.Reverse(IR)

        ' Now we need to resize it for the .Net conversion method
        Array.Resize(IR, 8)
        Dim IRnum As Int64 = BitConverter.ToInt64(IR, 0)
        Dim ScaledIR As Double = IRnum / 1000000

        If ScaledIR > 20 Then Return ">20.0"

        Return Math.Round(ScaledIR, 1)

    End Function

    Public Function parsePPF(ByRef record() As Byte) As String


        ' Polarity is reported only for power cord tests.
        If parseTT(record) = TT(3) Then
            Return genericParse(record(20), P_PF)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Any out-of-range index gives "UNKNOWN (h" plus hex, e.g. 10 against TT gives "UNKNOWN (hA)".
    ''' TT(1) reads the same way as this fallback.
    ''' </summary>
    Private Function genericParse(ByVal data As Byte, ByVal strings() As String) As String
        Dim ReturnStr As String = ""

        Try
            ReturnStr = strings(data)
        Catch ex As Exception
            ReturnStr = "UNKNOWN (h" & Hex(data) & ")"
        End Try

        Return ReturnStr
    End Function

    ''' <summary>
    ''' For example {2, 7, 0, 3} gives "02 07 00 03".
    ''' </summary>
    Public Function ByteArrayToString(ByVal ba As Byte())
        Dim hex As String = BitConverter.ToString(ba)
        Return hex.Replace("-", " ")
    End Function

End Module
