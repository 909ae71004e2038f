''' <summary>
''' Runs the program through its own Main and works its window, dialogs and message boxes from the
''' test's thread as a user would. Mono sends the worker's end to the first thread that ran a message
''' loop, so every run happens on that one thread, one after another.
''' </summary>
Public NotInheritable Class RunningForm
    Implements IDisposable

    Public ReadOnly Form As Split_Multi_Plan_File.Form1
    Private Shared ReadOnly Starts As New Concurrent.BlockingCollection(Of Object)()

    Shared Sub New()
        Dim entry = GetType(Split_Multi_Plan_File.Form1).Assembly.EntryPoint
        Dim program As New Thread(Sub()
                                      For Each start In Starts.GetConsumingEnumerable()
                                          entry.Invoke(Nothing, New Object() {New String() {}})
                                      Next
                                  End Sub)
        program.IsBackground = True
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
    End Sub

    Public Sub New()
        Starts.Add(Nothing)
        Form = DirectCast(WaitForForm(Function(f) TypeOf f Is Split_Multi_Plan_File.Form1), Split_Multi_Plan_File.Form1)
    End Sub

    Public Shared Sub WaitUntil(condition As Func(Of Boolean))
        Dim deadline = Now.AddSeconds(20)
        Do Until condition()
            If Now > deadline Then Throw New TimeoutException()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function WaitForForm(match As Func(Of Form, Boolean)) As Form
        Dim found As Form = Nothing
        WaitUntil(Function()
                      found = Application.OpenForms.Cast(Of Form)().ToArray().FirstOrDefault(match)
                      Return found IsNot Nothing AndAlso found.IsHandleCreated AndAlso found.Visible
                  End Function)
        Return found
    End Function

    ''' <summary>Reads the form on its own thread.</summary>
    Public Function Read(Of T)(value As Func(Of Split_Multi_Plan_File.Form1, T)) As T
        Return DirectCast(Form.Invoke(value, Form), T)
    End Function

    ''' <summary>Clicks without waiting, since the click may open a modal window.</summary>
    Public Shared Sub Press(window As Form, text As String)
        window.BeginInvoke(New Action(Sub() window.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()))
    End Sub

    Public Sub SelectSource(path As String)
        Press(Form, "Select Source File")
        Dim dialog = WaitForForm(Function(f) f.Text = "Open")
        dialog.Invoke(New Action(Sub() dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path))
        Press(dialog, "Open")
        WaitUntil(Function() Form.SourceFile = path)
    End Sub

    ''' <summary>Opens each folder of the path in the dialog's tree, from the root under My Computer.</summary>
    Public Sub SelectDestination(path As String)
        Press(Form, "Select Destination Folder")
        Dim dialog = WaitForForm(Function(f) f.Text = "Browse For Folder")
        dialog.Invoke(New Action(
            Sub()
                Dim tree = dialog.Controls.OfType(Of TreeView)().First()
                Dim node = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "My Computer")
                node.Expand()
                node = node.Nodes(0)
                For Each folder In path.Split("/"c).Where(Function(f) f <> "")
                    node.Expand()
                    node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = folder)
                Next
                tree.SelectedNode = node
            End Sub))
        Press(dialog, "OK")
        WaitUntil(Function() Form.DestinationFolder = path)
    End Sub

    ''' <summary>Waits for a message box, presses its reply and returns its message.</summary>
    Public Shared Function Answer(reply As String) As String
        Dim box = WaitForForm(Function(f) f.GetType().Name = "MessageBoxForm")
        ' Mono's message box draws its message rather than holding it in a control.
        Dim message = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        Press(box, reply)
        WaitUntil(Function() box.IsDisposed OrElse Not box.Visible)
        Return message
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
            window.Invoke(New Action(AddressOf window.Close))
        Next
        WaitUntil(Function() Application.OpenForms.Count = 0)
    End Sub
End Class
