<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program's jobs, run through its own start and its form; the dialogs are answered from a timer.
Public Class monstpicTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the user's documents, named with a fresh GUID, because
    ''' xUnit builds a new instance of this class for every test and Dispose removes the folder
    ''' again.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "monstpic-test-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Window As New Global.monstpic.monstpic()
    ''' <summary>
    ''' Counts dialogs that opened with no queued answer and were cancelled; ClickAnswering requires
    ''' it to stay at zero.
    ''' </summary>
    Private Unanswered As Integer = 0

    Public Sub New()
        ' The "out" subfolder exists only so DirectorySetsTheSaveFolder can pick it in the folder
        ' tree.
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "out"))
        Window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Close()
        IO.Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub StartOpensTheWindow()
        Dim shown As Form = Nothing
        ' Main blocks in its own message loop, so this timer finds the second visible form and
        ' closes it, letting Main return.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               shown = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot Window AndAlso f.Visible)
                               If shown IsNot Nothing Then t.Stop() : shown.Close()
                           End Sub
        t.Start()
        Global.monstpic.My.MyApplication.Main(New String() {})
        Assert.IsType(Of Global.monstpic.monstpic)(shown)
    End Sub

    <Fact>
    Public Sub FileSetsTheDataFileAndItsFolder()
        ' Without a folder choice the picture is expected beside the data file.
        ChooseFile(Record(1, 1, 1))
        ClickAnswering(Window.btnStart, AddressOf Yes)
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "monster000.bmp")))
    End Sub

    <Fact>
    Public Sub DirectorySetsTheSaveFolder()
        ChooseFile(Record(1, 1, 1))
        ' The tree is expected to start on the data file's folder, whose "out" child is then
        ' picked.
        ClickAnswering(Window.btnDirectory, Sub(f)
                                                Dim tree = f.Controls.OfType(Of TreeView)().Single()
                                                tree.SelectedNode.Expand()
                                                tree.SelectedNode = tree.SelectedNode.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "out")
                                                f.AcceptButton.PerformClick()
                                            End Sub)
        ClickAnswering(Window.btnStart, AddressOf Yes)
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "out", "monster000.bmp")))
        Assert.False(IO.File.Exists(IO.Path.Combine(Folder, "monster000.bmp")))
    End Sub

    <Fact>
    Public Sub StartShowsEachPictureAndSavesTheChosenOnes()
        ' The answers Yes, No, Yes, Cancel mean records 0 and 2 are saved, record 1 is skipped,
        ' record 3 ends the run and record 4 is never shown.
        Dim pictures = {Record(3, 2, 1, 2, 3, 4, 5, 6), Record(2, 2, 7, 8, 9, 10), Record(2, 3, 11, 12, 13, 14, 15, 16),
                        Record(1, 2, 17, 18), Record(1, 1, 19)}
        ChooseFile(pictures)
        Dim shown As New List(Of Bitmap)
        Dim answer = Function(result As DialogResult) Sub(f As Form)
                                                          ' Copies the picture while its dialog is open,
                                                          ' before the next record replaces it.
                                                          shown.Add(New Bitmap(Window.picDisp.Image))
                                                          f.DialogResult = result
                                                      End Sub
        ClickAnswering(Window.btnStart, answer(DialogResult.Yes), answer(DialogResult.No), answer(DialogResult.Yes), answer(DialogResult.Cancel))
        Assert.Equal(4, shown.Count)
        For i = 0 To 3
            AssertPicture(pictures(i), shown(i))
        Next
        ' After Cancel the last picture stays on show.
        AssertPicture(pictures(3), New Bitmap(Window.picDisp.Image))
        AssertPicture(pictures(0), New Bitmap(IO.Path.Combine(Folder, "monster000.bmp")))
        ' Saved files are numbered by save, not by record, so the third record becomes monster001.
        AssertPicture(pictures(2), New Bitmap(IO.Path.Combine(Folder, "monster001.bmp")))
        Assert.False(IO.File.Exists(IO.Path.Combine(Folder, "monster002.bmp")))
    End Sub

    <Fact>
    Public Sub StartWithNothingChosenDoesNothing()
        ' With no answers queued, any dialog would be cancelled and counted, which fails the test.
        ClickAnswering(Window.btnStart)
        Assert.Null(Window.picDisp.Image)
    End Sub

    ' One record: 16-bit width and height, a palette index a pixel (bottom row first), 256 colours of 4 bytes.
    Private Shared Function Record(w As Short, h As Short, ParamArray pixels() As Byte) As Byte()
        ' Record(3, 2, 1, 2, 3, 4, 5, 6) is 2 + 2 + 6 + 1024 = 1034 bytes.
        Using data As New IO.MemoryStream(), writer As New IO.BinaryWriter(data)
            writer.Write(w)
            writer.Write(h)
            writer.Write(pixels)
            For i = 0 To 255
                Dim c = Colour(i)
                ' The fourth byte is 0x55, yet expected colours are opaque, so the program must
                ' ignore it.
                writer.Write(New Byte() {c.B, c.G, c.R, &H55})
            Next
            Return data.ToArray()
        End Using
    End Function

    Private Shared Function Colour(index As Integer) As Color
        ' The green part, 255 - index, differs for every index, so a wrong palette lookup always
        ' shows a different colour.
        Return Color.FromArgb(255, (index * 7) Mod 256, 255 - index, index)
    End Function

    Private Shared Sub AssertPicture(record() As Byte, picture As Bitmap)
        Dim w = BitConverter.ToInt16(record, 0), h = BitConverter.ToInt16(record, 2)
        Assert.Equal(New Size(w, h), picture.Size)
        For y = 0 To h - 1
            For x = 0 To w - 1
                ' Rows are stored bottom first: for w = 3, h = 2, the top-left pixel (y = 0) reads
                ' record(4 + 1 * 3 + 0) = record(7), the fourth pixel byte.
                Assert.Equal(Colour(record(4 + (h - 1 - y) * w + x)).ToArgb(), picture.GetPixel(x, y).ToArgb())
            Next
        Next
        ' Callers pass a bitmap made just for this check, since it is disposed here.
        picture.Dispose()
    End Sub

    Private Sub ChooseFile(ParamArray records()() As Byte)
        Dim path = IO.Path.Combine(Folder, "MONSTER.DAT")
        ' Records are joined with nothing between them, so the program must find each record's end
        ' from its width and height.
        IO.File.WriteAllBytes(path, records.SelectMany(Function(r) r).ToArray())
        Window.dlgOpen.FileName = path
        ' The file name is preset, so the open dialog only needs its accept button.
        ClickAnswering(Window.btnFile, Sub(f) f.AcceptButton.PerformClick())
    End Sub

    Private Shared Sub Yes(f As Form)
        f.DialogResult = DialogResult.Yes
    End Sub

    ' Clicks the button and answers each dialog it opens, in turn; any further dialog is cancelled and counted.
    Private Sub ClickAnswering(button As Button, ParamArray answers() As Action(Of Form))
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim answered As Form = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The form just answered is skipped because it can stay visible for
                               ' a tick after its result is set, and must not be answered twice.
                               Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot Window AndAlso f IsNot answered AndAlso f.Visible)
                               If dialog Is Nothing Then Exit Sub
                               answered = dialog
                               If queue.Count > 0 Then
                                   ' Timer ticks run inside the modal loop of each dialog, so
                                   ' answers arrive while PerformClick is still running.
                                   queue.Dequeue()(dialog)
                               Else
                                   Unanswered += 1
                                   dialog.DialogResult = DialogResult.Cancel
                               End If
                           End Sub
        t.Start()
        Try
            button.PerformClick()
        Finally
            t.Dispose()
        End Try
        ' Every queued answer must have been used, so each expected dialog really opened.
        Assert.Empty(queue)
        Assert.Equal(0, Unanswered)
    End Sub
End Class
