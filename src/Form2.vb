' Lets the user load one image or a folder of images, mark rectangles on the displayed page by
' dragging, and crop those rectangles into a timestamped folder on the desktop. Load clears the
' temp folder and copies the chosen images into it as JPEG. Every later cut reads pixels from
' those temp copies, not from the originals. The mouse handlers map each drag from PictureBox1 to
' image pixels and record it in pos, and Button1 replays every recorded rectangle on every temp
' page. Closing the form deletes the temp folder.
Imports System.IO

Public Class Form2

    Const button_num_file As Integer = 1
    Const button_num_folder As Integer = 2

    'Form2で使うグローバル変数
    Private LastFileNo As Integer = 0
    Private MyPath As String = My.Application.Info.DirectoryPath
    Private DPpath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
    ''' <summary>
    ''' Shared with Form1. It is wiped and recreated on load, and deleted on close, so nothing
    ''' stored here outlives one session of this form.
    ''' </summary>
    Private TempPath As String = Trimin_G.Form1.TempPath
    Private save_folder As String
    Private img As Image

    Private sPos As MouseEventArgs  'マウスを押したときのポイント
    Private ePos As MouseEventArgs  'マウスを押しながら動かしたときのポイント
    'PictureBox1をマウスドラッグしたときに格納される値
    Private tempA As Integer
    Private tempB As Integer
    Private tempC As Integer
    Private tempD As Integer

    Private TouanOriginalPath As String = ""  'このフォームでファイルを開いたときに格納される値
    Private temp_file_name As String
    Private kiritoriCounter As Integer = 1

    '引き継がれてくるグローバル変数
    Private button_num As Integer = Trimin_G.Form1.button_num
    ''' <summary>
    ''' Each row is one rectangle. Column 0 is a used flag (1 = used, 0 = free), and columns 1 to 4
    ''' are x, y, width and height in image pixels. Row 0 holds the whole image, set on load, and
    ''' drag selections fill rows 1 onward with no gaps. Every reader therefore stops at the first
    ''' row whose flag is 0.
    ''' </summary>
    Private pos(99, 4) As Integer 'データが入る空間の場所を格納するための配列

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '切り取り後の画像の既存のデータの一時的な置き場tempフォルダをチェック

        CheckTempFolder()
        ' Must run before Setpos, because Setpos looks for the first row with a zero flag.
        Initialpos()

        'ボタンの番号で処理を振り分け
        If button_num = button_num_file Then
            FileOpenandShow()
        ElseIf button_num = button_num_folder Then
            FolderOpenandShow()
        Else
            MsgBox("予期しないエラーです。アプリケーションを閉じます。")
            Close()
        End If


        ' Uses Form1's default instance to hide its Label2 and repaint it now that loading has
        ' finished.
        Form1.Label2.Visible = False
        Form1.Refresh()

        ' Stores the whole page as row 0 so that selections start at row 1. If nothing was loaded,
        ' img is Nothing and the exception is swallowed, leaving row 0 free.
        Try
            Setpos(0, 0, img.Width, img.Height)
        Catch
        End Try

    End Sub

    Sub CheckTempFolder() 'tempフォルダのチェック
        If Directory.Exists(TempPath) Then
            ' The True argument deletes recursively, so earlier session files such as 0001 and
            ' temp are removed along with the folder.
            Directory.Delete(TempPath, True) 'ファイルの完了を待って削除
        End If
        Directory.CreateDirectory(TempPath)
    End Sub
    Sub Setpos(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) 'カウンタiをリセットしてはいけない
        Dim i As Integer = 0
        ' Scans for the first free row. Row 0 is taken on load, so the first drag lands in row 1,
        ' the second in row 2, and so on.
        Do While pos(i, 0) <> 0
            i = i + 1
        Loop
        '空いた空間にデータを入れる
        pos(i, 0) = 1: pos(i, 1) = x: pos(i, 2) = y: pos(i, 3) = w: pos(i, 4) = h
    End Sub
    Sub Initialpos() 'フォーム2が起動するときに実行する
        For a = 0 To 99
            For b = 0 To 4
                pos(a, b) = 0
            Next
        Next
    End Sub

    Sub MeClosing() Handles MyBase.Closed 'ユーザーが全てを切り取り終えSave画像をDPにコピー、tempフォルダを空に
        ' Image.FromFile keeps its file open until the image is disposed, so img is released
        ' before its temp file is deleted with the folder.
        If img IsNot Nothing Then img.Dispose()
        Directory.Delete(TempPath, True)
    End Sub


    '===================================================
    'ボタンの番号が2の場合:フォルダオープンの場合の処理
    Sub FolderOpenandShow() 'フォルダを開く、すべてのファイルを読み込み、一時tempに保存
        Dim fd As New FolderBrowserDialog
        fd.Description = "画像が入ったフォルダを選択してください"
        fd.ShowNewFolderButton = False
        If fd.ShowDialog(Me) = DialogResult.OK Then
            TouanOriginalPath = fd.SelectedPath
            fd.Dispose()

            Dim ext As String
            Dim counter As Integer = 1
            Dim tempTouan_files As String()
            Dim tempTouan_file As String
            ' The "*" pattern lists every file. The extension check below then keeps only jpg,
            ' png, bmp and gif, compared in lowercase.
            tempTouan_files = System.IO.Directory.GetFiles(TouanOriginalPath, "*")
            ' Sorting by name fixes the page order, which becomes the 0001, 0002, … numbering of
            ' the temp copies and of the output files.
            Array.Sort(tempTouan_files)

            '全部のファイルを一時ファイルに保存するので、時間がかかることをユーザーに知らせる
            MsgBox("画像の読み込みが終わるまでしばらくお待ちください。")


            For Each tempTouan_file In tempTouan_files
                ext = Path.GetExtension(tempTouan_file).ToLowerInvariant()
                If ext = ".jpg" Or ext = ".png" Or ext = ".bmp" Or ext = ".gif" Then
                    ' Zero-padding to four digits (for example, 7 becomes 0007) keeps Array.Sort
                    ' on the temp folder in load order for up to 9999 pages. The names have no
                    ' extension, but the contents are JPEG.
                    temp_file_name = TempPath & "/" & String.Format("{0:D4}", counter) 'ファイルの並び順を序数に変換
                    SaveImageTo(tempTouan_file, temp_file_name)
                    counter = counter + 1
                End If
            Next tempTouan_file

            MsgBox("読み込みが終わりました。")

            '最後に保存したファイルをPictureBoxに表示
            PictureBox1.ImageLocation = temp_file_name

            '二番目の操作: Imageにファイルを読み込ませておく
            If temp_file_name <> "" Then img = Image.FromFile(temp_file_name)

            Label1.Text = TouanOriginalPath

        End If
    End Sub
    '===================================================


    '===================================================
    'ボタンの番号が1の場合:ファイルオープンの場合の処理:
    Sub FileOpenandShow() 'ファイルを開く　一つのファイルのみ処理
        Dim OpenFD As New OpenFileDialog

        ' If the dialog is cancelled, TouanOriginalPath stays "", nothing is copied and img stays
        ' Nothing. Button1 then finds an empty temp folder and just closes.
        If OpenFD.ShowDialog(Me) = DialogResult.OK Then
            TouanOriginalPath = OpenFD.FileName
        End If
        OpenFD.Dispose()

        ' File mode always uses the single name "temp", so the temp folder holds exactly one file
        ' after a successful open.
        temp_file_name = TempPath & "/" & "temp"
        If File.Exists(temp_file_name) Then
            File.Delete(temp_file_name) 'すでに存在するファイルtempを消去
        End If

        If TouanOriginalPath <> "" Then
            SaveImageTo(TouanOriginalPath, temp_file_name)

            '最初のファイルをPictureBoxに表示
            PictureBox1.ImageLocation = temp_file_name

            '二番目の操作: Imageにファイルを読み込ませておく
            img = Image.FromFile(temp_file_name)

            Label1.Text = TouanOriginalPath
        End If
    End Sub

    Sub SaveImageTo(ByVal imagepath As String, ByVal saveto As String)
        '画像をを一時ファイルに保存
        '保存する際の画像形式とサイズを変更しておく
        Dim image1 As Image = Image.FromFile(imagepath)
        ' Re-encodes every source as JPEG. Only the encoding changes here, and the pixel
        ' dimensions are kept, so coordinates taken on the copy match the original.
        image1.Save(saveto, System.Drawing.Imaging.ImageFormat.Jpeg)
        image1.Dispose()
    End Sub
    '===================================================


    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        '左ボタンを押したとき
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If
        'マウスのポインタが押された位置
        sPos = e
        ' ePos starts equal to sPos, so a click with no movement gives a zero-size rectangle that
        ' MouseUp ignores.
        ePos = e
    End Sub
    '============================================================================================================================
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        '左ボタンが押されているか調べ、押されていないときは、何もしない
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        'PictureBox1の画像に長方形を描く
        Dim g As Graphics = Me.PictureBox1.CreateGraphics()
        Dim p As New Pen(Color.Black, 1)
        p.DashStyle = Drawing2D.DashStyle.Dash

        'いったん、PictureBox1の表示を終了
        PictureBox1.Refresh()

        '長方形の描画
        g.DrawRectangle(p, sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)

        'マウスのボタンが押されたままマウスのポインタが移動した位置の取得
        ePos = e

        '後始末
        g.Dispose()
        p.Dispose()

    End Sub
    '============================================================================================================================
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        '左ボタンが押されているか調べる
        If e.Button <> MouseButtons.Left Or img Is Nothing Then
            Exit Sub
        End If
        '長方形のサイズが2ピクセル未満の時は、何もしない
        If ePos.X - sPos.X < 2 Or ePos.Y - sPos.Y < 2 Then
            Exit Sub
        End If
        PictureBox1.Refresh()
        Dim areaOnImg() As Integer = OnPicBox1toOnImg(sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)
        ' A drag lying entirely in the blank margins around the image intersects it to an empty
        ' rectangle and is dropped here.
        If areaOnImg(2) < 1 Or areaOnImg(3) < 1 Then Exit Sub
        Setpos(areaOnImg(0), areaOnImg(1), areaOnImg(2), areaOnImg(3))
        ShowPicBox2(temp_file_name, areaOnImg(0), areaOnImg(1), areaOnImg(2), areaOnImg(3))
        ' The red tint is painted only on the in-memory img. The temp files stay untouched, so
        ' later cuts contain no tint.
        RedMask(areaOnImg(0), areaOnImg(1), areaOnImg(2), areaOnImg(3))
        GC.Collect()

    End Sub

    Sub ShowPicBox2(ByVal filepath As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        'pictureBox2に切り取られた画像を表示する
        Dim bmp As Bitmap
        bmp = New Bitmap(filepath)

        Dim OnPicBox2 As Bitmap

        Dim rectCut As New Rectangle(x, y, w, h)
        ' Clone throws if the rectangle reaches outside the bitmap, so OnPicBox1toOnImg clips it.
        OnPicBox2 = bmp.Clone(rectCut, bmp.PixelFormat)
        ' Disposing the previous clone before replacing it releases that bitmap's memory on every
        ' new selection.
        If PictureBox2.Image IsNot Nothing Then PictureBox2.Image.Dispose()
        PictureBox2.Image = OnPicBox2
        PictureBox2.SizeMode = PictureBoxSizeMode.Zoom

        bmp.Dispose()

    End Sub

    Sub DrawDashLinesonPicBox1(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim g As Graphics = Me.PictureBox1.CreateGraphics()
        Dim p As New Pen(Color.Black, 1)
        p.DashStyle = Drawing2D.DashStyle.Dash
        g.DrawRectangle(p, x, y, w, h)

        g.Dispose()
        p.Dispose()
    End Sub
    '============================================================================================================================
    Sub RedMask(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        'ユーザーが選択した切抜き部分に薄い赤色を描く
        Dim gr As Graphics = Graphics.FromImage(img)
        ' Alpha 32 out of 255 keeps the page readable. Overlapping selections are painted more
        ' than once, so they show a deeper red.
        Dim myBrush As New SolidBrush(Color.FromArgb(32, Color.Red))
        gr.FillRectangle(myBrush, x, y, w, h)
        gr.Dispose()
        ' Reassigning the image makes PictureBox1 display the tinted img instead of the file it
        ' loaded through ImageLocation.
        PictureBox1.Image = img
    End Sub
    '============================================================================================================================
    Public Function OnPicBox1toOnImg(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Integer()
        'ユーザーが指定したPictureBoxタグ中の長方形のサイズの情報から、Imageものについて、切抜きにふさわしい位置を取得する

        Dim retdata(3) As Integer
        Dim OXPicboxsize As Integer
        Dim OYPicboxsize As Integer
        OXPicboxsize = PictureBox1.Size.Width
        OYPicboxsize = PictureBox1.Size.Height
        '縦何画素横何画素でPictureBox1に埋め込まれているか
        Dim picbox_ratio As Double
        picbox_ratio = OXPicboxsize / OYPicboxsize


        Dim OX As Integer 'フィットさせた状態の横の長さ
        Dim OY As Integer 'フィットさせた状態の縦の長さ
        ' The Using block reads only the dimensions and releases the file straight away.
        Using OnImg As Image = Image.FromFile(temp_file_name)
            OX = OnImg.Width
            OY = OnImg.Height
        End Using
        'Image側の縦何画素横何画素かを取得
        Dim OnImg_ratio As Double
        OnImg_ratio = OX / OY


        'PictureBox1とImageのどちらがフィットしているか判断してコードを切り替え
        '割合を比べ、大きい方がフィットしている、
        Dim ratio As Double
        Dim OXSP As Integer
        Dim OYSP As Integer
        Dim OXEP As Integer
        Dim OYEP As Integer
        ' Example: a 400×300 box (ratio 1.33) showing an 800×1200 image (ratio 0.67) takes this
        ' branch. Then ratio is 1200/300 = 4, and a press at x = 200 maps to (200−200)×4+400 =
        ' 400, the image centre. A press at x = 50 maps to −200 and is later clipped to 0.
        If picbox_ratio >= OnImg_ratio Then
            'Image側がpicboxにフィットしいる＝ピクチャーボックスの四隅は画像上にない
            ratio = OY / OYPicboxsize
            'Image側の切り抜きの対象は横の長さ
            OXSP = (sPos.X - OXPicboxsize / 2) * ratio + OX / 2
            OYSP = sPos.Y * ratio
            OXEP = (ePos.X - sPos.X) * ratio
            OYEP = (ePos.Y - sPos.Y) * ratio
        Else
            'Imageがpicboxにフィットしている＝上下に謎の空白がある　横幅は一致
            ratio = OX / OXPicboxsize
            'Image側の切り抜きの対象は縦の長さ
            OXSP = sPos.X * ratio
            ' Here the margins are above and below, so y is measured from the box centre. x scales
            ' directly from the left edge.
            OYSP = (sPos.Y - OYPicboxsize / 2) * ratio + OY / 2
            OXEP = (ePos.X - sPos.X) * ratio
            OYEP = (ePos.Y - sPos.Y) * ratio
        End If

        ' Assigning the Double results to Integer rounds to the nearest whole pixel, with halves
        ' going to the even number, rather than truncating.
        ' A drag that reaches into the margins beside the image is clipped to the image.
        Dim rectOnImg As Rectangle = Rectangle.Intersect(New Rectangle(OXSP, OYSP, OXEP, OYEP), New Rectangle(0, 0, OX, OY))
        retdata(0) = rectOnImg.X
        retdata(1) = rectOnImg.Y
        retdata(2) = rectOnImg.Width
        retdata(3) = rectOnImg.Height

        Return retdata
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'dpにフォルダを作り、
        '今までに選択した部分を切りだす。

        'フォルダをつくる

        Dim files As String() = Directory.GetFiles(TempPath, "*")
        Array.Sort(files)
        ' No page was loaded (a dialog was cancelled, or the folder held no images): nothing to cut.
        If files.Length = 0 Then Close() : Exit Sub

        Dim dt As DateTime = DateTime.Now
        ' The timestamp to the second gives each run a separate output folder.
        save_folder = DPpath & "/" & "triming-" & dt.ToString("yyyyMMdd-HHmmss")
        MakeDir(save_folder)
        Label2.Visible = True
        ' Repaints at once so that Label2 shows before the cutting loop blocks the UI thread.
        Me.Refresh()


        If button_num = button_num_file Then
            Dim k = 1
            ' Starts at row 1 to skip the whole-page row 0. Each selection k is written as a
            ' three-digit file, for example 001.jpg.
            Do While pos(k, 0) <> 0
                Dim saveto = save_folder & "/" & String.Format("{0:D3}", k) & ".jpg"
                CutOutPic(files(0), pos(k, 1), pos(k, 2), pos(k, 3), pos(k, 4), saveto)
                k += 1
            Loop
            '切り取った結果を表現した画像を作成(グレーアウト)
            Dim GrayImg = save_folder & "/" & String.Format("{0:D3}", 0) & ".jpg"
            ' The greyed overview becomes 000.jpg beside the crops.
            GrayMask(files(0), GrayImg)


        ElseIf button_num = button_num_folder Then

            'フォルダ格納用のフォルダエリアを作る
            Dim k = 1
            Do While pos(k, 0) <> 0
                ' One subfolder per selection, for example 001 and 002, collects that region from
                ' every page.
                Directory.CreateDirectory(save_folder & "/" & String.Format("{0:D3}", k))
                k += 1
            Loop

            Dim l As Integer = 0
            For Each tmp_file In files
                l += 1
                k = 1
                Do While pos(k, 0) <> 0
                    ' For page 3 and selection 2, the path is save_folder/002/0003.jpg.
                    Dim saveto = save_folder & "/" & String.Format("{0:D3}", k) & "/" & String.Format("{0:D4}", l) & ".jpg"
                    CutOutPic(tmp_file, pos(k, 1), pos(k, 2), pos(k, 3), pos(k, 4), saveto)
                    k += 1
                Loop
            Next

            'フォルダを0番目に作る(切り取った結果を表現した画像を保存するため)
            MakeDir(save_folder & "/" & String.Format("{0:D3}", 0))
            ' l equals the number of pages, and files(k − 1) is page k, so 000/0001.jpg is the
            ' overview of the first page.
            For k = 1 To l
                Dim GrayImg = save_folder & "/" & String.Format("{0:D3}", 0) & "/" & String.Format("{0:D4}", k) & ".jpg"
                GrayMask(files(k - 1), GrayImg)
            Next

        Else
            MsgBox("想定外のエラーです。切り取り処理は行われません。")
        End If

        img.Dispose()

        Close()

        '終了後(Form2がcloseしたら)Form1に戻る
    End Sub
    Sub MakeDir(ByVal path As String)
        'フォルダがなければ作る
        Directory.CreateDirectory(path)
    End Sub

    Sub CutOutPic(ByVal picfile As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal saveto As String)

        'x,y,width,height で切り抜く
        'Bitmapオブジェクトを作成する　（元の画像）
        Dim bmp As Bitmap
        '指定されたファイルの画像、Bitmapオブジェクトを作成する　（切り抜いた結果出来る画像)
        bmp = New Bitmap(picfile)
        ' The new bitmap has exactly the selection's size, and drawing with matching source and
        ' destination rectangles copies pixels at 1:1 scale.
        Dim newBmp As Bitmap = New Bitmap(w, h)
        Dim canvas As Graphics = Graphics.FromImage(newBmp)
        Dim rectSrc As New Rectangle(x, y, w, h)
        Dim rectDest As New Rectangle(0, 0, w, h)
        canvas.DrawImage(bmp, rectDest, rectSrc, GraphicsUnit.Pixel)

        '切り抜き後、保存
        newBmp.Save(saveto, System.Drawing.Imaging.ImageFormat.Jpeg)

        '解放
        bmp.Dispose()
        newBmp.Dispose()
        canvas.Dispose()

    End Sub

    Sub GrayMask(ByVal picfile As String, ByVal saveto As String)
        'ユーザーが選択した切り抜く部分をグレーで塗る

        Dim myBmp As Bitmap
        Dim myGraphics As Graphics
        Dim myPen As Pen
        Dim i As Integer

        myBmp = New Bitmap(picfile)
        myGraphics = Graphics.FromImage(myBmp)
        i = 1
        myPen = New Pen(Color.LightGray, 1)

        ' Starts at row 1, so only the selections are greyed, not the whole-page row 0. Each is
        ' filled solid grey and outlined in light grey.
        Do While pos(i, 0) <> 0
            myGraphics.FillRectangle(Brushes.Gray, pos(i, 1), pos(i, 2), pos(i, 3), pos(i, 4))
            myGraphics.DrawRectangle(myPen, pos(i, 1), pos(i, 2), pos(i, 3), pos(i, 4))
            i = i + 1
        Loop

        myBmp.Save(saveto, System.Drawing.Imaging.ImageFormat.Jpeg)
        myBmp.Dispose()
        myGraphics.Dispose()
    End Sub


End Class
