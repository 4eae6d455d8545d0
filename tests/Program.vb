Imports System.Reflection

''' <summary>
''' This runs DateReader through its own start and drives the form as a user would: menu items by
''' PerformClick, the modal file dialogs and message boxes answered by a timer, and the mouse
''' through the controls' own On... methods. It prints "N passed, N failed" as its last line.
''' </summary>
Module Program

    Dim Passed As Integer
    Dim Failed As Integer
    ''' <summary>
    ''' The file names given to the next file dialogs, in order.
    ''' </summary>
    ReadOnly Paths As New Queue(Of String)
    ''' <summary>
    ''' The captions of the message boxes answered since the last ClearAll.
    ''' </summary>
    Friend ReadOnly Captions As New List(Of String)
    Friend MainForm As frmDataReader
    ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "DateReaderTests" & Process.GetCurrentProcess().Id)
    Dim FilesMade As Integer

    Sub Main()
        ' The readers use CDate and CDbl with the current culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        IO.Directory.CreateDirectory(Folder)

        Dim answer As New Timer With {.Interval = 50}
        AddHandler answer.Tick, AddressOf AnswerDialog
        answer.Start()

        ' The tests start once the main form is shown, after its Load has answered the Instructions
        ' box. The form is found while that box is up.
        Dim start As New Timer With {.Interval = 10}
        AddHandler start.Tick, Sub()
                                   If Application.OpenForms.Count = 0 Then Exit Sub
                                   start.Stop()
                                   MainForm = TryCast(Application.OpenForms(0), frmDataReader)
                                   AddHandler MainForm.Shown, Sub()
                                                              RunTests()
                                                              MainForm.Close()
                                                          End Sub
                               End Sub
        start.Start()

        Dim app As New DateReader.My.MyApplication
        app.Run(New String() {})

        IO.Directory.Delete(Folder, True)
        Console.WriteLine(Passed & " passed, " & Failed & " failed")
        Environment.Exit(If(Failed > 0, 1, 0))
    End Sub

    Sub RunTests()
        For Each test As MethodInfo In GetType(JobTests).GetMethods(BindingFlags.Public Or BindingFlags.Static).OrderBy(Function(m) m.MetadataToken)
            Try
                test.Invoke(Nothing, Nothing)
            Catch ex As Exception
                Check(test.Name & " threw " & ex.GetBaseException().Message, False)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' This answers the newest dialog: a file dialog gets the next queued path in its file-name
    ''' box, and every dialog is closed by its accept button (Open, Save or OK).
    ''' </summary>
    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        If TypeOf dialog Is frmDataReader OrElse Not dialog.Visible OrElse dialog.AcceptButton Is Nothing Then Exit Sub
        Dim isFileDialog As Boolean = False
        For Each c As Control In dialog.Controls
            If c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                c.Text = Paths.Dequeue()
                isFileDialog = True
            End If
        Next
        If Not isFileDialog Then Captions.Add(dialog.Text)
        dialog.AcceptButton.PerformClick()
    End Sub

    Sub Check(ByVal name As String, ByVal condition As Boolean)
        If condition Then
            Passed = Passed + 1
        Else
            Failed = Failed + 1
            Console.WriteLine("FAIL: " & name)
        End If
    End Sub

    ''' <summary>
    ''' This clicks a File menu item and gives path to the file dialog it opens.
    ''' </summary>
    Sub ClickWithFile(ByVal item As ToolStripMenuItem, ByVal path As String)
        Paths.Enqueue(path)
        item.PerformClick()
    End Sub

    ''' <summary>
    ''' This clicks an export menu item, saves to a new path and returns the lines written.
    ''' </summary>
    Function Export(ByVal item As ToolStripMenuItem) As String()
        Dim path As String = NewPath()
        ClickWithFile(item, path)
        Return IO.File.ReadAllLines(path)
    End Function

    ''' <summary>
    ''' This writes the lines as a data file, CR LF after each unless endWithNewline is False.
    ''' </summary>
    Function DataFile(ByVal endWithNewline As Boolean, ByVal ParamArray lines() As String) As String
        Dim path As String = NewPath()
        IO.File.WriteAllText(path, String.Join(vbCrLf, lines) & If(endWithNewline, vbCrLf, ""))
        Return path
    End Function

    Function DataFile(ByVal ParamArray lines() As String) As String
        Return DataFile(True, lines)
    End Function

    ''' <summary>
    ''' A path that does not exist yet, since Mono's Save dialog asks before overwriting.
    ''' </summary>
    Function NewPath() As String
        FilesMade = FilesMade + 1
        Return IO.Path.Combine(Folder, "file" & FilesMade & ".txt")
    End Function

    ''' <summary>
    ''' This raises a mouse event through the control's own protected On... method, so the form's
    ''' handler runs through its Handles wiring.
    ''' </summary>
    Sub Mouse(ByVal target As Control, ByVal method As String, ByVal button As MouseButtons, ByVal x As Integer, Optional ByVal delta As Integer = 0)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {New MouseEventArgs(button, 1, x, 100, delta)})
    End Sub

    ''' <summary>
    ''' This empties all data through the menu and forgets the message boxes seen so far.
    ''' </summary>
    Sub ClearAll()
        MainForm.memClearAllData.PerformClick()
        Captions.Clear()
    End Sub

End Module
