' Downloads stored test records from the tester, lists the saved download files, exports a chosen
' one to CSV or XLSX, and erases the tester's memory. Main_Load sets up the controls and folders,
' then calls refreshData, which reads the record count, fills the start-record combo and lists the
' saved files. The download button starts two background threads: downloadRawDataToFile does the
' transfer, while ProgressThreadTask polls downloadedRecords to drive the progress bar and the
' time estimate. The two threads share NumOfRecords and the downloadingData flag, and the progress
' thread waits for that flag to turn false before refreshing.
Imports System.IO
Imports System.Threading

Public Class Main

#Region "variables"
    Public Const INITIAL_W As Integer = 700
    Public Const INITIAL_H As Integer = 300
    Public Const FINAL_H As Integer = 465
    Private Const VERSION As String = "1.0.12"
    Private Const HWVERSION As String = "0.0.1"
    ''' <summary>
    ''' Worker threads created by pbDownEn_Click. Both are background threads, so they do not keep
    ''' the process alive.
    ''' </summary>
    Private trdProgress, trdDownload As Threading.Thread
#End Region

    ''' <summary>
    ''' End stops the whole process at once, including any download thread still running.
    ''' </summary>
    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The progress thread sets labels and the progress bar directly. With this check left on,
        ' WinForms would throw on those cross-thread calls.
        Control.CheckForIllegalCrossThreadCalls = False
        Me.Text = "MemoryPAT Download Utility v" & VERSION

        'set some control defaults
        pbDownDis.Visible = False
        ' Each button is a pair of picture boxes, one enabled and one disabled. ToggleButtons
        ' inverts all four, so each pair must start in opposite states.
        pbDownEn.Visible = True
        pbClearEn.Visible = True
        pbClearDis.Visible = False

        lblInfo.Text = "To download data from the tester," &
                        " click the download button below. The progress of the download is shown and" &
                        " the data will be saved on your PC. A file name will be automatically assigned with" &
                        " the time and date of the download."
        lblInfo.Text &= vbNewLine & vbNewLine
        lblInfo.Text &= "Highlight the download you want and if you have Microsoft Excel installed" &
                        " click on the 'Export to XLSX' button. Otherwise use the 'Export to CSV'" &
                        " option. A file containing the downloaded data will open."
        lblInfo.Text &= vbNewLine & vbNewLine
        lblInfo.Text &= "Click on the Erase button to clear ALL the test data from the MemoryPAT."

        pbDownEn.Cursor = Cursors.Hand
        lblRemaining.Text = ""
        ' Moving these controls into pDownload means they are hidden and shown together with the
        ' panel.
        pDownload.Controls.Add(lblRemaining)
        pDownload.Controls.Add(downProgress)

        pDownload.Visible = False
        ' The form starts short, with the download list hidden, until ShowDList grows it to
        ' FINAL_H.
        Me.Size = New Size(INITIAL_W, INITIAL_H)

        'create folders if not existant
        If Not Directory.Exists(UserPath) Then _
            Directory.CreateDirectory(UserPath)

        ' GetFiles in populateList fails if the datafiles folder is missing, so it is created here
        ' before refreshData runs.
        If Not Directory.Exists(DataPath) Then _
            Directory.CreateDirectory(DataPath)

        If Not Directory.Exists(DataPath & "\datafiles\") Then _
            Directory.CreateDirectory(DataPath & "\datafiles\")

        If Not Directory.Exists(UserPath & "\csv\") Then _
            Directory.CreateDirectory(UserPath & "\csv\")

        If Not Directory.Exists(UserPath & "\xls\") Then _
            Directory.CreateDirectory(UserPath & "\xls\")

        refreshData()

    End Sub

    Private Sub refreshData()

        NumOfRecords = getRecordCount()
        lblRecords.Text = "Your MemoryPAT currently has " & NumOfRecords & " tests stored in memory."
        lblRemaining.Text = "Calculating remaining time..."

        ' The combo holds the start positions 1 to N. For example, 3 records gives the items 1, 2
        ' and 3, with 1 selected. With no records the combo stays empty.
        cbRange.Items.Clear()
        If NumOfRecords > 0 Then
            For i As Integer = 1 To NumOfRecords
                cbRange.Items.Add(i)
            Next
            cbRange.SelectedIndex = 0
        End If
        populateList()
    End Sub

    Private Sub pbDownEn_Click(sender As Object, e As EventArgs) Handles pbDownEn.Click
        If NumOfRecords > 0 Then
            downloadingData = True
            ToggleButtons()
            pDownload.Visible = True
            RecordStart = cbRange.Text
            ' This turns NumOfRecords into the count still to fetch. Starting at record 4 of 10
            ' gives 10 - 3 = 7, which the progress thread uses as its maximum.
            NumOfRecords -= (RecordStart - 1)

            trdProgress = New Threading.Thread(AddressOf ProgressThreadTask)
            trdProgress.IsBackground = True
            trdProgress.Start()

            trdDownload = New Threading.Thread(AddressOf downloadRawDataToFile)
            trdDownload.IsBackground = True
            trdDownload.Start()
        Else
            MsgBox("Your tester does not contain any results.")
        End If
    End Sub

    Public Sub ShowDList()
        Me.Size = New Size(INITIAL_W, FINAL_H)
        cmdShowArchived.Visible = False
    End Sub

    Private Sub ToggleButtons()
        pbDownDis.Visible = Not pbDownDis.Visible
        pbDownEn.Visible = Not pbDownEn.Visible
        pbClearDis.Visible = Not pbClearDis.Visible
        pbClearEn.Visible = Not pbClearEn.Visible
    End Sub

    Private Sub populateList()
        listDownloads.Items.Clear()
        Dim di As New IO.DirectoryInfo(DataPath & "\datafiles\")
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.*")
        Dim fi As IO.FileInfo

        ' Reverses the order in which GetFiles returned the files before they are listed.
        Array.Reverse(aryFi)

        For Each fi In aryFi
            listDownloads.Items.Add(fi.Name)
        Next

    End Sub

    Private Sub ProgressThreadTask()
        Dim recordsReceived, secondsLeft As Integer
        secondsLeft = 0
        downProgress.Maximum = NumOfRecords
        downProgress.Step = 6
        ' Polling ends when the expected count is reached or when downloadingData is cleared.
        While Not ((recordsReceived >= NumOfRecords) Or Not downloadingData)

            If downloadedRecords() > recordsReceived Then
                recordsReceived = downloadedRecords()
                ' The estimate assumes 3 seconds per 6 records. For 150 records left, 150 / 6 * 3
                ' = 75, shown as "1 minutes 15 seconds remaining". The Double result is rounded
                ' when it is stored in the Integer.
                secondsLeft = (NumOfRecords - recordsReceived) / 6 * 3 'its around 3 seconds per 6 messages
                lblRemaining.Text = secondsLeft Mod 60 & " seconds remaining"

                If (secondsLeft \ 60) >= 1 Then _
                    lblRemaining.Text = secondsLeft \ 60 & " minutes " & lblRemaining.Text

                ' Each poll that sees new records advances the bar by a fixed 6, not by the number
                ' actually received.
                downProgress.PerformStep()
            End If
            Thread.Sleep(500)
        End While

        downProgress.Value = 0
        ToggleButtons()
        lblRemaining.Text = ""
        ShowDList()
        pDownload.Visible = False
        ' refreshData runs only after downloadingData goes false, so the recount and the file list
        ' reflect the finished download.
        While downloadingData
            Thread.Sleep(10)
        End While

        refreshData()
    End Sub

    Private Sub export_csv_Click(sender As Object, e As EventArgs) Handles export_csv.Click

        ' In Visual Basic, an empty selection (Nothing) compares equal to "", so this check also
        ' catches the case where nothing is selected.
        If listDownloads.SelectedItem = "" Then
            MsgBox("Ooops no download was selected")
            Exit Sub
        End If

        exportCSV(listDownloads.SelectedItem)

    End Sub

    Private Sub export_xls_Click(sender As Object, e As EventArgs) Handles export_xls.Click
        If listDownloads.SelectedItem = "" Then
            MsgBox("Ooops no download was selected")
            Exit Sub
        End If

        exportXLS(listDownloads.SelectedItem)

    End Sub

    Private Sub pbClearEn_Click(sender As Object, e As EventArgs) Handles pbClearEn.Click
        ' Swaps to the disabled button images while the confirmation dialogs are open. The
        ' matching toggle below restores them whatever the answers are.
        ToggleButtons()
        Dim r As Integer
        r = MsgBox("Are you sure you want to clear the MemoryPAT memory? This cannot be undone!", vbYesNo, "WARNING! Clear MemoryPAT")
        If r = vbYes Then
            r = MsgBox("Are you sure you're sure?", vbYesNo, "WARNING! Clear MemoryPAT")
            If r = vbYes Then
                If Not eraseMemoryPAT() Then
                    MsgBox("Erase failed. Try reconnecting the unit and loading the software again.")
                End If
            End If
        End If
        ToggleButtons()
        ' The record count is reloaded after every path, including a cancelled or failed erase.
        refreshData()
    End Sub

    Private Sub openXLS_Click(sender As Object, e As EventArgs) Handles openXLS.Click
        ' Passing a folder path to Process.Start opens that folder in the shell.
        Process.Start(UserPath & "\xls\")
    End Sub

    Private Sub openCSV_Click(sender As Object, e As EventArgs) Handles openCSV.Click
        Process.Start(UserPath & "\csv\")
    End Sub

    Private Sub cmdShowArchived_Click(sender As Object, e As EventArgs) Handles cmdShowArchived.Click
        ShowDList()
    End Sub

End Class
