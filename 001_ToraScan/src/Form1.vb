' Resizes every JPEG in the chosen reference file's folder to the picture box size, saves the
' results as numbered TEST files, then lets the user drag frames and crop each listed frame out of
' every resized file. The resize menu must run first, since it sets DirPath, which the crop and
' launch menus need. The mouse handlers share PosX, PosY, TrimWidth and TrimHeight, and Enter in
' the grid copies them into a row. The crop menu reads the grid rows back as rectangles and writes
' one folder per row.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Frame corner and size in picture box pixels, written by the mouse handlers and read by the
    ''' grid's Enter key.
    ''' </summary>
    Dim PosX, PosY, TrimWidth, TrimHeight As Integer
    ''' <summary>
    ''' Only the start menu sets this, and nothing here clears it, so once set every left drag draws
    ''' a frame.
    ''' </summary>
    Dim WakuFlg As Boolean
    Dim DirPath As String

    Private Sub サイズ適正化ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles サイズ適正化ToolStripMenuItem.Click
        'OpenFileDialogのタイトルに表示する文字列
        OpenFileDialog1.Title = "(=^・^=)：基準ファイルを選んでニャン！！"
        OpenFileDialog1.Filter = "基準ファイルの画像ファイル|*.jpg"
        'ダイアログを表示する
        Dim FileName As String
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'OKボタンがクリックされたとき、
            'selectedイメージファイルのパスが表示される
            FileName = OpenFileDialog1.FileName
            'ファイルへのフルパスを変数 FileNameに代入
            If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
            PictureBox1.Image = Image.FromFile(FileName)
        Else
            MsgBox("(=^・^=)：ファイルが選ばれてないニャン！！")
            Exit Sub
        End If

        'ファイル一覧取得
        '１つのフォルダーに格納する
        Dim LoadPath, DeployPath As String
        ' Strips the file name to get its folder, e.g. C:\a\orignal_files\x.jpg gives
        ' C:\a\orignal_files; Replace removes every occurrence of that name, not only the last.
        LoadPath = FileName.Replace(Path.DirectorySeparatorChar & OpenFileDialog1.SafeFileName, "")
        ' If the path has no orignal_files part, output goes back into the source folder; src_test
        ' must already exist, since nothing here creates it.
        DeployPath = LoadPath.Replace("orignal_files", "src_test")

        Dim f As String
        Dim fadd As String
        Dim i As Integer
        i = 0
        Dim fs As String() = Directory.GetFiles(LoadPath, "*.jpg")
        For Each f In fs

            'bmp2の変数に画像ファイルの大きさを設定する
            Dim bmp2 As New Bitmap(PictureBox1.Width, PictureBox1.Height)

            Dim g As Graphics = Graphics.FromImage(bmp2)
            '画像ファイルにbmpのファイルパスを指定す
            Dim bmp As New Bitmap(f)

            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.DrawImage(bmp, 0, 0, PictureBox1.Width, PictureBox1.Height)
            ' This bicubic draw covers the same area as the nearest-neighbour one, so the saved
            ' pixels come from it.
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(bmp, 0, 0, PictureBox1.Width, PictureBox1.Height)
            'リソースを解放する
            bmp.Dispose()
            g.Dispose()
            'PictureBox1に表示する
            PictureBox1.Image.Dispose()
            PictureBox1.Image = bmp2

            ' Names follow GetFiles order: the fourth file becomes TEST003.jpg.
            fadd = DeployPath & Path.DirectorySeparatorChar & "TEST" & i.ToString("000") & ".jpg"
            PictureBox1.Image.Save(fadd)
            i += 1
        Next

        MsgBox("(=^・^=)：src_test内に新ファイルを作ったニャン！！")
        PictureBox1.Image.Dispose()
        ' TEST000 exists because the reference file itself is a JPEG in LoadPath, and frames drawn
        ' on it match the scale of the files later cropped.
        PictureBox1.Image = Image.FromFile(DeployPath & Path.DirectorySeparatorChar & "TEST000.jpg")
        ' The later steps rely on DirPath; until this menu sets it they only ask for a file.
        DirPath = DeployPath
    End Sub

    Private Sub 枠斬り開始ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 枠斬り開始ToolStripMenuItem.Click

        WakuFlg = True

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left And WakuFlg = True Then
            '開始地点
            PosX = e.X
            PosY = e.Y

        End If

    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left And WakuFlg = True Then
            Dim g As Graphics = PictureBox1.CreateGraphics()
            Dim p As New Pen(Color.Red, 2)
            ' Drawn straight onto the control with nothing cleared, so trails stay until MouseUp
            ' refreshes.
            g.DrawRectangle(p, PosX, PosY, e.X - PosX, e.Y - PosY)
            g.Dispose()
            p.Dispose()
        End If
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left And WakuFlg = True Then
            ' Repainting wipes the drag trails before the final frame is drawn.
            PictureBox1.Refresh()
            Dim g As Graphics = PictureBox1.CreateGraphics()
            Dim p As New Pen(Color.Red, 2)
            g.DrawRectangle(p, PosX, PosY, e.X - PosX, e.Y - PosY)
            ' A frame may be dragged either way; it is kept by its top-left corner and its size.
            TrimWidth = Math.Abs(e.X - PosX)
            TrimHeight = Math.Abs(e.Y - PosY)
            PosX = Math.Min(PosX, e.X)
            PosY = Math.Min(PosY, e.Y)
            g.Dispose()
            p.Dispose()
        End If


    End Sub

    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        ' Enter records the last frame drawn; pressing it twice adds the same frame twice.
        If e.KeyCode = Keys.Enter Then
            Me.DataGridView1.Rows.Add(New Object() {PosX, PosY, TrimWidth, TrimHeight})
        End If
    End Sub


    Private Sub 枠斬り終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 枠斬り終了ToolStripMenuItem.Click
        If DirPath Is Nothing Then
            MsgBox("(=^・^=)：ファイルが選ばれてないニャン！！")
            Exit Sub
        End If
        Dim g As Graphics = PictureBox1.CreateGraphics()
        Dim p As New Pen(Color.Red, 2)
        ' Removing both folder names leaves the parent with its trailing separator: C:\a\src_test
        ' becomes C:\a\, giving LoadPath C:\a\src_test and SavePath C:\a\; running this again
        ' leaves DirPath unchanged.
        DirPath = DirPath.Replace("src_test", "")
        DirPath = DirPath.Replace("orignal_files", "")
        Dim LoadPath As String = DirPath + "src_test"
        Dim SavePath As String = DirPath.Replace("orignal_files", "")

        Dim ImportX, ImportY, ImportWidth, ImportHeight As Integer

        Dim i, j As Integer

        PictureBox1.Refresh()
        ' Count - 2 skips the grid's last row, which is the empty new-row entry when adding rows
        ' is allowed.
        For i = 0 To DataGridView1.Rows.Count - 2
            Directory.CreateDirectory(SavePath + "Q" + i.ToString("000"))
            ' Val turns the cell text into a number; an empty cell gives 0.
            ImportX = Val(DataGridView1(0, i).Value)
            ImportY = Val(DataGridView1(1, i).Value)
            ImportWidth = Val(DataGridView1(2, i).Value)
            ImportHeight = Val(DataGridView1(3, i).Value)
            g.DrawRectangle(p, ImportX, ImportY, ImportWidth, ImportHeight)

            j = 0
            ' Every row re-reads all of src_test, so row 2's crops go to Q002\Seito000.JPG,
            ' Seito001.JPG and so on.
            Dim fs As String() = Directory.GetFiles(LoadPath, "*.jpg")
            For Each f As String In fs
                ''切り出す領域を指定する
                Dim Rectan As New Rectangle(ImportX, ImportY, ImportWidth, ImportHeight)

                ''ファイルからBitmapを生成する
                Dim bmp As New Bitmap(f)

                ''Bitmapを指定した領域で複製する
                Dim bmp2 As Bitmap = bmp.Clone(Rectan, bmp.PixelFormat)

                ''JPEG形式で保存する
                bmp2.Save(SavePath + "Q" + i.ToString("000") + Path.DirectorySeparatorChar + "Seito" + j.ToString("000") + ".JPG")
                ''解放する
                bmp.Dispose()
                bmp2.Dispose()
                j += 1
            Next

        Next
        p.Dispose()
        g.Dispose()

        MsgBox("(=^・^=)：枠切り取り作業終了だニャン！！", , "猫の手")
    End Sub

    Private Sub 猫を呼ぶToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 猫を呼ぶToolStripMenuItem.Click
        If DirPath Is Nothing Then
            MsgBox("(=^・^=)：ファイルが選ばれてないニャン！！")
            Exit Sub
        End If
        DirPath = DirPath.Replace("src_test", "")
        DirPath = DirPath.Replace("orignal_files", "")
        ' The program is looked for in the same parent folder the crop step writes to.
        Process1.StartInfo.FileName = DirPath + "Tora_OCR.EXE"
        Process1.Start()

    End Sub
End Class
