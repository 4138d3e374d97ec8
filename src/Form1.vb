Option Explicit On

Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    ''' <summary>
    ''' Each array holds 100 controls, indexed 0 to 99, created in Form1_Load and placed in Panel2.
    ''' Index n belongs to item n of kmitem (or lbitem for labels), so code fills and shows items
    ''' from index 1 upward.
    ''' </summary>
    Public text1() As TextBox
    Public combo1() As ComboBox
    Public label1() As Label
    Private Label9() As Label

    Dim EXX As Integer
    Dim EY0 As Integer
    Dim EY As Integer
    Dim sy0 As Integer
    ''' <summary>
    ''' SX and SY hold the drag start in PictureBox1 pixels, for drawing. imgx0/imgy0 and
    ''' imgx1/imgy1 hold the same points scaled back to image coordinates by the current zoom.
    ''' </summary>
    Dim SY As Integer
    Dim SX As Integer
    Dim sx0 As Integer
    Dim EX As Integer
    Dim EX0 As Integer
    Dim SXX As Integer
    Dim SYY As Integer
    Dim EYY As Int16
    Dim imgx0 As Integer
    Dim imgy0 As Integer
    Dim imgx1 As Integer
    Dim imgy1 As Integer
    Dim cutmode As Int16 = 1
    Dim img_load_done As Int16
    Dim disok As Int16
    Dim maxkn As Int16
    Dim kn As Int16
    ''' <summary>
    ''' This is set to 1 by MouseDown and back to 0 by MouseUp, and it gates the rubber-band drawing
    ''' in MouseMove.
    ''' </summary>
    Dim md As Integer = 0
    Dim bmp As Bitmap

    Private Sub Form1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress


    End Sub

    ''' <summary>
    ''' The license check runs first and ends the program before any control is built. The
    ''' 100-element control arrays must exist before read_param_ver02 runs, because the section
    ''' readers index them directly.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ok As Boolean
        ok = chk_license()
        If ok = False Then
            MsgBox("OCRコーナーLite 10回の試用回数をオーバーしています。ユーザ登録をしてキーを取得してください http://ocr-license.example/ のOCRコーナーライセンスキー登録メールから")
            End
        End If
        ' zoom is the display percentage. Mouse mapping, draw_entry_rect and display_image all
        ' divide or multiply by it, so they stay consistent only while they share this one value.
        zoom = 50
        g_seihin = 2
        Panel1.Top = 20
        Panel1.Width = Me.Width - 8
        ' The Double result of Height / 2 is rounded when stored in the Integer property, so a
        ' 600-pixel form gives Panel1 a height of 270.
        Panel1.Height = Me.Height / 2 - 30
        Panel2.Top = Panel1.Bottom + 1
        Panel2.Width = Me.Width - 8
        Panel2.Height = Me.Height / 2 - 40


        Dim i As Int32
        ReDim text1(99)
        For i = 0 To 99
            text1(i) = New TextBox
            ' The name ends in exactly three digits, for example "text007". text1_Click parses
            ' those last three characters to recover the array index.
            text1(i).Name = "text" & String.Format("{0:D3}", i)
            text1(i).Width = 50
            text1(i).Visible = False
            AddHandler text1(i).Click, AddressOf text1_Click
            AddHandler text1(i).KeyDown, AddressOf text1_KeyDown

        Next i

        Panel2.Controls.AddRange(text1)

        ReDim label1(99)
        For i = 0 To 99
            label1(i) = New Label
            ' String.Format with "000" and no placeholder returns "000", so every label gets the
            ' same name. Labels are reached only through the label1 array.
            label1(i).Name = "lbl" & String.Format("000", i)
            label1(i).Visible = True
        Next i
        Panel2.Controls.AddRange(label1)

        ReDim combo1(99)
        For i = 0 To 99
            combo1(i) = New ComboBox
            combo1(i).Name = "cmb" & String.Format("000", i)
            combo1(i).Visible = False
            AddHandler combo1(i).Click, AddressOf combo1_Click
        Next i
        Panel2.Controls.AddRange(combo1)


        ' The indexes are the character-attribute mode codes stored in kmitem().mode. text1_Click
        ' shows the matching text in the status bar.
        htk(1) = "手書き数字"
        htk(2) = "手書き大文字英字"
        htk(3) = "手書き英数字"
        htk(4) = "チェックマーク"
        htk(50) = "活字数字"
        htk(54) = "活字ANK"
        htk(56) = "活字JIS"
        htk(64) = "イメージ"

    End Sub

    ''' <summary>
    ''' The method returns True when the key file exists. Otherwise it allows a run only while the
    ''' counter byte at index 2 of the counter file is 9 or less, and it increments that byte on
    ''' each allowed run. Both files are found relative to the current working directory.
    ''' </summary>
    Private Function chk_license() As Boolean
        Dim fn As String
        fn = "ocrcorner.key"
        Dim w_fn As String
        Dim fs As System.IO.FileStream
        Dim preb() As Byte
        Dim writeb() As Byte

        w_fn = "ocrcorner.dic"
        ReDim writeb(10)
        ' When the counter file is missing, it is created with these ten bytes before it is read
        ' back below. ReDim writeb(10) gives 11 elements, but only the first 10 are written.
        If System.IO.File.Exists(w_fn) = False Then
            writeb(0) = 0
            writeb(1) = 4
            writeb(2) = 0
            writeb(3) = 2
            writeb(4) = 7
            writeb(5) = 5
            writeb(6) = 5
            writeb(7) = 6
            writeb(8) = 9
            writeb(9) = 7
            fs = New IO.FileStream(w_fn, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            fs.Write(writeb, 0, 10)
            fs.Close()


        End If

        fs = New System.IO.FileStream(w_fn, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        ' preb is sized to the file's length. The code later reads index 2 and writes 10 bytes
        ' back, so it expects a file of at least 10 bytes.
        ReDim preb(fs.Length - 1)
        fs.Read(preb, 0, preb.Length)
        fs.Close()

        If System.IO.File.Exists(fn) = True Then
            chk_license = True
        Else

            ' For example, a counter of 9 allows the run and stores 10, and the next run sees 10
            ' and returns False.
            If preb(2) <= 9 Then
                chk_license = True
                preb(2) = preb(2) + 1
                If preb(2) > 100 Then
                    preb(2) = 100
                End If
                ' FileMode.Open with write access overwrites the first 10 bytes in place and
                ' leaves any later bytes unchanged.
                fs = New IO.FileStream(w_fn, System.IO.FileMode.Open, System.IO.FileAccess.Write)
                fs.Write(preb, 0, 10)
                fs.Close()

            Else
                chk_license = False
            End If

        End If


    End Function


    ''' <summary>
    ''' Panel offsets here (Height / 2 and - 80) differ from those in Form1_Load, so the first
    ''' resize shifts the layout.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Panel1.Width = Me.Width - 8
        Panel1.Height = Me.Height / 2
        Panel2.Width = Me.Width - 8
        Panel2.Top = Panel1.Bottom + 1
        Panel2.Height = Me.Height / 2 - 80
    End Sub

    ''' <summary>
    ''' The item index is taken from the last three characters of the clicked box's name. That still
    ''' works after read_entry_section renames the box to the form caption plus a three-digit index.
    ''' The index is stored in g_txtindex for other code.
    ''' </summary>
    Private Sub text1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim nm As Object
        Dim mode As Int32
        Dim mdm As String
        nm = sender.name

        g_txtindex = Val(nm.substring(sender.name.length - 3, 3))
        mode = kmitem(g_txtindex).mode
        ' These are exactly the keys filled into htk in Form1_Load, so htk(mode) always has text
        ' here. Any other mode leaves the status bar unchanged.
        If mode = 1 Or mode = 2 Or mode = 3 Or mode = 4 Or mode = 50 Or mode = 54 Or mode = 56 Or mode = 64 Then
            mdm = htk(mode)
            stsb03.Text = "項目No:" & g_txtindex & " " & "項目名:" & kmitem(g_txtindex).kname & " " & "文字属性:" & mdm
        End If

    End Sub

    ''' <summary>
    ''' PageDown and PageUp scroll the image inside Panel1 in 100-pixel steps by moving
    ''' PictureBox1.Top. PageUp clamps at 0, but PageDown does not clamp. With Panel1 at 300 and the
    ''' picture at 1000, the lowest top is -700, so a step from -650 lands at -750.
    ''' </summary>
    Private Sub text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.PageDown Then
            If PictureBox1.Top > Panel1.Height - PictureBox1.Height Then
                PictureBox1.Top = PictureBox1.Top - 100

            End If


        End If
        If e.KeyCode = Keys.PageUp Then
            If PictureBox1.Top < 0 Then
                PictureBox1.Top = PictureBox1.Top + 100
                If PictureBox1.Top > 0 Then
                    PictureBox1.Top = 0
                End If

            End If

        End If

    End Sub

    Private Sub combo1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub



    End Sub



    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' A click at (120, 40) at zoom 50 maps to image point (240, 80). Setting md to 1 lets
    ''' MouseMove start drawing the selection rectangle.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        Dim xofs As Integer
        Dim yofs As Integer
        Dim dx0 As Integer
        Dim dy0 As Integer

        xofs = e.X
        yofs = e.Y
        SX = e.X
        SY = e.Y
        md = 1

        ' The Double quotient is rounded when stored in the Integer, while the status text below
        ' shows the unrounded value.
        dx0 = (xofs * 100) / zoom
        dy0 = (yofs * 100) / zoom
        imgx0 = dx0
        imgy0 = dy0
        PictureBox1.Cursor = Cursors.Cross
        stsb04.Text = " マウス:" & CDbl(xofs * 100) / zoom & ":" & CDbl(yofs * 100) / zoom

    End Sub

    ''' <summary>
    ''' Refresh repaints the picture first, which erases the previous rectangle drawn with
    ''' CreateGraphics. A new rectangle then goes from the stored screen start to the pointer, so
    ''' only the latest one is visible.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If md = 0 Then Exit Sub
        Dim g As System.Drawing.Graphics = PictureBox1.CreateGraphics()
        Dim pen As System.Drawing.Pen = New System.Drawing.Pen(Color.Aqua, 1)
        ' When draw_entry is 1, this repaint also redraws the item rectangles through
        ' PictureBox1_Paint.
        PictureBox1.Refresh()

        imgx1 = (e.X * 100) / zoom
        imgy1 = (e.Y * 100) / zoom
        stsb04.Text = " マウス:" & imgx0 & ":" & imgy0 & "-" & imgx1 & ":" & imgy1


        g.DrawRectangle(pen, SX, SY, e.X - SX, e.Y - SY)
        pen.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' md is cleared first so later moves stop drawing. The final OrangeRed rectangle is drawn
    ''' outside the Paint handler, so the next repaint removes it. imgx1 and imgy1 keep the last
    ''' MouseMove position.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        PictureBox1.Cursor = Cursors.Arrow
        md = 0
        Dim g As System.Drawing.Graphics
        Dim pen As System.Drawing.Pen
        g = PictureBox1.CreateGraphics()
        pen = New System.Drawing.Pen(Color.OrangeRed, 1)

        PictureBox1.Refresh()

        g.DrawRectangle(pen, SX, SY, e.X - SX, e.Y - SY)
        pen.Dispose()
        g.Dispose()


    End Sub
    ''' <summary>
    ''' The procedure reads the definition file as file number 1. Each section reader keeps reading
    ''' that same file number until its closing tag, so this loop resumes after the section. Lines
    ''' starting with "#" are skipped. Content inside [GAMEN] and [MARK] is ignored line by line
    ''' because it matches no marker.
    ''' </summary>
    Public Function read_param_ver02(ByVal prm As String) As Int16
        Dim a As String

        On Error GoTo ERRORLABEL
        FileOpen(1, prm, OpenMode.Input)
        ' g_prm_type stays 0 unless a [FORM] section is found. display_koumoku then shows entry
        ' labels instead of [LABEL] labels.
        g_prm_type = 0 'Entry Section
        Do While Not EOF(1)
            a = LineInput(1)
            If Microsoft.VisualBasic.Left(a, 1) = "#" Then Continue Do
            ' A nonzero InStr position counts as True, so a marker matches anywhere on the line.
            If InStr(a, "[FORM]") Then
                g_prm_type = 1
                Call read_form_section()
            ElseIf InStr(a, "[GAMEN]") Then
                Continue Do
            ElseIf InStr(a, "[MARK]") Then
                Continue Do
            ElseIf InStr(a, "[ENTRY]") Then
                Call read_entry_section()
            ElseIf InStr(a, "[LABEL]") Then
                Call read_label_section()

            End If

        Loop
        FileClose(1)
        Exit Function
' Any error raised in this procedure lands here, not only a failure to open the file.
ERRORLABEL:
        FileClose(1)
        MsgBox("帳票定義パラメータファイル" & prm & " を開けませんでした。ファイルの存在を確認してください")

    End Function
    ''' <summary>
    ''' Each setting is read as the text after the first "=". For example, "form_no = 12" gives "
    ''' 12", Val gives 12, and the value is then formatted as "012". Keys are matched as substrings,
    ''' so a comment-free line containing a key name anywhere is treated as that setting.
    ''' </summary>
    Public Sub read_form_section()

        Dim a As String
        Dim s As String
        Dim b As Object

        On Error GoTo ERRORLABEL
        Do While Not EOF(1)
            a = LineInput(1)
            If Microsoft.VisualBasic.Left(a, 1) = "#" Then Continue Do
            If InStr(a, "[/FORM]") Then
                Exit Sub
            ElseIf InStr(a, "form_no") Then
                b = InStr(a, "=")
                s = Microsoft.VisualBasic.Right(a, Microsoft.VisualBasic.Len(a) - b)
                ' From this point, On Error Resume Next stays active for the rest of the
                ' procedure, so ERRORLABEL catches only errors raised before the first form_no
                ' line.
                On Error Resume Next
                form_no = Val(s)
                form_no = String.Format("{0:000}", form_no)
            End If
            If InStr(a, "no_of_screen") Then
                b = InStr(a, "=")
                nscreens = Val(Trim(Microsoft.VisualBasic.Right(a, Microsoft.VisualBasic.Len(a) - b)))
            End If
            If InStr(a, "no_of_items") Then
                b = InStr(a, "=")
                nitems = Val(Trim(Microsoft.VisualBasic.Right(a, Microsoft.VisualBasic.Len(a) - b)))

            End If

        Loop
        Exit Sub
ERRORLABEL:
        MsgBox("read_form_section エラー")

    End Sub

    ''' <summary>
    ''' Each line up to [/ENTRY] is one item record, with space-separated fields in this order: kno,
    ''' gno, kname, kr, kc, dr, dc, dx0, dy0, dx1, dy1, mw, mh, mode, mkeisen, ktype, selfile, min,
    ''' max. The first data line becomes item 1. maxkn and g_kn receive the item count.
    ''' </summary>
    Public Sub read_entry_section()
        Dim i As Object
        Dim pos0 As Int16
        Dim pos As Int16
        Dim ival As Int16

        Dim kns As Object

        kns = 1
        pos0 = 1
        Do While Not EOF(1)
            Dim a As String
            a = LineInput(1)
            If Microsoft.VisualBasic.Left(a, 1) = "#" Then Continue Do
            If InStr(a, "[/ENTRY]") Then
                maxkn = kns - 1
                g_kn = kns - 1
                Exit Sub
            End If
            i = 1
            a = LTrim(a)
            ' A space is appended so the last token also ends in a space. InStr then finds the
            ' token's end, Mid takes it, and LTrim drops the separator before the next token. For
            ' example, "3 1 Name" yields "3" with "1 Name " left.
            a = a & " "
            pos = InStr(a, " ")
            ival = Val(Mid(a, i, pos - i))
            kmitem(kns).kno = ival
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            ival = Val(Mid(a, i, pos - i))
            kmitem(kns).gno = ival
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).kname = Mid(a, i, pos - i)
            ' Once the line runs out, InStr returns 0 and Mid raises an error. Resume Next then
            ' skips that statement, so missing trailing fields keep whatever value they held
            ' before.
            On Error Resume Next

            a = LTrim(Mid(a, pos, Len(a)))

            i = 1
            pos = InStr(a, " ")
            kmitem(kns).kr = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).kc = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")

            If kmitem(kns).kr <> 0 Then
                ' Rows and columns become pixels as row * 26 + tyoffset and column * 7. With kr 2,
                ' kc 10 and tyoffset 0, the label sits at top 52, left 70. The label width allows
                ' 15 pixels per character.
                label1(kns).Top = kmitem(kns).kr * 26 + tyoffset
                label1(kns).Left = kmitem(kns).kc * 7
                label1(kns).Text = kmitem(kns).kname
                label1(kns).Width = Len(label1(kns).Text) * 15
            End If
            kmitem(kns).dr = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).dc = Val(Mid(a, i, pos - i))

            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).dx0 = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).dy0 = Val(Mid(a, i, pos - i))

            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).dx1 = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).dy1 = Val(Mid(a, i, pos - i))

            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")

            kmitem(kns).mw = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).mh = Val(Mid(a, i, pos - i))
            If kmitem(kns).dr <> 0 Then
                text1(kns).Top = kmitem(kns).dr * 26 + tyoffset
                text1(kns).Left = kmitem(kns).dc * 7
                text1(kns).Width = kmitem(kns).mw * 20
                ' The new name still ends in the three-digit index that text1_Click parses.
                text1(kns).Name = Me.Text & String.Format("{0:000}", kns)
                ' The combo box sits 10 pixels higher than the text box on the same row.
                combo1(kns).Top = kmitem(kns).dr * 26 + tyoffset - 10
                combo1(kns).Left = kmitem(kns).dc * 7
                combo1(kns).Width = 30
            End If

            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")

            kmitem(kns).mode = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).mkeisen = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).ktype = Mid(a, i, pos - i)
            ' Only items whose group number equals g_gno are made visible here. "T" selects the
            ' text box and "C" selects the combo box.
            If kmitem(kns).ktype = "T" Then
                If kmitem(kns).gno = g_gno Then
                    text1(kns).Visible = True
                    combo1(kns).Visible = False

                End If

            ElseIf kmitem(kns).ktype = "C" Then
                If kmitem(kns).gno = g_gno Then
                    text1(kns).Visible = False
                    combo1(kns).Visible = True

                End If
            End If
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).selfile = Mid(a, i, pos - i)
            ' A nonzero length counts as True, so any list-file name triggers loading the combo
            ' items.
            If Len(kmitem(kns).selfile) Then
                Call read_list_file(kns)
            End If
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).min = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            kmitem(kns).max = Val(Mid(a, i, pos - i))
            kns = kns + 1
        Loop
        ' This line is reached only when the file ends before [/ENTRY]. In that case g_kn is one
        ' more than the item count and maxkn is left unchanged.
        g_kn = kns
    End Sub

    ''' <summary>
    ''' Indexes 1 to 99 are cleared so a shorter [LABEL] section leaves no stale text or positions
    ''' behind. Index 0 is untouched.
    ''' </summary>
    Public Sub clear_prev_label()
        Dim i As Int16
        For i = 1 To 99
            label1(i).Text = ""
            lbitem(i).kno = 0
            lbitem(i).gno = 0
            lbitem(i).kname = ""
            lbitem(i).kr = 0
            lbitem(i).kc = 0

        Next i

    End Sub
    ''' <summary>
    ''' This uses the same token parsing as read_entry_section for five fields: kno, gno, kname, kr
    ''' and kc. It writes into the same label1 controls that entry items use, so for a shared index
    ''' the section read later wins.
    ''' </summary>
    Public Sub read_label_section()
        Dim i As Object
        Dim pos0 As Int16
        Dim pos As Int16
        Dim ival As Int16


        Dim kns As Object

        kns = 1
        pos0 = 1
        Call clear_prev_label()

        Do While Not EOF(1)

            Dim a As String
            a = LineInput(1)
            If Microsoft.VisualBasic.Left(a, 1) = "#" Then Continue Do
            If InStr(a, "[/LABEL]") Then
                g_nlabels = kns - 1
                Exit Sub
            End If
            i = 1
            a = LTrim(a)
            a = a & " "
            pos = InStr(a, " ")
            ival = Val(Mid(a, i, pos - i))
            lbitem(kns).kno = ival
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            ival = Val(Mid(a, i, pos - i))
            lbitem(kns).gno = ival
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            lbitem(kns).kname = Mid(a, i, pos - i)
            ' As in read_entry_section, missing trailing fields keep their previous values.
            On Error Resume Next

            a = LTrim(Mid(a, pos, Len(a)))

            i = 1
            pos = InStr(a, " ")
            lbitem(kns).kr = Val(Mid(a, i, pos - i))
            a = LTrim(Mid(a, pos, Len(a)))
            i = 1
            pos = InStr(a, " ")
            lbitem(kns).kc = Val(Mid(a, i, pos - i))
            If lbitem(kns).kr <> 0 Then

                label1(kns).Top = lbitem(kns).kr * 26 + tyoffset
                label1(kns).Left = lbitem(kns).kc * 7
                label1(kns).Text = lbitem(kns).kname
                label1(kns).Width = Len(label1(kns).Text) * 15
            End If
            kns = kns + 1
        Loop

    End Sub
    ''' <summary>
    ''' chk is always 0, so the Case Else branch always runs. The list is read as file number 2,
    ''' which leaves file 1 open at its position for read_entry_section. Errors go back to the
    ''' caller, where Resume Next is active.
    ''' </summary>
    Private Sub read_list_file(ByVal kno As Int16)
        Dim chk As Int32
        Dim a As String
        Dim selfile As String
        chk = 0
        Select Case chk
            Case 1
                Exit Sub
            Case Else
                selfile = kmitem(kno).selfile

                FileOpen(2, selfile, OpenMode.Input)
                combo1(kno).Items.Clear()
                Do While Not EOF(2)
                    a = LineInput(2)

                    combo1(kno).Items.Add(a)
                Loop
                FileClose(2)
        End Select
    End Sub

    ''' <summary>
    ''' All controls are hidden first, and then each item from 1 to nitems is shown by its type and
    ''' row. Entry labels appear only when no [FORM] section was read. [LABEL] labels appear only
    ''' when one was.
    ''' </summary>
    Public Sub display_koumoku()
        Dim i
        On Error GoTo ERRORLABEL
        For i = 0 To 99
            label1(i).Visible = False
        Next i

        For i = 0 To 99
            text1(i).Visible = False
            text1(1).Refresh()
        Next i
        For i = 0 To 99
            combo1(i).Visible = False
        Next i

        char_h = 15
        Dim cw, ch As Object
        If zoom = 100 Then
            cw = 40
            ch = 30
        ElseIf zoom = 50 Then
            cw = 20
            ch = 15

        End If

        For i = 1 To nitems
            If kmitem(i).kr <> 0 Then
                label1(i).Top = kmitem(i).kr * 26 + tyoffset
                If g_prm_type = 0 Then
                    label1(i).Visible = True
                End If


            End If
            If kmitem(i).dr <> 0 Then
                If kmitem(i).ktype = "T" Then
                    ' Text and combo boxes are set 10 pixels above their row here. Their width
                    ' uses Module1.char_w per character instead of the fixed 20 used while
                    ' parsing.
                    text1(i).Top = kmitem(i).dr * 26 + tyoffset - 10
                    text1(i).Width = kmitem(i).mw * Module1.char_w
                    text1(i).Visible = True
                ElseIf kmitem(i).ktype = "C" Then
                    combo1(i).Top = kmitem(i).dr * 26 + tyoffset - 10
                    combo1(i).Width = kmitem(i).mw * Module1.char_w + 10
                    combo1(i).Visible = True
                End If

            End If
        Next i
        For i = 1 To g_nlabels
            If lbitem(i).kr <> 0 And g_prm_type = 1 Then
                ' [LABEL] labels use a fixed -2 offset instead of tyoffset.
                label1(i).Top = lbitem(i).kr * 26 - 2
                label1(i).Left = lbitem(i).kc * 7
                label1(i).Visible = True

            End If
        Next i
        Exit Sub
ERRORLABEL:
        MsgBox(Err.Description)
    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub MenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    ''' <summary>
    ''' The zoom handlers each store the new zoom before re-rendering, so mouse mapping and
    ''' rectangles follow the same scale.
    ''' </summary>
    Private Sub size100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles size100.Click
        zoom = 100
        Call display_image(zoom)
    End Sub

    Private Sub size50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles size50.Click
        zoom = 50
        Call display_image(zoom)
    End Sub

    Private Sub size25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles size25.Click
        zoom = 25
        Call display_image(zoom)
    End Sub

    ''' <summary>
    ''' Pbmain holds the full-size image, and PictureBox1 gets a scaled copy. At 50 percent, a 2000
    ''' by 1000 image becomes 1000 by 500, with the Double results rounded to Int32. A result of 0
    ''' makes the Bitmap constructor throw. The old display image is disposed unless it is the
    ''' source image itself.
    ''' </summary>
    Public Sub display_image(ByVal zm As Integer)
        Dim pxi As Image = Pbmain.Image
        If pxi Is Nothing Then Exit Sub
        Dim chg_w As Int32
        Dim chg_h As Int32

        chg_w = pxi.Width * zm / 100
        chg_h = pxi.Height * zm / 100

        Dim bm2 As New Bitmap(chg_w, chg_h)
        Dim g As Graphics = Graphics.FromImage(bm2)
        g.DrawImage(pxi, New Rectangle(0, 0, chg_w, chg_h))
        g.Dispose()

        Dim old As Image = PictureBox1.Image
        PictureBox1.Image = bm2
        If old IsNot pxi Then old.Dispose()

        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Only the first line of the result file is used. Values are fixed-width, starting at column
    ''' 3, in item order, and each item takes mw characters. For example, widths 4 and 6 take
    ''' columns 3 to 6 and 7 to 12. Items with mode 64 or above take no characters.
    ''' </summary>
    Public Sub read_mk3text(ByVal txtfile As String)
        Dim a As Object
        Dim chs As String
        Dim plst As Int16
        Dim bufx As String
        plst = 3
        FileOpen(1, txtfile, OpenMode.Input) ' Open file for input.
        If Not EOF(1) Then chs = LineInput(1) ' Read line into variable.
        FileClose(1)

        For a = 1 To nitems
            If kmitem(a).mode < 64 Then

                If kmitem(a).ktype = "T" Then
                    bufx = Mid(chs, plst, kmitem(a).mw)
                    text1(a).Text = bufx
                ElseIf kmitem(a).ktype = "C" Then
                    bufx = Mid(chs, plst, kmitem(a).mw)
                    combo1(a).Text = bufx

                End If
                ' The position advances even for items whose type is neither "T" nor "C", so their
                ' characters are skipped.
                plst = plst + kmitem(a).mw
                Continue For

            End If

        Next a
    End Sub


    Private Sub mnuAppFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAppFinish.Click
        End
    End Sub

    Private Sub mnuOpenImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenImage.Click
        Form2.Show()

        Form2.Focus()
    End Sub

    ''' <summary>
    ''' Each step writes a file that the next step reads: bmpfile, then grpfile, then cimfile, then
    ''' the recognition text. The results are filled into the controls only when recmain returns 0.
    ''' </summary>
    Private Sub mnuDoOcrAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoOcrAll.Click
        Dim reti As Int32
        If prm_read_done = 0 Then

            MsgBox("OCR対象帳票が選択されていないか、定義ファイルの読み込みができていないのでOCR実行できません")
            Exit Sub
        End If

        reti = bmp2grp(bmpfile, grpfile)
        reti = ocornercut(grpfile, cimfile, 0, 0, form_no, 0, 0, bxy(0))

        reti = recmain(10066329, cimfile, form_no, 1, 0)
        If reti = 0 Then
            read_mk3text(txtfile)
        End If

    End Sub

    Private Sub mnuSaveEntryText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveEntryText.Click
        On Error GoTo ERRORLABEL
        Dim ii As Int32
        Dim cnts As Int32
        cnts = 0
        ' Only text boxes are counted, so a form whose values are all in combo boxes is refused.
        For ii = 0 To nitems
            If text1(ii).Text.Length > 0 Then
                cnts = cnts + 1
            End If
        Next ii

        If cnts = 0 Then
            MsgBox("認識結果のテキストが入力されていません。入力してから保存をやりなおしてください")
            Exit Sub
        End If
        Dim mode As Int16
        Dim nx As Object
        Dim ny As Object
        Dim id As Int32
        Dim dx0 As Object
        Dim dy0 As Object
        Dim dx1 As Object
        Dim dy1 As Object
        Dim i As Int32

        ' Two files are written. csvtxt gets a "1," header, the form number and one
        ' comma-terminated value per item. tmp.fxt gets the form number and values that end with a
        ' comma only when mkeisen is 0.
        FileOpen(2, "tmp.fxt", OpenMode.Output)
        FileOpen(1, csvtxt, OpenMode.Output)
        PrintLine(1, "1,")
        ' Str puts a leading space before non-negative numbers, and Trim removes it.
        PrintLine(1, Trim(Str(form_no)) & ",")
        PrintLine(2, Trim(Str(form_no)))

        For i = 1 To nitems
            mode = kmitem(i).mode
            ' And binds tighter than Or, so this reads as modes 1 to 11, or 50, 54 or 56. Any mode
            ' not listed here or as 64 writes nothing.
            If mode >= 1 And mode <= 11 Or mode = 50 Or mode = 54 Or mode = 56 Then
                dx0 = kmitem(i).dx0
                dy0 = kmitem(i).dy0
                dx1 = kmitem(i).dx1
                dy1 = kmitem(i).dy1
                nx = kmitem(i).mw
                ny = 1
                id = i
                If kmitem(i).ktype = "T" Then
                    PrintLine(1, text1(i).Text & ",")
                    If kmitem(i).mkeisen = 0 Then
                        PrintLine(2, text1(i).Text & ",")
                    Else
                        PrintLine(2, text1(i).Text)
                    End If
                ElseIf kmitem(i).ktype = "C" Then
                    PrintLine(1, combo1(i).Text & ",")
                    If kmitem(i).mkeisen = 0 Then
                        PrintLine(2, combo1(i).Text & ",")
                    Else
                        PrintLine(2, combo1(i).Text)
                    End If

                End If
            ElseIf mode = 64 Then
                ' Mode 64 items always get a line in the CSV file, but they get a line in tmp.fxt
                ' only when they have a display row.
                PrintLine(1, text1(i).Text & ",")
                If kmitem(i).dr <> 0 Then
                    If kmitem(i).mkeisen = 0 Then
                        PrintLine(2, text1(i).Text & ",")
                    Else
                        PrintLine(2, text1(i).Text)
                    End If

                End If
            End If

        Next i

        PrintLine(1, "")

        FileClose(1)

        FileClose(2)

        save_alldone = 1
        Exit Sub
ERRORLABEL:
        FileClose(1, 2)
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' The procedure draws red rectangles for items 1 to g_kn that have a number and a positive
    ''' display row. It scales image coordinates by zoom / 100, so at zoom 50 an x of 400 is drawn
    ''' at 200. It uses the Paint handler's Graphics when one is given and otherwise creates and
    ''' disposes its own.
    ''' </summary>
    Private Sub draw_entry_rect(Optional ByVal pg As Graphics = Nothing)
        Dim i
        Dim x0, y0, x1, y1 As Int32
        Dim w, h As Int32
        Dim g As System.Drawing.Graphics = If(pg, PictureBox1.CreateGraphics())
        Dim pen As System.Drawing.Pen = New System.Drawing.Pen(Color.Red, 1)

        On Error GoTo ERRORLABEL
        ' Clearing draw_entry here and in the error path stops PictureBox1_Paint from repeating
        ' the message on every repaint.
        If g_kn = 0 Then
            draw_entry = 0
            pen.Dispose()
            If pg Is Nothing Then g.Dispose()
            MsgBox("項目数が設定されていません。パラメータファイルを確認してください")
            Exit Sub
        End If
        For i = 1 To g_kn
            If kmitem(i).kno <> 0 And kmitem(i).dr > 0 Then
                ' bxy(1) is shared state, and it is filled from bpos(1) when zero and overridden
                ' by any positive g_offsetx or g_offsety, on each call.
                If bxy(1).x0 = 0 Then
                    bxy(1).x0 = bpos(1).x0
                End If
                If bxy(1).y0 = 0 Then
                    bxy(1).y0 = bpos(1).y0
                End If

                If g_offsetx > 0 Then
                    bxy(1).x0 = g_offsetx
                End If
                If g_offsety > 0 Then
                    bxy(1).y0 = g_offsety
                End If

                x0 = (bxy(1).x0 + g_exp * (kmitem(i).dx0 - bpos(1).x0)) * 100 / 100 / 100 * zoom
                y0 = (bxy(1).y0 + g_eyp * (kmitem(i).dy0 - bpos(1).y0)) * 100 / 100 / 100 * zoom
                x1 = (bxy(1).x0 + g_exp * (kmitem(i).dx1 - bpos(1).x0)) * 100 / 100 / 100 * zoom
                y1 = (bxy(1).y0 + g_eyp * (kmitem(i).dy1 - bpos(1).y0)) * 100 / 100 / 100 * zoom
                x0 = kmitem(i).dx0 / 100 * zoom
                y0 = kmitem(i).dy0 / 100 * zoom
                x1 = kmitem(i).dx1 / 100 * zoom
                y1 = kmitem(i).dy1 / 100 * zoom
                w = x1 - x0 + 1
                h = y1 - y0 + 1


                ' Rectangles with any coordinate at 0 or below are skipped, for example an item
                ' starting at image x 0.
                If x0 > 0 And x1 > 0 And y0 > 0 And y1 > 0 Then
                    w = x1 - x0 + 1
                    h = y1 - y0 + 1
                    g.DrawRectangle(pen, x0, y0, w, h)
                End If

            End If

        Next i
        Dim bm2 As New Bitmap(PictureBox1.Image.Width, PictureBox1.Image.Height)

        bm2.Dispose()
        pen.Dispose()
        If pg Is Nothing Then g.Dispose()
        Exit Sub
ERRORLABEL:
        draw_entry = 0
        pen.Dispose()
        If pg Is Nothing Then g.Dispose()
        MsgBox(Err.Description)
    End Sub

    Private Sub mnuRectDis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRectDis.Click
        ' Setting the flag before drawing makes later repaints redraw the rectangles through
        ' PictureBox1_Paint.
        draw_entry = 1
        Call draw_entry_rect()
    End Sub

    ''' <summary>
    ''' Drawing with e.Graphics inside Paint keeps the item rectangles through repaints, unlike the
    ''' mouse selection rectangle.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If draw_entry = 1 Then
            draw_entry_rect(e.Graphics)
        End If

    End Sub

    Private Sub mnuRecDisNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecDisNo.Click
        draw_entry = 0
        PictureBox1.Refresh()
    End Sub
    ''' <summary>
    ''' Zoom is forced to 100 while both images are turned. Rotate180FlipX followed by
    ''' RotateNoneFlipX cancels the two flips and leaves a 180-degree turn. Saving Pbmain over
    ''' bmpfile makes the next OCR run use the turned image. The display is then rebuilt from it at
    ''' the restored zoom.
    ''' </summary>
    Private Sub mnuRotate180_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRotate180.Click
        If PictureBox1.Image Is Nothing Then


            MsgBox("帳票イメージが選択されていません")
            Exit Sub
        End If
        Dim zbf As Object
        zbf = zoom
        zoom = 100
        display_image(zoom)
        PictureBox1.Image.RotateFlip(RotateFlipType.Rotate180FlipX)
        PictureBox1.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Pbmain.Image.RotateFlip(RotateFlipType.Rotate180FlipX)
        Pbmain.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Pbmain.Image.Save(bmpfile, Drawing.Imaging.ImageFormat.Bmp)

        zoom = zbf

        display_image(zoom)
        PictureBox1.Refresh()
    End Sub
End Class
