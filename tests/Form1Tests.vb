''' <summary>
''' Checks the splitter window end to end by driving it as a user would: clicking its buttons,
''' filling its dialogs and answering its message boxes. Each test gets a new window and its own
''' temporary folder. The folder holds a source file with two ShowPlanXML blocks and an empty "out"
''' destination, and Dispose closes the window and deletes the folder. The tests cover the selection
''' dialogs, splitting on the worker while the progress bar cycles, failed writes, emptying a full
''' destination only after the user agrees, and the checks Go makes on its inputs.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Program As New RunningForm()
    ''' <summary>
    ''' A random name under the temp path keeps each test's files apart, and Dispose deletes the
    ''' whole tree.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Source As String = Path.Combine(Folder, "plans.xml")
    Private ReadOnly Destination As String = Path.Combine(Folder, "out")

    Public Sub New()
        Directory.CreateDirectory(Destination)
        ' Two plans joined by CRLF with " end" trailing: the split expects
        ' "<ShowPlanXML>1</ShowPlanXML>" as plan 1 and CRLF plus the second block as plan 2, so
        ' nothing after the last closing tag is written.
        File.WriteAllText(Source, "<ShowPlanXML>1</ShowPlanXML>" & vbCrLf & "<ShowPlanXML>2</ShowPlanXML> end")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Program.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    Private Function Written() As String()
        ' GetFiles lists only files, so subfolders such as "kept" or a folder named like a plan
        ' never show up here, and sorting makes the comparison independent of directory order.
        Return Directory.GetFiles(Destination).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    Private Shared Function Bar(form As Form) As ProgressBar
        Return form.Controls.OfType(Of ProgressBar)().Single()
    End Function

    Private Function Buttons() As String()
        ' Only enabled buttons count, so an empty result means Go has disabled all three while the
        ' worker runs.
        Return Program.Read(Function(f) f.Controls.OfType(Of Button)().Where(Function(b) b.Enabled).Select(Function(b) b.Text).OrderBy(Function(t) t).ToArray())
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithItsThreeButtons()
        Assert.Equal("Split Multi Plan File", Program.Read(Function(f) f.Text))
        Assert.Equal({"Go", "Select Destination Folder", "Select Source File"}, Buttons())
        Assert.Equal(16, Program.Read(Function(f) f.Icon.Width))
    End Sub

    <Fact>
    Public Sub SelectSourceFileTakesTheFileChosenInTheDialog()
        Program.SelectSource(Source)
        Assert.Equal(Source, Program.Form.SourceFile)
    End Sub

    <Fact>
    Public Sub SelectDestinationFolderTakesTheFolderChosenInTheDialog()
        Program.SelectDestination(Destination)
        Assert.Equal(Destination, Program.Form.DestinationFolder)
    End Sub

    <Fact>
    Public Sub GoSplitsThePlansOnTheWorkerWhileTheBarCycles()
        Program.SelectSource(Source)
        Program.SelectDestination(Destination)
        ' A named pipe in the source's place holds the worker in its read until another process
        ' writes the plans into it.
        File.Move(Source, Source & ".held")
        ' WaitForExit makes sure the pipe exists before Go is pressed.
        Process.Start("mkfifo", Source).WaitForExit()
        RunningForm.Press(Program.Form, "Go")
        RunningForm.WaitUntil(Function() Program.Read(Function(f) Bar(f).Visible))
        Dim first = Program.Read(Function(f) Bar(f).Value)
        ' A changed Value shows the bar keeps moving while the worker is still blocked on the
        ' pipe.
        RunningForm.WaitUntil(Function() Program.Read(Function(f) Bar(f).Value) <> first)
        Assert.Empty(Buttons())
        ' Copying the held text into the pipe releases the worker's read so the split can finish.
        Process.Start("cp", Source & ".held " & Source).WaitForExit()

        ' The destination is empty at this point, so no Yes/No prompt comes before the result.
        Assert.Equal("File Processed", RunningForm.Answer("OK"))
        Assert.Equal(3, Buttons().Length)
        Assert.False(Program.Read(Function(f) Bar(f).Visible))
        Assert.Equal({"plan 1.sqlplan", "plan 2.sqlplan"}, Written())
        Assert.Equal("<ShowPlanXML>1</ShowPlanXML>", File.ReadAllText(Path.Combine(Destination, "plan 1.sqlplan")))
        Assert.Equal(vbCrLf & "<ShowPlanXML>2</ShowPlanXML>", File.ReadAllText(Path.Combine(Destination, "plan 2.sqlplan")))

        ' A folder where the second plan goes makes its write fail, and Go says so.
        File.Delete(Source)
        File.Move(Source & ".held", Source)
        File.Delete(Path.Combine(Destination, "plan 2.sqlplan"))
        Directory.CreateDirectory(Path.Combine(Destination, "plan 2.sqlplan"))
        RunningForm.Press(Program.Form, "Go")
        ' Plan 1 and the new folder now make the destination non-empty, so Go asks first to empty
        ' it.
        RunningForm.Answer("Yes")
        Assert.StartsWith("File not processed.", RunningForm.Answer("OK"))
        Assert.Equal(3, Buttons().Length)
        Assert.Equal({"plan 1.sqlplan"}, Written())
    End Sub

    <Fact>
    Public Sub GoEmptiesAFullDestinationOnlyWhenTheUserAgrees()
        File.WriteAllText(Path.Combine(Destination, "old.txt"), "old")
        Directory.CreateDirectory(Path.Combine(Destination, "kept"))
        Program.SelectSource(Source)
        Program.SelectDestination(Destination)

        RunningForm.Press(Program.Form, "Go")
        ' Refusing keeps old.txt and stops the run before anything is written.
        RunningForm.Answer("No")
        Assert.Equal("Operation Canceled.", RunningForm.Answer("OK"))
        Assert.Equal({"old.txt"}, Written())

        RunningForm.Press(Program.Form, "Go")
        RunningForm.Answer("Yes")
        Assert.Equal("File Processed", RunningForm.Answer("OK"))
        Assert.Equal({"plan 1.sqlplan", "plan 2.sqlplan"}, Written())
        ' Emptying the destination deletes its files but leaves subfolders in place.
        Assert.True(Directory.Exists(Path.Combine(Destination, "kept")))
    End Sub

    <Fact>
    Public Sub GoChecksItsInputsBeforeWriting()
        RunningForm.Press(Program.Form, "Go")
        Assert.Equal("No source file selected.", RunningForm.Answer("OK"))

        Program.SelectSource(Source)
        RunningForm.Press(Program.Form, "Go")
        ' The message is matched exactly as the program shows it.
        Assert.Equal("No destination folder select.", RunningForm.Answer("OK"))

        Program.SelectDestination(Destination)
        File.Move(Source, Source & ".moved")
        RunningForm.Press(Program.Form, "Go")
        Assert.Equal("Source file does not exist.  Please select another file and try again.", RunningForm.Answer("OK"))
        ' A missing source stops the run before any plan file is written.
        Assert.Empty(Written())

        File.Move(Source & ".moved", Source)
        Directory.Delete(Destination)
        RunningForm.Press(Program.Form, "Go")
        Assert.Equal("Destination folder does not exist.  Please create the folder and try again.", RunningForm.Answer("OK"))
        ' Go reports a missing destination rather than creating it.
        Assert.False(Directory.Exists(Destination))
    End Sub
End Class
