' Lets the user pick a drive, folder and image file, then loads that image and a numbered
' parameter file into Form1. Drive and folder choices flow down into the file list. Picking a file
' clears Form1's item fields, builds related file names from the image path, shows a BMP image,
' reads "ocrNNN.prm" for the typed number and hides this form.
Option Strict Off

Public Class Form2
    Dim fname As String

    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive1.SelectedIndexChanged
        ' Setting Dir1.Path raises Dir1.Change, which refreshes File1, so a drive choice flows
        ' through to the file list.
        Dir1.Path = Drive1.Drive
    End Sub

    Private Sub Dir1_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.Change
        File1.Path = Dir1.Path
    End Sub

    Private Sub Dir1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.SelectedIndexChanged

    End Sub

    Private Sub File1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles File1.SelectedIndexChanged
        ' Any error before the Resume Next below jumps to L0, and the handler ends without a
        ' message.
        On Error GoTo L0

        If TxtFormNo.Text = "" Then
            MsgBox("帳票種別番号を指定してください")
            Exit Sub
        End If

        Dim i As Short
        ' Slots 0 to 99 are cleared, so Form1's text1 and label1 arrays and kmitem need at least
        ' 100 entries.
        For i = 0 To 99
            Form1.text1(i).Text = ""
            Form1.text1(i).Visible = False
            Form1.label1(i).Text = ""
            kmitem(i).kname = ""
            kmitem(i).mh = 0
            kmitem(i).kc = 0
            kmitem(i).kr = 0
            kmitem(i).dr = 0
            kmitem(i).dc = 0
            kmitem(i).dx0 = 0
            kmitem(i).dy0 = 0
            kmitem(i).dx1 = 0
            kmitem(i).dy1 = 0
        Next i


        prm_read_done = 0
        rotate_180cnt = 0
        draw_entry = 0
        fname = IO.Path.Combine(File1.Path, File1.FileName)

        'イメージタイプを選択
        img_type = 1

        Select Case img_type
            Case 1
                imgfile = fname
                ' Drops the last three characters and adds a new suffix. For example,
                ' "C:\a\scan.bmp" becomes "C:\a\scan." and then "C:\a\scan.txtc".
                csvtxt = fname.Substring(0, fname.Length - 3) + "txtc"
                txtfile = fname.Substring(0, fname.Length - 3) + "txt"
                bmpfile = fname.Substring(0, fname.Length - 3) + "bmp"
                grpfile = fname.Substring(0, fname.Length - 3) + "grp"
                cimfile = fname.Substring(0, fname.Length - 3) + "cim"

        End Select
        If taiken = 1 Then
            MsgBox("OCRコーナー  イメージファイルを読み込みます")
        End If

        'イメージをピクチャーボックスに読み込み
        On Error Resume Next
        Dim wk
        ' Under Resume Next, a failed conversion or image load is skipped and the rest still runs.
        ' The extension is matched anywhere in the upper-cased path.
        If InStr(UCase(fname), ".BMP") <> 0 Then
            wk = bmp2grp(fname, grpfile)
            imgfile = fname
            Form1.Pbtmp.Image = Image.FromFile(imgfile)
            Form1.PictureBox1.Image = Form1.Pbtmp.Image
            Form1.Pbmain.Image = Form1.Pbtmp.Image
            Form1.Pbtmp.Image = Nothing
            Form1.display_image(zoom)
        ElseIf InStr(UCase(fname), ".TIF") <> 0 Then
            ' For TIF input, the .bmp file with the same base name is used and converted, and no
            ' image is shown here.
            imgfile = bmpfile
            wk = bmp2grp(bmpfile, grpfile)
        End If

        Dim fno
        fno = Val(TxtFormNo.Text)
        ' Val turns non-numeric text into 0, which passes this check.
        If fno < 0 Or fno > 99 Then
            MsgBox("帳票種別番号は１から９９の範囲で指定してください")
            Exit Sub
        End If
        Form1.stsb01.Text = "帳票ID:" & fno
        Form1.stsb02.Text = "イメージファイル:" & File1.FileName

        image_load_done = 1
        If taiken = 0 Then
            If g_seihin = 2 Then
                Form1.Text = File1.FileName + "手書きOCR機能付 イメージデータ入力システム  ＯＣＲコ－ナーLite  V5.0 2000-2010 All Rights Reserved galdefen"
            ElseIf g_seihin = 3 Then
                Form1.Text = File1.FileName + "手書きOCR機能付 イメージデータ入力システム  ＯＣＲコ－ナーPro  V5.0  1998-2010 All Rights Reserved galdefen"
            End If

        ElseIf taiken = 1 Then
            Form1.Text = File1.FileName + "手書きOCR機能付 イメージデータ入力システム  ＯＣＲコ－ナ－Lite 体験版  5.0　1998-2010 All Rights Reserved galdefen"

        ElseIf taiken = 2 Then
            Form1.Text = File1.FileName + "手書きOCR機能付 イメージデータ入力システム  ＯＣＲコ－ナ－Lite "
        End If

        If fno >= 0 And fno < 100 Then
            ' For example, fno 7 gives "ocr007.prm".
            prmfile = "ocr" + String.Format("{0:000}", fno) + ".prm"
            wk = Form1.read_param_ver02(prmfile)
            prm_read_done = 1
            Form1.display_koumoku()
            form_no = fno
        End If
        prm_read_done = 1

        ' The form is hidden rather than closed, so its instance and selections remain.
        Me.Visible = False

        Exit Sub
L0:
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub
End Class
