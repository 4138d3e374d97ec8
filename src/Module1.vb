' Declares entry points in native DLLs for image format conversion, mark and corner cutting, OCR
' and recognition, and defines the field, screen and mark records and the public globals that the
' forms read and write. It also holds text helpers. read_table_def reads a space-separated
' definition file between [ENTRY] and [/ENTRY] into kmitem and subitem, tokenizing each line with
' string_split_space. read_mk3text slices one fixed-width text line into Form1 controls using the
' widths stored in kmitem. Both splitters write into the shared sp_str array, so a caller must
' read the tokens it needs before the next split overwrites them. Several routines open file
' number 1, so none of them may run while another has that number open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility

Module Module1
    ''' <summary>
    ''' Declare without Ansi or Unicode marshals String arguments as ANSI, so these native functions
    ''' receive single-byte character buffers.
    ''' </summary>
    Declare Function mh_bmp Lib "mh_bmp" (ByVal mh As String, ByVal bmp As String, ByVal fine As Short, ByVal size As Short) As Integer
    Declare Function bmp_mh Lib "mh_bmp" (ByVal bmp As String, ByVal mh As String, ByVal fine As Short, ByVal size As Short) As Integer
    Declare Function ocrany Lib "ocrany.dll" (ByVal hbmDC As Integer, ByVal id As Short, ByVal nx As Short, ByVal ny As Short, _
                           ByVal x0 As Short, ByVal y0 As Short, ByVal x1 As Short, ByVal y1 As Short, ByVal recmode As Short, ByVal debug_mode As Short, _
                           ByVal refname As String, ByVal ocrtxt As String) As Integer
    ''' <summary>
    ''' imHDC is passed ByRef, so the native function can write a value back into the caller's
    ''' variable.
    ''' </summary>
    Declare Function ocrany_learn Lib "ocrany.dll" (ByVal hbmDC As Short, ByRef imHDC As Integer, ByVal id As Short, ByVal nx As Short, ByVal ny As Short, _
                           ByVal x0 As Short, ByVal y0 As Short, ByVal x1 As Short, ByVal y1 As Short, ByVal recmode As Short, ByVal debug_mode As Short, _
                           ByVal refname As String, ByVal ocrtxt As String) As Integer
    Declare Function ocr_getbmpbuf Lib "ocrany.dll" (ByVal hbmH As Integer, ByVal bmpsize As Integer) As Integer
    Public rotate_180cnt As Integer = 0
    Public draw_entry As Integer = 0

    ''' <summary>
    ''' read_table_def fills only kname, mode and mw here, and read_mk3text reads mode, ktype and
    ''' mw, treating a mode below 64 as a field that takes characters from the text line.
    ''' </summary>
    Public Structure KITEM
        Dim kno As Short
        Dim gno As Short
        Dim kname As String
        Dim kr As Short
        Dim kc As Short
        Dim dr As Short
        Dim dc As Short
        Dim dx0 As Short
        Dim dy0 As Short
        Dim dx1 As Short
        Dim dy1 As Short
        Dim mw As Short
        Dim mh As Short
        Dim mkeisen As Short
        Dim mode As Short
        Dim ktype As String
        Dim selfile As String
        Dim min As Short
        Dim max As Short
    End Structure
    ''' <summary>
    ''' Same field layout as KITEM but a separate type, so values of one cannot be assigned to the
    ''' other without copying field by field.
    ''' </summary>
    Public Structure LBLITEM
        Dim kno As Short
        Dim gno As Short
        Dim kname As String
        Dim kr As Short
        Dim kc As Short
        Dim dr As Short
        Dim dc As Short
        Dim dx0 As Short
        Dim dy0 As Short
        Dim dx1 As Short
        Dim dy1 As Short
        Dim mw As Short
        Dim mh As Short
        Dim mkeisen As Short
        Dim mode As Short
        Dim ktype As String
        Dim selfile As String
        Dim min As Short
        Dim max As Short
    End Structure
    ''' <summary>
    ''' veri_r and apr have identical fields but are distinct types and are not interchangeable.
    ''' </summary>
    Public Structure veri_r
        Dim left As Short
        Dim top As Short
        Dim right As Short
        Dim bottom As Short
        Dim zokusei As Short
        Dim nx As Short
        Dim ny As Short
        Dim min As Single
        Dim max As Single
        Dim ref_data As String
        Dim ref_name As String
    End Structure
    Public Structure apr
        Dim left As Short
        Dim top As Short
        Dim right As Short
        Dim bottom As Short
        Dim zokusei As Short
        Dim nx As Short
        Dim ny As Short
        Dim min As Single
        Dim max As Single
        Dim ref_data As String
        Dim ref_name As String
    End Structure

    ''' <summary>
    ''' Passed ByRef to mark3cut, ocornercut and get_mk3, so the native code can fill in the
    ''' rectangle corners.
    ''' </summary>
    Public Structure BASEMARK
        Dim x0 As Short
        Dim y0 As Short
        Dim x1 As Short
        Dim y1 As Short
    End Structure
    Public Structure DBKOUMOKU
        Dim name As String
        Dim next_Renamed As Short
        Dim tname As String
        Dim width As Short
        Dim Index As Short
        Dim nchks As Short
        Dim total As Short
        Dim tmarks As Short
    End Structure
    Public Structure GAMEN
        Dim gno As Short
        Dim dx0 As Short
        Dim dy0 As Short
        Dim dx1 As Short
        Dim dy1 As Short
        Dim zoom As Short
        Dim kfirst As Short
        Dim klast As Short
        Dim ifirst As Short
    End Structure
    Public Structure POINT
        Dim x As Short
        Dim y As Short
    End Structure
    Declare Function mh2grp Lib "mh2grp.dll" (ByVal mhfile As String, ByVal bmpfile As String, ByVal fine As Short, ByVal size As Short) As Integer
    Declare Function bfx_to_grp Lib "bfx2img.dll" (ByVal mhfile As String, ByVal pno As Short, ByVal bmpfile As String, ByVal fine As Short, ByVal size As Short) As Integer
    Declare Function bfx_to_bmp Lib "bfx2img.dll" (ByVal mhfile As String, ByVal pno As Short, ByVal bmpfile As String, ByVal fine As Short, ByVal size As Short) As Integer

    Declare Function scan_to_grp Lib "tifg4.dll" (ByVal tif As String, ByVal grp As String, ByVal fine As Short) As Integer
    Declare Function scan_to_bmp Lib "tifg4.dll" (ByVal tif As String, ByVal bmp As String, ByVal fine As Short) As Integer


    Declare Function grp2bmp Lib "grp2bmp.dll" (ByVal grpfile As String, ByVal bmpfile As String) As Short
    Declare Function bmp2grp Lib "grp2bmp.dll" (ByVal bmpfile As String, ByVal grpfile As String) As Short
    Declare Function bmp_extract Lib "grp2bmp3.dll" (ByVal bmpfile As String, ByVal bmpname2 As String, ByVal sx0 As Short, ByVal sy0 As Short, ByVal sx1 As Short, _
                                ByVal sy1 As Short) As Short
    Declare Function bmp_read Lib "grp2bmp3.dll" (ByVal bmpfile As String, ByVal hDC As Short, ByVal p2 As Short) As Short
    Declare Function bmpheadersmart Lib "grp2bmp.dll" (ByVal bmpfile As String, ByVal bmpfilesmart As String) As Short
    Declare Function mark3cut Lib "ocr3cut.dll" (ByVal infile As String, ByVal oputfile As String, ByVal fine As Short, ByVal size As Short, _
                             ByRef form_no As Short, ByVal form_type As Short, ByVal debug_dis As Short, ByRef bxy As BASEMARK) As Integer
    Declare Function ocornercut Lib "ocr3cut.dll" (ByVal infile As String, ByVal oputfile As String, ByVal fine As Short, ByVal size As Short, _
                            ByRef form_no As Short, ByVal form_type As Short, ByVal debug_dis As Short, ByRef bxy As BASEMARK) As Integer
    Declare Function get_mk3 Lib "ocr3cut.dll" (ByVal infile As String, ByVal oputfile As String, ByVal fine As Short, ByVal size As Short, _
                            ByRef form_no As Short, ByVal form_type As Short, ByVal debug_dis As Short, ByRef bxy As BASEMARK) As Integer
    Declare Function ocr5_part_rec Lib "ocr3cut.dll" (ByVal grpfile As String, ByVal id As Short, ByVal nx As Short, ByVal ny As Short, ByVal x0 As Short, ByVal y0 As Short, ByVal x1 As Short, ByVal y1 As Short, _
                                  ByVal recmode As Short, ByVal debug_mode As Short, ByVal refname As String, ByVal ocrtxt As String) As Integer
    Declare Function ocr5_part_rec_learn Lib "ocr3cut.dll" (ByVal grpfile As String, ByRef imHDC As Integer, ByVal id As Short, ByVal nx As Short, ByVal ny As Short, ByVal x0 As Short, ByVal y0 As Short, ByVal x1 As Short, ByVal y1 As Short, _
                                  ByVal recmode As Short, ByVal debug_mode As Short, ByVal refname As String, ByVal ocrtxt As String) As Integer
    ''' <summary>
    ''' Same shape as ocr5_part_rec_learn, but the ByRef handle is an IntPtr, which matches the
    ''' element type of imgHDC.
    ''' </summary>
    Declare Function ocr5_part_rec_learnNet Lib "ocr3cut.dll" (ByVal grpfile As String, ByRef imHDC As IntPtr, ByVal id As Short, ByVal nx As Short, ByVal ny As Short, ByVal x0 As Short, ByVal y0 As Short, ByVal x1 As Short, ByVal y1 As Short, _
                                  ByVal recmode As Short, ByVal debug_mode As Short, ByVal refname As String, ByVal ocrtxt As String) As Integer

    Public tyoffset As Short = 5
    ''' <summary>
    ''' IntPtr array with nine slots, indices 0 to 8.
    ''' </summary>
    Public imgHDC(8) As IntPtr
    Public dicd(256) As Byte
    Declare Function txtcon Lib "fmutil.dll" (ByVal txtfile As String) As Short
    Declare Function recmain Lib "fmrecw.dll" (ByVal hwnd As Integer, ByVal cimname As String, ByVal formno As Short, ByVal page As Short, ByVal debug_mode As Short) As Short
    ''' <summary>
    ''' Unlike recmain, this entry takes no window handle and uses Integer rather than Short for its
    ''' numeric arguments.
    ''' </summary>
    Declare Function recmainNet Lib "fmrecw.dll" (ByVal cimname As String, ByVal formno As Integer, ByVal page As Integer, ByVal debug_mode As Integer) As Integer
    Declare Function learn_img_dis Lib "ocr3cut.dll" (ByVal cimfile As String, ByRef imHDC As IntPtr, ByVal picno As Integer) As Integer


    Public char_w As Integer = 12
    Public char_h As Short = 15
    Public g_learn_done As Integer = 0
    Public g_txtindex As Integer
    Public g_ready_ocr As Integer
    Public htk As New Hashtable
    ''' <summary>
    ''' VB array bounds are inclusive, so igamen holds 21 entries and kmitem, subitem and lbitem
    ''' hold 101 each.
    ''' </summary>
    Public igamen(20) As GAMEN
    Public kmitem(100) As KITEM
    Public subitem(100) As KITEM
    Public lbitem(100) As LBLITEM
    Public bmpa As Bitmap
    Public bmpb As Bitmap
    Public bpos(4) As BASEMARK
    Public bxy(4) As BASEMARK
    Public g_offsetx As Short
    Public g_offsety As Short
    Public g_prm_type As Short
    Public g_maxkn As Short
    ''' <summary>
    ''' Declared As Object, so with Option Strict Off any use of it is late-bound and checked only
    ''' at run time.
    ''' </summary>
    Public img_type As Object
    Public doc_size As Short
    Public g_form_layout As Short
    Public g_form_type As Short
    Public g_do_all_flag As Short
    Public npages As Short
    Public page_no As Short
    Public mk3style As Short
    Public save_alldone As Short
    Public taiken As Short
    Public ocrlite As Short
    Public zoom As Short
    Public form_no As Integer
    Public form_type As Short
    Public form_no_old As Short
    Public nitems As Short
    Public nscreens As Short
    Public id As Short
    Public g_kn As Short
    Public kinmax As Short
    Public nx As Object
    Public ny As Short
    Public prmfile As String
    Public not_disrect As Short
    Public prm_read_done As Short
    Public form2_dis As Short
    Public image_load_done As Short
    Public gncnt As Short
    Public txtcnt As Short
    Public cmbcnt As Short
    Public g_gno As Short
    Public debug_dis As Short
    Public recmode As Short
    Public itmno As Short
    Public rec_alldone As Short
    ''' <summary>
    ''' In VB.NET a shared As clause applies to every name in the list, so all four of these are
    ''' String.
    ''' </summary>
    Public imgfile, bmpfile, grpfile, cimfile As String
    Public txtfile As String
    Public csvtxt As String
    Public tiffile, mhfile, smifile As String
    Public dicname, outdb As String
    Public mstname, subtname, queryname As String
    Public indb, dbtbl_main, dbtbl_sub1, dbtbl_sub2 As String
    Public g_seihin As Short
    Public g_new_save As Short
    Public g_nlabels As Short
    Public g_do_all As Short
    ''' <summary>
    ''' Each name has its own As clause: g_xoff and g_exp are Object, while g_yoff is Short.
    ''' </summary>
    Public g_xoff As Object, g_yoff As Short, g_exp As Object
    Public g_eyp As Double
    Public g_form_no As Short
    Public ps As POINT
    Public g_height As Object
    Public ktypename(65) As String
    Public kanahenkan(2, 200) As Object
    Public defname As String
    Public nks As Object
    Public subnks As Short
    ''' <summary>
    ''' Shared token buffer for string_split and string_split_space; string_split fills at most
    ''' indices 0 to 15, and string_split_space at most 0 to 30.
    ''' </summary>
    Public sp_str(200) As String
    Public koumoku(200) As DBKOUMOKU

    ''' <summary>
    ''' Skips lines beginning with "#". After a line containing [ENTRY], each later line is split on
    ''' spaces: a nonzero token 3 adds a kmitem row, while a token 3 of "0" adds a subitem row when
    ''' token 4 is "1" and also raises nsubrec to the highest token 4 seen. At [/ENTRY] it shows the
    ''' counts and returns. tblname is used only in the start message.
    ''' </summary>
    Public Sub read_table_def(ByRef defname As String, ByRef tblname As String)
        Dim buf As String
        Dim defstart As Short
        Dim i As Object
        Dim nsubrec As Object
        ' nks is a module-level Object, so resetting it here discards counts from any earlier
        ' call, and the arithmetic on it is late-bound.
        nks = 0
        subnks = 0
        nsubrec = 0
        MsgBox("Create+" + tblname + "  Start")
        FileOpen(1, defname, OpenMode.Input)
        Do Until EOF(1)
            buf = LineInput(1)
            ' Comment lines are skipped before the marker tests, so a commented-out [ENTRY] or
            ' [/ENTRY] has no effect.
            If VB.Left(buf, 1) = "#" Then
                GoTo SKIP1
            End If

            ' With Option Strict Off, True converts to -1, whose bits are all set, so the bitwise
            ' And with InStr's position is nonzero exactly when the marker is found.
            If defstart = 1 And InStr(buf, "[/ENTRY]") Then

                MsgBox("定義項目数=" + Str(nks) + "  サブテーブル項目数=" + Str(subnks) + " サブレコード数=" + Str(nsubrec))
                FileClose(1)
                Exit Sub
            End If
            If defstart = 1 Then
                ' Tokens 2, 3, 4, 11 and 13 are used below, so an entry line needs at least 14
                ' fields; any index past this line's token count keeps whatever an earlier split
                ' left there.
                Call string_split_space(buf)
                ' For example, with fields "x NAME 1 0" the value "1" in sp_str(3) is not "0", so
                ' NAME becomes the next kmitem entry.
                If sp_str(3) <> "0" Then
                    kmitem(nks).kname = sp_str(2)
                    kmitem(nks).mode = CShort(sp_str(13))
                    kmitem(nks).mw = CShort(sp_str(11))
                    nks = nks + 1
                Else
                    If sp_str(4) = "1" Then
                        subitem(subnks).kname = sp_str(2)
                        subitem(subnks).mode = CShort(sp_str(13))
                        subitem(subnks).mw = CShort(sp_str(11))
                        subnks = subnks + 1
                    End If

                    ' Val reads the leading number, so "3" gives 3 and a non-numeric token gives
                    ' 0, which never raises nsubrec.
                    i = Val(sp_str(4))
                    If i > nsubrec Then nsubrec = i

                End If

            End If
            ' The marker test comes after the entry parsing, so the [ENTRY] line itself is never
            ' parsed as an entry.
            If InStr(buf, "[ENTRY]") Then
                defstart = 1
            End If
SKIP1:
        Loop
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Opening for Input raises an error for a missing or unopenable file, and the handler turns
    ''' that into False. Because it uses file number 1, it also returns False if number 1 is already
    ''' open.
    ''' </summary>
    Public Function fileexists(ByRef tfile As String) As Boolean
        On Error GoTo fexistserror
        FileOpen(1, tfile, OpenMode.Input)
        FileClose(1)
        fileexists = True
        Exit Function
fexistserror:
        fileexists = False
        Exit Function
    End Function

    Public Sub enable_image_menyu()

    End Sub

    ''' <summary>
    ''' Maps a single digit character to the two hex digits of its ASCII code, so "7" gives "37";
    ''' any other input, including longer strings, gives "00".
    ''' </summary>
    Public Function get_code(ByVal incode As String) As String
        get_code = "00"
        If incode = "0" Then get_code = "30"
        If incode = "1" Then get_code = "31"
        If incode = "2" Then get_code = "32"
        If incode = "3" Then get_code = "33"
        If incode = "4" Then get_code = "34"
        If incode = "5" Then get_code = "35"
        If incode = "6" Then get_code = "36"
        If incode = "7" Then get_code = "37"
        If incode = "8" Then get_code = "38"
        If incode = "9" Then get_code = "39"
    End Function
    Public Function abc_to_kana(ByVal incode As Short) As Short
        Dim i As Object
        Dim imax As Short
        For i = 0 To imax
        Next i
    End Function
    ''' <summary>
    ''' ImmSetOpenStatus treats any nonzero value as open, so -1 opens the IME. Each ImmGetContext
    ''' is paired with ImmReleaseContext on the same window.
    ''' </summary>
    Private Sub IME_ON(ByVal srcHwnd As Integer)
        Dim hIMC As Integer
        Dim retCode As Object
        hIMC = winapi.ImmGetContext(srcHwnd)
        retCode = winapi.ImmSetOpenStatus(hIMC, -1)
        retCode = winapi.ImmReleaseContext(srcHwnd, hIMC)
    End Sub
    ''' <summary>
    ''' Same sequence as IME_ON, but a status of 0 closes the IME.
    ''' </summary>
    Private Sub IME_OFF(ByVal srcHwnd As Integer)
        Dim hIMC As Integer
        Dim retCode As Object
        hIMC = winapi.ImmGetContext(srcHwnd)
        retCode = winapi.ImmSetOpenStatus(hIMC, 0)
        retCode = winapi.ImmReleaseContext(srcHwnd, hIMC)
    End Sub
    ''' <summary>
    ''' Only the first line of the file is read. Fields 1 to nitems are taken in order starting at
    ''' character 3, so the first two characters are skipped. With widths 4 and 2, field 1 gets
    ''' characters 3 to 6 and field 2 gets 7 to 8.
    ''' </summary>
    Public Sub read_mk3text(ByVal txtfile As String)
        Dim i As Object
        Dim inbuf, ans As String
        Dim sp As Short = 3
        FileOpen(1, txtfile, OpenMode.Input)
        If Not EOF(1) Then inbuf = LineInput(1)
        FileClose(1)
        For i = 1 To nitems
            If kmitem(i).mode < 64 Then
                If kmitem(i).ktype = "T" Then
                    ans = Mid(inbuf, sp, kmitem(i).mw)
                    Form1.text1(i).Text = ans
                ElseIf kmitem(i).ktype = "C" Then
                    ans = Mid(inbuf, sp, kmitem(i).mw)
                    Form1.combo1(i).Text = ans
                End If
                ' The width is consumed for every field with mode below 64, even when its ktype is
                ' neither T nor C, so later fields stay aligned.
                sp = sp + kmitem(i).mw
            End If
        Next i
    End Sub

    ''' <summary>
    ''' In Binary mode the record number is a 1-based byte position, so this reads a little-endian
    ''' Short from bytes 10 and 11 of the file.
    ''' </summary>
    Public Function get_bfx_pages(ByVal fname As String) As Integer
        Dim ans As Short
        FileOpen(1, fname, OpenMode.Binary)
        FileGet(1, ans, 10)
        FileClose(1)
        get_bfx_pages = ans
    End Function
    ''' <summary>
    ''' Splits on commas into sp_str and returns the token count, or -1 after showing a message on
    ''' error. Leading spaces after each comma are dropped, and a trailing comma is added so the
    ''' last token is terminated. A token beginning with a quote loses its first and last
    ''' characters, so "ab" becomes ab, but commas inside quotes still split.
    ''' </summary>
    Public Function string_split(ByVal in_str As String) As Short
        Dim comma As String = ","
        On Error GoTo splt
        Dim tmp As Object
        Dim i, key1, key2, fini As Short
        key2 = -1
        key1 = 1
        string_split = 0
        fini = 1
        in_str = Trim(in_str)
        If Right(in_str, 1) <> comma Then in_str = in_str + ","

        Do Until fini <> 1
            key2 = InStr(key1, in_str, ",")
            If key2 <= 0 Then
                Exit Do
            End If
            ' After 15 tokens, sp_str(15) takes the whole remainder except its final appended
            ' comma, so "p,q,r," leaves "p,q,r" there and the count ends at 16.
            If string_split = 15 Then
                sp_str(string_split) = Mid(in_str, key1, Len(in_str) - key1)
                string_split = string_split + 1
                Exit Do
            End If

            sp_str(string_split) = Mid(in_str, key1, key2 - key1)
            If Left(sp_str(string_split), 1) = """" Then
                tmp = Len(sp_str(string_split))
                Mid(sp_str(string_split), 1, 1) = " "
                Mid(sp_str(string_split), tmp, 1) = " "
                sp_str(string_split) = Trim(sp_str(string_split))
            End If
            i = string_split + 1
            string_split = string_split + 1
            If string_split > 20 Then Exit Do
            ' key1 stays at 1 because the consumed prefix is cut off the string on each pass,
            ' rather than the search position moving forward.
            in_str = LTrim(Right(in_str, Len(in_str) - key2))
        Loop
        Exit Function

splt:
        i = -1
        MsgBox(" string_split error")
        string_split = i

    End Function
    ''' <summary>
    ''' Splits on single spaces into sp_str and returns the token count, or -1 after showing a
    ''' message on error. Because each remainder is left-trimmed, runs of spaces act as one
    ''' separator: "A  B C" gives A, B and C. Tabs are not separators.
    ''' </summary>
    Public Function string_split_space(ByVal in_str As String) As Short
        Dim space As String = " "
        On Error GoTo split_sp
        Dim icnt, key1, key2, fini As Short
        key2 = -1
        key1 = 1
        string_split_space = 0
        fini = 1
        in_str = Trim(in_str)
        If Right(in_str, 1) <> space Then in_str = in_str + space

        Do Until fini <> 1
            key2 = InStr(key1, in_str, space)
            If key2 <= 0 Then
                Exit Do
            End If
            ' After 30 tokens, sp_str(30) takes the rest of the line minus its final appended
            ' space, so at most 31 tokens are returned.
            If string_split_space = 30 Then
                sp_str(string_split_space) = Mid(in_str, key1, Len(in_str) - key1)
                string_split_space = string_split_space + 1
                Exit Do
            End If

            sp_str(string_split_space) = Mid(in_str, key1, key2 - key1)
            string_split_space = string_split_space + 1
            If string_split_space > 30 Then Exit Do
            in_str = LTrim(Right(in_str, Len(in_str) - key2))
        Loop
        Exit Function

split_sp:

        icnt = -1
        MsgBox(" string_split_space error")
        string_split_space = icnt
    End Function
End Module
