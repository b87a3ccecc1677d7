Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form1 started as the program starts it: created and shown in a fresh current folder that holds
''' a copy of the shipped dictionary.txt. A timer answers its modal dialogs: a message box's text
''' goes into Shown and the box is closed; an input box or file dialog puts its title into Shown and
''' gets the next of Answers, or Cancel when that is Nothing or none is left.
''' </summary>
Public NotInheritable Class Game
    Implements IDisposable

    Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Shown As New List(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Public ReadOnly Form As CrosswordPuzzle.Form1
    ReadOnly Watcher As New Timer With {.Interval = 20}

    ''' <param name="player">The answer to the start's name prompt.</param>
    ''' <param name="files">Pairs of file name and text written into the folder before the start.</param>
    Public Sub New(Optional player As String = "Tester", Optional files As String() = Nothing)
        Directory.CreateDirectory(Folder)
        ' Mono's file dialog falls back to the desktop folder when the last folder it used is gone.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dictionary.txt"), Path.Combine(Folder, "dictionary.txt"))
        For i = 0 To If(files Is Nothing, -1, files.Length - 1) Step 2
            File.WriteAllText(Path.Combine(Folder, files(i)), files(i + 1))
        Next
        Directory.SetCurrentDirectory(Folder)
        Answers.Enqueue(player)
        AddHandler Watcher.Tick, AddressOf Answer
        Watcher.Start()
        Form = New CrosswordPuzzle.Form1()
        Form.Show()
        Form.Activate()
        Application.DoEvents()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form AndAlso f.Visible).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", Hidden)
            If text IsNot Nothing Then
                Shown.Add(CStr(text.GetValue(dialog)))
                dialog.Close()
                Continue For
            End If
            Shown.Add(dialog.Text)
            Dim reply = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
            Dim button = dialog.CancelButton
            If reply IsNot Nothing Then
                ' The input box's text box, or the file dialog's file name box.
                AllControls(dialog).First(Function(c) TypeOf c Is TextBox OrElse
                    TypeOf c Is ComboBox AndAlso DirectCast(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = reply
                button = dialog.AcceptButton
            End If
            ' Pressed after this tick, so that a message box the button opens is answered too.
            dialog.BeginInvoke(New Action(AddressOf button.PerformClick))
        Next
    End Sub

    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandChild In AllControls(child)
                Yield grandChild
            Next
        Next
    End Function

    Public Function Field(Of T)(name As String) As T
        Return CType(GetType(CrosswordPuzzle.Form1).GetField(name, Hidden).GetValue(Form), T)
    End Function

    Public Sub SetField(name As String, value As Object)
        GetType(CrosswordPuzzle.Form1).GetField(name, Hidden).SetValue(Form, value)
    End Sub

    ''' <summary>Calls a private method of Form1, chosen by name and number of arguments.</summary>
    Public Function Run(name As String, ParamArray args As Object()) As Object
        Return GetType(CrosswordPuzzle.Form1).GetMethods(Hidden).
            First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(Form, args)
    End Function

    ''' <summary>Clicks a button; like the mouse, this takes the focus from the board first.</summary>
    Public Sub Click(button As String)
        Form.Activate()
        Field(Of Button)("_" & button).Focus()
        Field(Of Button)("_" & button).PerformClick()
        Application.DoEvents()
    End Sub

    Public ReadOnly Property Score As Integer
        Get
            Return Field(Of Integer)("Score")
        End Get
    End Property

    Public ReadOnly Property Cells As TextBox(,)
        Get
            Return Field(Of TextBox(,))("Cells")
        End Get
    End Property

    Public ReadOnly Property Solution As Char(,)
        Get
            Return Field(Of Char(,))("Solution")
        End Get
    End Property

    Public ReadOnly Property Words As List(Of CrosswordPuzzle.Form1.WordPlacement)
        Get
            Return Field(Of List(Of CrosswordPuzzle.Form1.WordPlacement))("PlacedWords")
        End Get
    End Property

    Public ReadOnly Property Clues As List(Of String)
        Get
            Return Field(Of ListBox)("_lstClues").Items.Cast(Of String)().ToList()
        End Get
    End Property

    Public Function Label(name As String) As String
        Return Field(Of Label)("_" & name).Text
    End Function

    ''' <summary>The cells of a placed word, first letter first; X is the column and Y the row.</summary>
    Public Shared Function CellsOf(word As CrosswordPuzzle.Form1.WordPlacement) As List(Of Point)
        Dim across = word.Direction = CrosswordPuzzle.Form1.Direction.Across
        Return Enumerable.Range(0, word.Word.Word.Length).
            Select(Function(i) New Point(word.Col + If(across, i, 0), word.Row + If(across, 0, i))).ToList()
    End Function

    Public Function Cell(p As Point) As TextBox
        Return Cells(p.Y, p.X)
    End Function

    ''' <summary>Clicks a cell, as a player selects it.</summary>
    Public Sub SelectCell(p As Point)
        Form.Activate()
        Cell(p).Focus()
        Application.DoEvents()
    End Sub

    Public Function FocusedCell() As TextBox
        Return Cells.Cast(Of TextBox)().FirstOrDefault(Function(c) c IsNot Nothing AndAlso c.Focused)
    End Function

    ''' <summary>
    ''' Sends one key to the focused cell as the keyboard does: key down, its character if it has
    ''' one, then key up, each to the cell that has the focus at that moment.
    ''' </summary>
    Public Sub Press(key As Keys, Optional character As Char = Nothing)
        Dim wndProc = GetType(TextBox).GetMethod("WndProc", Hidden)
        For Each msg In {&H100, &H102, &H101}
            If msg = &H102 AndAlso character = Nothing Then Continue For
            Dim box = FocusedCell()
            wndProc.Invoke(box, {Message.Create(box.Handle, msg, New IntPtr(If(msg = &H102, AscW(character), key)), IntPtr.Zero)})
        Next
        Application.DoEvents()
    End Sub

    Public Sub Type(text As String)
        For Each character In text
            Press(CType(AscW(Char.ToUpper(character)), Keys), character)
        Next
    End Sub

    ''' <summary>Writes every answer letter into its cell, as a player who solved the puzzle.</summary>
    Public Sub FillSolution()
        For r = 0 To Solution.GetLength(0) - 1
            For c = 0 To Solution.GetLength(1) - 1
                If Solution(r, c) <> "#"c AndAlso Solution(r, c) <> " "c Then Cells(r, c).Text = Solution(r, c)
            Next
        Next
    End Sub

    ''' <summary>Runs the message loop until done is true, for at most the given seconds.</summary>
    Public Sub WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim limit = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Public Function InFolder(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Watcher.Stop()
        Form.Dispose()
    End Sub
End Class
