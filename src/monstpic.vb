''' <summary>
''' Shows a series of palette-indexed images read from one chosen file and lets the user save each
''' as a numbered bitmap. Choosing the file also sets the save folder to that file's own folder, and
''' the folder button can replace it. The start handler needs both paths set. It then reads records
''' one after another, draws each into the picture box, and asks Yes, No or Cancel: Yes saves the
''' image, No moves on, Cancel stops reading.
''' </summary>
Public Class monstpic
    Private LoadFile As String = ""
    Private SaveFolder As String = ""

    Private Sub monstpic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then

            '変数LoadFileに選択したファイルのパスを入れる
            LoadFile = dlgOpen.FileName

            'ファイルパス前の部分を変数SaveFolderに代入する
            SaveFolder = LoadFile.Substring(0, LoadFile.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
        End If
    End Sub
    Private Sub btnDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirectory.Click

        '現在のパスを開いた状態にする
        dlgFolder.SelectedPath = SaveFolder

        ' Saved file names are appended directly to SaveFolder, so it must end in a separator.
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            '変数SaveFolderに選択したフォルダのパスを入れる
            SaveFolder = dlgFolder.SelectedPath

            '末尾に区切り文字がない場合は追記する
            If Not SaveFolder.EndsWith(IO.Path.DirectorySeparatorChar) Then SaveFolder += IO.Path.DirectorySeparatorChar
        End If

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' Choosing a file normally sets both values, so the folder button is optional.
        If LoadFile = "" OrElse SaveFolder = "" Then Exit Sub

        Dim B, G, R, FG As Byte
        Dim Pal(255) As Color
        Dim Data(1023) As Byte
        Dim W, H, F As Integer
        Dim Num As Integer = 0
        Dim Stream As IO.Stream

        Stream = IO.File.Open(LoadFile, IO.FileMode.Open, IO.FileAccess.Read)
        Using Reader As New IO.BinaryReader(Stream)

            Dim Bitmap As Drawing.Bitmap
            Dim Graph As Drawing.Graphics

            ' Each record takes 4 + W*H + 1024 bytes, and records are read until the stream ends.
            Do While Stream.Position < Stream.Length
                '画像のサイズを読み込む
                W = Reader.ReadInt16
                H = Reader.ReadInt16

                Dim Pixel(W * H - 1) As Byte
                Pixel = Reader.ReadBytes(Pixel.Length) 'ピクセルデータの入った配列

                '色データを配列に読み込む
                Data = Reader.ReadBytes(Data.Length) '色データ
                ' Each palette entry is 4 bytes in B, G, R order; alpha is fixed at 255, so every
                ' colour is opaque whatever the fourth byte holds.
                For i = 0 To 255
                    FG = Data(i * 4 + 3)
                    R = Data(i * 4 + 2)
                    G = Data(i * 4 + 1)
                    B = Data(i * 4 + 0)
                    Pal(i) = Color.FromArgb(255, R, G, B)
                Next
                With picDisp
                    Bitmap = New Drawing.Bitmap(W, H)
                    .Size = New Size(W, H)
                    ' The picture on show until now is no longer needed.
                    If .Image IsNot Nothing Then .Image.Dispose()
                    .Image = Bitmap
                    Graph = Drawing.Graphics.FromImage(.Image)
                End With

                '背景を白で塗り潰す
                Graph.Clear(Color.White)
                Graph.Dispose()

                For Y = 0 To H - 1
                    For X = 0 To W - 1
                        F = Pixel(Y * W + X)
                        ' Rows are stored bottom-up: for H=3, stored row 0 is drawn at Y=2.
                        Bitmap.SetPixel(X, H - 1 - Y, Pal(F))
                    Next
                Next

                '描画命令を実行する
                picDisp.Refresh()

                Select Case MessageBox.Show("保存しますか？", "ファイルの保存", MessageBoxButtons.YesNoCancel, _
                                            MessageBoxIcon.Question)
                    Case System.Windows.Forms.DialogResult.Yes
                        ' Names count only saved images, e.g. the first Yes gives monster000.bmp
                        ' and a later one monster012.bmp.
                        Bitmap.Save(SaveFolder + "monster" + Num.ToString("000") + ".bmp", System.Drawing.Imaging.ImageFormat.Bmp)

                        Num += 1
                    Case System.Windows.Forms.DialogResult.Cancel
                        Graph.Dispose()
                        Exit Do
                End Select
            Loop
            Reader.Close()
        End Using
        Stream.Close()
        Stream.Dispose()
    End Sub

End Class
