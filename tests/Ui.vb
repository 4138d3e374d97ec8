Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The tests' helpers: the program's forms on one UI thread with its message loop, in a fresh
' working folder; the text of a message box; a form image; a child process.
Module Ui
    Private host As Control
    Public Folder As String

    ReadOnly Property Form1 As Global.OcornerLite.Form1
        Get
            Return Global.OcornerLite.My.MyProject.Forms.Form1
        End Get
    End Property

    ReadOnly Property Form2 As Global.OcornerLite.Form2
        Get
            Return Global.OcornerLite.My.MyProject.Forms.Form2
        End Get
    End Property

    ' Runs the action on the UI thread, for a minute at most. The first call makes a fresh
    ' working folder with the shipped form definition and shows the main window there.
    Sub Run(action As Action)
        If host Is Nothing Then
            Folder = FreshFolder()
            Environment.CurrentDirectory = Folder
            Dim ready As New ManualResetEvent(False)
            Dim thread As New Thread(Sub()
                                         host = New Control()
                                         host.CreateControl()
                                         Form1.Show()
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
            thread.SetApartmentState(ApartmentState.STA)
            thread.IsBackground = True
            thread.Start()
            ready.WaitOne()
        End If
        Dim result = host.BeginInvoke(action)
        Assert.True(result.AsyncWaitHandle.WaitOne(60000), "the program did not answer within a minute")
        host.EndInvoke(result)
    End Sub

    ' A new working folder holding ocr001.prm and its list file, as a user sets one up.
    Function FreshFolder() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "ocornerlite-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(path)
        For Each name In {"ocr001.prm", "kubun.lst"}
            IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), name), IO.Path.Combine(path, name))
        Next
        Return path
    End Function

    ' Runs the action on the UI thread and gives the texts of the message boxes that it shows;
    ' each is closed as soon as it shows.
    Function MessagesOf(action As Action) As String()
        Dim texts As New List(Of String)
        Run(Sub()
                Dim closer As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler closer.Tick, Sub()
                                            Dim text = CloseMessageBox()
                                            If text IsNot Nothing Then texts.Add(text)
                                        End Sub
                closer.Start()
                Try
                    action()
                Finally
                    closer.Dispose()
                End Try
            End Sub)
        Return texts.ToArray()
    End Function

    ' Closes an open message box and gives its text, or Nothing where none is open.
    Function CloseMessageBox() As String
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" Then
                box.Close()
                Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            End If
        Next
        Return Nothing
    End Function

    ' Draws an 800x600 form image into the working folder with each text inside the range of
    ' its row of ocr001.prm (番号, 金額, 区分).
    Sub DrawForm(name As String, ParamArray texts As String())
        Using bmp As New Bitmap(800, 600, Imaging.PixelFormat.Format24bppRgb), g = Graphics.FromImage(bmp), font As New Font("DejaVu Sans", 36, GraphicsUnit.Pixel)
            g.Clear(Color.White)
            For i = 0 To texts.Length - 1
                g.DrawString(texts(i), font, Brushes.Black, 120, 108 + 150 * i)
            Next
            bmp.Save(IO.Path.Combine(Folder, name), Imaging.ImageFormat.Bmp)
        End Using
    End Sub

    ' Picks the image as a user does: 帳票イメージを開く, the form-type number, the folder, the
    ' file. Runs on the UI thread.
    Sub Pick(name As String, formNo As String)
        Form1.mnuOpenImage.PerformClick()
        Form2.TxtFormNo.Text = formNo
        Form2.Dir1.Path = Folder
        Form2.File1.SelectedIndex = Form2.File1.Items.IndexOf(name)
    End Sub

    ' Draws a form image with the texts and opens it as form 1.
    Sub OpenForm(name As String, ParamArray texts As String())
        Run(Sub() DrawForm(name, texts))
        Run(Sub() Pick(name, "1"))
    End Sub

    ' Calls a control's protected On... method, which raises the event as a user's action does.
    Sub Raise(control As Control, method As String, e As EventArgs)
        control.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub

    ' Starts this test program as a child in the folder, where it runs OcornerLite (see Main),
    ' and gives what it printed; the child must end by itself within a minute.
    Function RunChild(workFolder As String, mode As String) As String
        Dim info As New ProcessStartInfo("mono", """" & Assembly.GetExecutingAssembly().Location & """ " & mode) With {
            .WorkingDirectory = workFolder, .UseShellExecute = False, .RedirectStandardOutput = True}
        Using child = Process.Start(info)
            Dim output = child.StandardOutput.ReadToEndAsync()
            Dim ended = child.WaitForExit(60000)
            If Not ended Then child.Kill()
            Assert.True(ended, "the program did not end")
            Assert.Equal(0, child.ExitCode)
            Return output.Result
        End Using
    End Function

    ' The child: starts the program through its own Sub Main, prints and closes each message box
    ' that it shows and, given "exit", chooses OCRコーナーLite終了 on the main window.
    Sub Main(args As String())
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim text = CloseMessageBox()
                                   If text IsNot Nothing Then Console.WriteLine(text)
                                   For Each window In Application.OpenForms.OfType(Of Global.OcornerLite.Form1)().ToList()
                                       If args(0) = "exit" Then window.mnuAppFinish.PerformClick()
                                   Next
                               End Sub
        timer.Start()
        Global.OcornerLite.My.MyApplication.Main(args)
    End Sub
End Module
