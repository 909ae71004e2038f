''' <summary>
''' Splits a text file that holds several ShowPlanXML execution plans, one after another, into one
''' .sqlplan file per plan in a chosen folder. Button1 and Button2 store the source path and
''' destination folder in public fields. Button3 checks both, can empty the folder, disables the
''' buttons, and starts a BackgroundWorker whose DoWork handler reads those fields and writes the
''' files. While the worker runs, a timer cycles the progress bar. The completion handler then
''' restores the form and reports the result or any exception.
''' </summary>
Public Class Form1
    Public SourceFile As String
    Public DestinationFolder As String
    Private WithEvents ProcessFile As System.ComponentModel.BackgroundWorker

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SelectSourceFile()
    End Sub
    Private Sub SelectSourceFile()
        OpenFileDialog1.ShowDialog()
        SourceFile = OpenFileDialog1.FileName
    End Sub
    Private Sub SelectDestinationFolder()
        FolderBrowserDialog1.ShowDialog()
        FolderBrowserDialog1.ShowNewFolderButton = True
        DestinationFolder = FolderBrowserDialog1.SelectedPath
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. Any exception thrown here, such as an unreadable source, ends the
    ''' work and reaches ResetUI through e.Error.
    ''' </summary>
    Private Sub ProcessSourceFile() Handles ProcessFile.DoWork
        Dim StrmReader As System.IO.StreamReader
        Dim StrmWriter As System.IO.StreamWriter
        Dim strFullFile As String
        Dim strSinglePlanOutput As String
        Dim strSinglePlanFilename As String
        Dim intPlanNumber As Integer

        intPlanNumber = 1
        StrmReader = New System.IO.StreamReader(SourceFile)
        Try
            ' The whole file is held in memory so it can be cut by string searches.
            strFullFile = StrmReader.ReadToEnd
        Finally
            StrmReader.Close()
        End Try
        Do While strFullFile <> ""
            ' Text after the last closing tag, or a file with no tag at all, produces no output.
            If strFullFile.IndexOf("</ShowPlanXML>") < 0 Then
                Exit Do
            End If
            ' 14 is the length of "</ShowPlanXML>", so each piece keeps its closing tag. For
            ' example, with "<A/></ShowPlanXML>x", the tag is at index 4, the piece is the first
            ' 18 characters, and "x" is left over.
            strSinglePlanOutput = strFullFile.Substring(0, strFullFile.IndexOf("</ShowPlanXML>") + 14)
            strFullFile = strFullFile.Substring(strFullFile.IndexOf("</ShowPlanXML>") + 14)
            ' Numbering starts at 1 and follows the order of the plans in the source. A file that
            ' already has the same name is overwritten.
            strSinglePlanFilename = DestinationFolder + "\plan " + intPlanNumber.ToString + ".sqlplan"
            StrmWriter = New System.IO.StreamWriter(strSinglePlanFilename)
            Try
                StrmWriter.Write(strSinglePlanOutput)
            Finally
                StrmWriter.Close()
                StrmWriter.Dispose()
            End Try
            intPlanNumber = intPlanNumber + 1
        Loop
    End Sub
    ''' <summary>
    ''' Raised on the UI thread once DoWork returns or throws.
    ''' </summary>
    Private Sub ResetUI(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcessFile.RunWorkerCompleted
        Timer1.Enabled = False
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        ProgressBar1.Visible = False
        ProgressBar1.Value = ProgressBar1.Minimum
        If e.Error IsNot Nothing Then
            MsgBox("File not processed.  " + e.Error.Message)
            Return
        End If
        MsgBox("File Processed")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SelectDestinationFolder()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim arrFiles() As String
        Dim intFileNo As Integer


        If SourceFile = "" Then
            MsgBox("No source file selected.")
            Return
        End If

        If DestinationFolder = "" Then
            MsgBox("No destination folder select.")
            Return
        End If

        If System.IO.File.Exists(SourceFile) = False Then
            MsgBox("Source file does not exist.  Please select another file and try again.")
            Return
        End If

        If System.IO.Directory.Exists(DestinationFolder) = False Then
            MsgBox("Destination folder does not exist.  Please create the folder and try again.")
            Return
        End If

        ' Only files directly in the folder are counted and deleted, so subfolders and their
        ' contents stay.
        If System.IO.Directory.EnumerateFiles(DestinationFolder).Count <> 0 Then
            If MsgBox("Destination folder already have files in it.  Should these files be deleted?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                arrFiles = System.IO.Directory.GetFiles(DestinationFolder)
                For intFileNo = 0 To arrFiles.Length - 1
                    System.IO.File.Delete(arrFiles(intFileNo))
                Next
            Else
                MsgBox("Operation Canceled.")
                Return
            End If
        End If

        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Value = ProgressBar1.Minimum
        Timer1.Enabled = True
        Me.Refresh()
        ProcessFile = New System.ComponentModel.BackgroundWorker
        ProcessFile.RunWorkerAsync(1000)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Debug.Print(ProgressBar1.Value)
        ' The worker reports no progress, so the bar wraps to its minimum when full and keeps
        ' cycling as a busy indicator.
        If ProgressBar1.Maximum = ProgressBar1.Value Then
            ProgressBar1.Value = ProgressBar1.Minimum
        End If
        ProgressBar1.Increment(1)
        ProgressBar1.Refresh()
    End Sub
End Class
