Imports OcornerLite.Tests.Ui
Imports Module1 = OcornerLite.Module1

''' <summary>
''' The tests share one UI thread, one main window and one working Folder through Ui.Run, and they
''' run one at a time, so a test that needs an empty state resets it itself, such as Module1.g_kn,
''' prm_read_done or the image box.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub StartShowsMainWindowAndCountsTheStart()
        Run(Sub()
                Assert.True(Form1.Visible)
                Assert.Equal({"帳票", "画像拡大・縮小", "OCR", "認識範囲"}, Form1.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(item) item.Text).ToArray())
                Assert.False(Form1.mnuOcrOne.Enabled Or Form1.mnuLearn.Enabled)
            End Sub)
        ' After the first start in a fresh folder, byte 2 of ocrcorner.dic reads 1, which counts
        ' that start.
        Assert.Equal(1, IO.File.ReadAllBytes(IO.Path.Combine(Folder, "ocrcorner.dic"))(2))
    End Sub

    <Fact>
    Public Sub TrialOverAfterTenStartsWithoutKey()
        ' The trial runs in a child process with a folder of its own, since the shared main window
        ' is already started.
        Dim workFolder = FreshFolder()
        Dim dic = IO.Path.Combine(workFolder, "ocrcorner.dic")
        ' The seeded count byte, at index 2, starts at 10, and the refused start must leave it at
        ' 10.
        IO.File.WriteAllBytes(dic, {0, 4, 10, 2, 7, 5, 5, 6, 9, 7})
        Assert.Contains("10回の試用回数をオーバーしています", RunChild(workFolder, "start"))
        Assert.Equal(10, IO.File.ReadAllBytes(dic)(2))
    End Sub

    <Fact>
    Public Sub OpenFormImageLaysOutItsForm()
        Run(Sub() DrawForm("open.bmp"))
        Run(Sub()
                Form1.mnuOpenImage.PerformClick()
                Assert.True(Form2.Visible)
                Form2.Dir1.Path = Folder
                Assert.Contains("open.bmp", Form2.File1.Items.Cast(Of String)())
            End Sub)
        ' Opened twice: the second load reads the combo's list afresh.
        Run(Sub() Pick("open.bmp", "1"))
        Run(Sub() Pick("open.bmp", "1"))
        Run(Sub()
                Assert.False(Form2.Visible)
                ' The expected size follows Module1.zoom, so it holds at whatever zoom another
                ' test left behind; the drawn image is 800 by 600.
                Assert.Equal(New Size(8 * Module1.zoom, 6 * Module1.zoom), Form1.PictureBox1.Image.Size)
                Assert.Equal("帳票ID:1", Form1.stsb01.Text)
                Assert.Equal("イメージファイル:open.bmp", Form1.stsb02.Text)
                Assert.StartsWith("open.bmp", Form1.Text)
                Assert.Equal({"番号", "金額", "区分"}, {Form1.label1(1).Text, Form1.label1(2).Text, Form1.label1(3).Text})
                Assert.True(Form1.text1(1).Visible And Form1.text1(2).Visible And Form1.combo1(3).Visible)
                Assert.Equal({"10", "20", "30"}, Form1.combo1(3).Items.Cast(Of String)().ToArray())
                Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "open.grp")))
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenFormImageNeedsAFormNumberFrom0To99()
        Run(Sub() DrawForm("number.bmp"))
        ' An empty number and 100 are each refused with their own single message, and Form2 stays
        ' open for a new try.
        Assert.Equal({"帳票種別番号を指定してください"}, MessagesOf(Sub() Pick("number.bmp", "")))
        Assert.Equal({"帳票種別番号は１から９９の範囲で指定してください"}, MessagesOf(Sub() Pick("number.bmp", "100")))
        Run(Sub() Assert.True(Form2.Visible))
    End Sub

    <Fact>
    Public Sub ClickOnFieldShowsItsItem()
        OpenForm("field.bmp")
        Run(Sub()
                ' Raise calls the protected OnClick, so the click handler runs just as a real
                ' click would.
                Raise(Form1.text1(2), "OnClick", EventArgs.Empty)
                Assert.Equal("項目No:2 項目名:金額 文字属性:活字数字", Form1.stsb03.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ZoomRedrawsImageAtThatSize()
        ' A zoom chosen before any image is kept for the image opened next.
        Run(Sub()
                ' With Pbmain emptied, size50 only records the zoom. The next image then opens at
                ' half size: 800x600 becomes 400x300.
                Form1.Pbmain.Image = Nothing
                Form1.size50.PerformClick()
            End Sub)
        OpenForm("zoom.bmp")
        Run(Sub()
                Assert.Equal(New Size(400, 300), Form1.PictureBox1.Image.Size)
                Form1.size100.PerformClick()
                Assert.Equal(New Size(800, 600), Form1.PictureBox1.Image.Size)
                Form1.size25.PerformClick()
                Assert.Equal(New Size(200, 150), Form1.PictureBox1.Image.Size)
                Form1.size50.PerformClick()
                Assert.Equal(New Size(400, 300), Form1.PictureBox1.Image.Size)
            End Sub)
    End Sub

    <Fact>
    Public Sub Rotate180TurnsImageAndItsFile()
        Run(Sub() Form1.PictureBox1.Image = Nothing)
        Assert.Equal({"帳票イメージが選択されていません"}, MessagesOf(Sub() Form1.mnuRotate180.PerformClick()))
        OpenForm("rotate.bmp", "1")
        Run(Sub()
                Form1.size50.PerformClick()
                Form1.mnuRotate180.PerformClick()
                ' The "1" drawn near the top left now stands near the bottom right, shown and on disk.
                Dim shown = CType(Form1.PictureBox1.Image, Bitmap)
                ' At size50 the rotated 800x600 image shows as 400x300. Text drawn at (120,108)
                ' lands about (680,492)−(textsize) on disk and half of that on screen, so ink is
                ' sought at 310,220 and, on disk, at 620,440.
                Assert.True(HasInk(shown, 310, 220, 40, 30) And Not HasInk(shown, 50, 50, 40, 30))
                Using saved As New Bitmap(IO.Path.Combine(Folder, "rotate.bmp"))
                    Assert.True(HasInk(saved, 620, 440, 80, 60) And Not HasInk(saved, 100, 100, 80, 60))
                End Using
            End Sub)
    End Sub

    Private Function HasInk(bmp As Bitmap, x As Integer, y As Integer, width As Integer, height As Integer) As Boolean
        ' Index i runs over width*height pixels, row by row. Mod binds tighter than +, so for
        ' width 40, i = 85 checks (x+5, y+2). A red value below 128 counts as ink.
        Return Enumerable.Range(0, width * height).Any(Function(i) bmp.GetPixel(x + i Mod width, y + i \ width).R < 128)
    End Function

    <Fact>
    Public Sub PageDownAndUpInEntryBoxScrollImage()
        OpenForm("scroll.bmp")
        Run(Sub()
                Form1.size100.PerformClick()
                Form1.PictureBox1.Top = 0
                Raise(Form1.text1(1), "OnKeyDown", New KeyEventArgs(Keys.PageDown))
                ' At size100 a PageDown moves the image up by 100. Of the two PageUps, the second
                ' must stop at Top 0 and not go to +100.
                Assert.Equal(-100, Form1.PictureBox1.Top)
                Raise(Form1.text1(1), "OnKeyDown", New KeyEventArgs(Keys.PageUp))
                Raise(Form1.text1(1), "OnKeyDown", New KeyEventArgs(Keys.PageUp))
                Assert.Equal(0, Form1.PictureBox1.Top)
            End Sub)
    End Sub

    <Fact>
    Public Sub DragOnImageShowsImageCoordinates()
        OpenForm("drag.bmp")
        Run(Sub()
                Form1.size50.PerformClick()
                Raise(Form1.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 40, 0))
                Raise(Form1.PictureBox1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 150, 90, 0))
                Raise(Form1.PictureBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 150, 90, 0))
                ' At size50, box points (50,40) and (150,90) double to image points 100:80 and
                ' 300:180.
                Assert.Equal(" マウス:100:80-300:180", Form1.stsb04.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub RecognitionRangesDrawnAtZoomAndKeptOnRepaint()
        ' With g_kn at 0 there are no items, so showing the ranges must fail with the item-count
        ' message.
        Run(Sub() Module1.g_kn = 0)
        ' The message shows once: a repaint does not bring it back.
        Dim showRanges As Action = Sub()
                                       Form1.mnuRectDis.PerformClick()
                                       Form1.PictureBox1.Refresh()
                                   End Sub
        Assert.Equal({"項目数が設定されていません。パラメータファイルを確認してください"}, MessagesOf(showRanges))
        OpenForm("ranges.bmp")
        Run(Sub()
                Form1.mnuRectDis.PerformClick()
                Form1.size100.PerformClick()
                ' Rows 1 and 3 of ocr001.prm: (100,100)-(400,160) and (100,400)-(400,460).
                Assert.True(RedOnRepaint(100, 130) And RedOnRepaint(250, 400))
                Form1.size50.PerformClick()
                Assert.True(RedOnRepaint(50, 65))
                Form1.mnuRecDisNo.PerformClick()
                Assert.False(RedOnRepaint(50, 65))
                ' Emptying the image makes the next showRanges fail to draw, and that failure must
                ' give exactly one message across the click and the repaint.
                Form1.PictureBox1.Image = Nothing
            End Sub)
        ' A failure to draw is shown once too.
        Assert.Single(MessagesOf(showRanges))
    End Sub

    ' Whether a repaint of the image box draws the point red.
    Private Function RedOnRepaint(x As Integer, y As Integer) As Boolean
        Dim box = Form1.PictureBox1
        Using bmp As New Bitmap(box.Width, box.Height)
            box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
            ' Only exact red counts, so the image's own black or white pixels never match.
            Return bmp.GetPixel(x, y).ToArgb() = Color.Red.ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub OcrAllFillsEntryBoxes()
        ' With prm_read_done at 0 the definition counts as unread, so OCR is refused.
        Run(Sub() Module1.prm_read_done = 0)
        Assert.Equal({"OCR対象帳票が選択されていないか、定義ファイルの読み込みができていないのでOCR実行できません"}, MessagesOf(Sub() Form1.mnuDoOcrAll.PerformClick()))
        OpenForm("ocr.bmp", "123456", "7890", "20")
        Run(Sub()
                Form1.mnuDoOcrAll.PerformClick()
                ' Recognized text comes back padded with spaces: "7890" fills 8 characters and
                ' "20" fills 4, while "123456" needs no padding.
                Assert.Equal({"123456", "7890    ", "20  "}, {Form1.text1(1).Text, Form1.text1(2).Text, Form1.combo1(3).Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveEntryResultsWritesCsvAndFxt()
        OpenForm("save.bmp")
        Assert.Equal({"認識結果のテキストが入力されていません。入力してから保存をやりなおしてください"}, MessagesOf(Sub() Form1.mnuSaveEntryText.PerformClick()))
        Run(Sub()
                Form1.text1(1).Text = "123"
                Form1.text1(2).Text = "4500"
                Form1.combo1(3).Text = "20"
                ' 金額 as printed JIS (mode 56) is written as well.
                Module1.kmitem(2).mode = 56
            End Sub)
        ' A save that cannot write its file says so, and closes what it opened.
        Dim csv = IO.Path.Combine(Folder, "save.txtc")
        ' A folder with the csv's name makes the write fail, giving one message. Once the folder
        ' is removed, the same save succeeds with no message.
        IO.Directory.CreateDirectory(csv)
        Assert.Single(MessagesOf(Sub() Form1.mnuSaveEntryText.PerformClick()))
        IO.Directory.Delete(csv)
        Assert.Empty(MessagesOf(Sub() Form1.mnuSaveEntryText.PerformClick()))
        ' The csv ends with an empty line, and tmp.fxt starts with the form number and then one
        ' line per item.
        Assert.Equal({"1,", "1,", "123,", "4500,", "20,", ""}, IO.File.ReadAllLines(IO.Path.Combine(Folder, "save.txtc")))
        Assert.Equal({"1", "123,", "4500,", "20,"}, IO.File.ReadAllLines(IO.Path.Combine(Folder, "tmp.fxt")))
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim workFolder = FreshFolder()
        ' RunChild itself asserts that the child ends within a minute with exit code 0, and the
        ' count byte shows the single start.
        RunChild(workFolder, "exit")
        Assert.Equal(1, IO.File.ReadAllBytes(IO.Path.Combine(workFolder, "ocrcorner.dic"))(2))
    End Sub
End Class
