' ToraScan's tests: each one drives Form1 as the program runs it, through its menu, picture and grid,
' on sheets it makes in a new temporary <top> folder. Run under Mono on an X display.
Module Tests
    ''' <summary>
    ''' Tallies kept across all Run calls; Main prints them and turns failed into the process exit
    ''' code.
    ''' </summary>
    Dim passed, failed As Integer

    Sub Main()
        ' The tests run one after another on the UI thread, each with a fresh Form1 and its own
        ' folder, so no state carries from one test to the next.
        Run("a drag after 枠斬り開始 keeps the frame, Enter adds its row", AddressOf DragThenEnterAddsFrameRow)
        Run("サイズ適正化 writes every sheet at the picture box's size", AddressOf SizeFitWritesEverySheet)
        Run("サイズ適正化 with its dialog cancelled writes nothing", AddressOf SizeFitCancelledWritesNothing)
        Run("枠斬り終了 cuts every sheet to every frame", AddressOf CutWritesOneFolderAFrame)
        Run("猫を呼ぶ starts Tora_OCR.EXE", AddressOf CallCatStartsOcr)
        Console.WriteLine(passed & " passed, " & failed & " failed")
        ' The exit code is 0 only when no test failed and 1 otherwise, so a script can tell the
        ' outcome without reading the printed lines.
        Environment.Exit(If(failed = 0, 0, 1))
    End Sub

    Sub Run(name As String, test As Action(Of Form1, String))
        ' A random name under the temp path keeps runs from sharing each other's folders.
        Dim top As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(top, "orignal_files"))
        Directory.CreateDirectory(Path.Combine(top, "src_test"))
        ' Two white JPEG sheets of different sizes, 300x400 and 200x250, so size checks can tell a
        ' resized sheet from a copied one.
        Sheet(top, "s1.jpg", 300, 400)
        Sheet(top, "s2.jpg", 200, 250)
        Using form As New Form1()
            ' Show gives the form a handle and real control sizes before the test drives it.
            form.Show()
            Try
                test(form, top)
                passed += 1
                Console.WriteLine("PASS " & name)
            Catch ex As Exception
                failed += 1
                Console.WriteLine("FAIL " & name & ": " & ex.ToString())
            Finally
                ' Deleting in Finally removes the folder whether the test passed or threw; an
                ' exception from Delete itself escapes Run instead of counting as a failure.
                Directory.Delete(top, True)
            End Try
        End Using
    End Sub

    Sub DragThenEnterAddsFrameRow(form As Form1, top As String)
        Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
        Drag(form, 5, 5, 50, 50)
        Key(grid, Keys.Enter)
        ' Enter still adds a row before 枠斬り開始, but with every cell zero.
        Check(Row(grid, 0) = "0,0,0,0", "a drag before 枠斬り開始 keeps no frame: " & Row(grid, 0))
        Menu(form, "枠斬り開始ToolStripMenuItem")
        Drag(form, 10, 20, 110, 70)
        ' Keys.A between the drag and Enter must leave the grid alone; the count of 3 below is two
        ' frame rows plus the new-row line.
        Key(grid, Keys.A)
        Key(grid, Keys.Enter)
        Check(grid.Rows.Count = 3, "rows besides the new-row line: " & (grid.Rows.Count - 1))
        ' Cells read left, top, width, height: the drag from (10,20) to (110,70) gives width
        ' 110-10=100 and height 70-20=50.
        Check(Row(grid, 1) = "10,20,100,50", "the frame's row: " & Row(grid, 1))
        ' Dragging from the bottom-right corner to the top-left one must give the same frame, so
        ' the smaller coordinates become the corner and the sizes stay positive.
        Drag(form, 110, 70, 10, 20)
        Key(grid, Keys.Enter)
        Check(Row(grid, 2) = "10,20,100,50", "the frame dragged up and left: " & Row(grid, 2))
    End Sub

    Sub SizeFitWritesEverySheet(form As Form1, top As String)
        ' Thumbs.db in orignal_files must be skipped, since the count check below expects only the
        ' two sheet files in src_test.
        File.WriteAllText(Path.Combine(top, "orignal_files", "Thumbs.db"), "")
        Dim messages = SizeFit(form, top)
        Dim box As PictureBox = Find(Of PictureBox)(form, "PictureBox1")
        For Each name In {"TEST000.jpg", "TEST001.jpg"}
            Using written As New Bitmap(Path.Combine(top, "src_test", name))
                Check(written.Size = box.Size, name & " is " & written.Size.ToString() & ", the box " & box.Size.ToString())
            End Using
        Next
        Check(Directory.GetFiles(Path.Combine(top, "src_test")).Length = 2, "src_test holds a file a sheet")
        Check(messages.Count = 1, "one message: " & messages.Count)
    End Sub

    Sub SizeFitCancelledWritesNothing(form As Form1, top As String)
        ' Passing Nothing makes the timer cancel the file dialog; the one message is then the only
        ' window answered.
        Dim messages = Answering(Nothing, Sub() Menu(form, "サイズ適正化ToolStripMenuItem"))
        Check(Directory.GetFiles(Path.Combine(top, "src_test")).Length = 0, "src_test stays empty")
        Check(messages.Count = 1, "one message: " & messages.Count)
    End Sub

    Sub CutWritesOneFolderAFrame(form As Form1, top As String)
        Check(Answering(Nothing, Sub() Menu(form, "枠斬り終了ToolStripMenuItem")).Count = 1, "before サイズ適正化, only a message")
        SizeFit(form, top)
        ' Thumbs.db in src_test must not be cut: each Q folder is checked to hold just two files.
        File.WriteAllText(Path.Combine(top, "src_test", "Thumbs.db"), "")
        Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
        Menu(form, "枠斬り開始ToolStripMenuItem")
        Dim frames = {New Rectangle(10, 20, 100, 50), New Rectangle(30, 40, 60, 80)}
        For Each frame In frames
            Drag(form, frame.Left, frame.Top, frame.Right, frame.Bottom)
            Key(grid, Keys.Enter)
        Next
        Dim messages = Answering(Nothing, Sub() Menu(form, "枠斬り終了ToolStripMenuItem"))
        For q = 0 To 1
            ' Frame q's cuts go to Q000, Q001; in each, sheet s becomes SeitoNNN.JPG at the
            ' frame's size, so Q000 holds 100x50 images and Q001 60x80.
            Dim folder As String = Path.Combine(top, "Q" & q.ToString("000"))
            Check(Directory.GetFiles(folder).Length = 2, folder & " holds a file a sheet")
            For s = 0 To 1
                Using cut As New Bitmap(Path.Combine(folder, "Seito" & s.ToString("000") & ".JPG"))
                    Check(cut.Size = frames(q).Size, "Q" & q & " Seito" & s & " is " & cut.Size.ToString())
                End Using
            Next
        Next
        ' SequenceEqual demands exactly one message box, titled 猫の手.
        Check(messages.SequenceEqual({"猫の手"}), "the message titled 猫の手: " & String.Join("|", messages))
    End Sub

    Sub CallCatStartsOcr(form As Form1, top As String)
        Check(Answering(Nothing, Sub() Menu(form, "猫を呼ぶToolStripMenuItem")).Count = 1, "before サイズ適正化, only a message")
        SizeFit(form, top)
        Dim ocr As String = Path.Combine(top, "Tora_OCR.EXE")
        ' The shell script named Tora_OCR.EXE touches a file named ran beside itself, so its
        ' running can be seen; chmod makes it executable.
        File.WriteAllText(ocr, "#!/bin/sh" & vbLf & "touch ""$(dirname ""$0"")/ran""" & vbLf)
        Process.Start("chmod", "+x " & ocr).WaitForExit()
        Menu(form, "猫を呼ぶToolStripMenuItem")
        Dim ran As String = Path.Combine(top, "ran")
        ' Polls up to 100 times at 100 ms, about ten seconds, because the started process runs
        ' apart from the test.
        For wait = 1 To 100
            If File.Exists(ran) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Check(File.Exists(ran), "Tora_OCR.EXE ran")
    End Sub

    ' サイズ適正化 with the first sheet picked.
    Function SizeFit(form As Form1, top As String) As List(Of String)
        Return Answering(Path.Combine(top, "orignal_files", "s1.jpg"), Sub() Menu(form, "サイズ適正化ToolStripMenuItem"))
    End Function

    ' Runs the action while a timer answers the window on top: a message box (it has no Cancel
    ' button) is closed, the file dialog gets fileName once and is cancelled after that or when
    ' fileName is Nothing. Returns the message boxes' titles.
    Function Answering(fileName As String, action As Action) As List(Of String)
        Dim titles As New List(Of String)
        ' A WinForms Timer ticks on the UI thread, so it still fires while a modal dialog's
        ' message loop runs inside action.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' The last form in OpenForms is taken as the one on top; if that is Form1, no
                ' dialog is up yet and the tick waits for the next one.
                Dim open As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                If TypeOf open Is Form1 Then Return
                If open.CancelButton Is Nothing Then
                    titles.Add(open.Text)
                    open.Close()
                ElseIf fileName Is Nothing Then
                    CType(open.CancelButton, Button).PerformClick()
                Else
                    ' This expects the focused control to be the dialog's file-name box; clearing
                    ' fileName makes any later dialog in the same action get cancelled.
                    open.ActiveControl.Text = fileName
                    fileName = Nothing
                    CType(open.AcceptButton, Button).PerformClick()
                End If
            End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Disposing stops the timer, so it cannot answer windows opened by later tests.
            timer.Dispose()
        End Try
        Return titles
    End Function

    Sub Menu(form As Form1, name As String)
        ' PerformClick runs the handler synchronously, so a modal dialog blocks here until the
        ' timer answers it.
        CType(form.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(name).PerformClick()
    End Sub

    Sub Drag(form As Form1, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim box As PictureBox = Find(Of PictureBox)(form, "PictureBox1")
        ' Only down and up are raised, with no move in between, so the frame has to come from
        ' these two points.
        Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0))
        Raise(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0))
    End Sub

    Sub Key(grid As DataGridView, pressed As Keys)
        Raise(grid, "OnKeyDown", New KeyEventArgs(pressed))
    End Sub

    ' Calls a control's protected On... method, as the control does when the event comes in.
    Sub Raise(target As Control, method As String, args As EventArgs)
        ' Invoke dispatches virtually, so the control type's own override runs and raises the
        ' event for its handlers.
        GetType(Control).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    Function Find(Of T As Control)(form As Form1, name As String) As T
        ' Find also searches nested controls; index 0 throws when nothing matches, which fails the
        ' test.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Function Row(grid As DataGridView, index As Integer) As String
        ' Joins every cell's value with commas, so cells 10, 20, 100 and 50 read "10,20,100,50".
        Return String.Join(",", grid.Rows(index).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))
    End Function

    Sub Sheet(top As String, name As String, width As Integer, height As Integer)
        Using bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Filled white before saving, because JPEG keeps no transparency.
                g.Clear(Color.White)
            End Using
            bmp.Save(Path.Combine(top, "orignal_files", name), Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    Sub Check(condition As Boolean, what As String)
        ' Throwing lets Run's Catch count the failure and print the message.
        If Not condition Then Throw New Exception(what)
    End Sub
End Module
