Imports System.Reflection

''' <summary>
''' Runs the program's main form (the default instance its other windows use) on the virtual
''' camera, and reaches its private state.
''' </summary>
Public MustInherit Class ScanHost
    Implements IDisposable

    Protected Shared ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Protected Shared ReadOnly IniFile As String = Path.Combine(Home, "WHOFFICESET.ini")
    Protected scan As Global.Scan.Scan

    Protected Sub New()
        Environment.SetEnvironmentVariable("CAMAPI_COUNT", Nothing)
        Environment.SetEnvironmentVariable("CAMAPI_PID", Nothing)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' Scan's other windows (some stay on top) are closed first, so none covers the next test's
        ' preview.
        For Each window In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot scan).ToList()
            window.Close()
        Next
        If scan IsNot Nothing AndAlso Not scan.IsDisposed Then CloseScan()
    End Sub

    ''' <summary>
    ''' Pumps the message loop until the condition holds or the time runs out.
    ''' </summary>
    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        Dim watch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Shows Scan and waits until the main camera's frames are drawn.
    ''' </summary>
    Protected Sub StartScan()
        scan = Global.Scan.My.MyProject.Forms.Scan
        scan.Show()
        Assert.True(WaitFor(Function() scan.isOpenMainCam AndAlso Field("bm") IsNot Nothing), "no frame")
    End Sub

    ''' <summary>
    ''' Closes Scan as the user does; TimerClose releases the cameras step by step. Its last
    ''' step calls Application.Exit, whose quit message is drained before the next test.
    ''' </summary>
    Protected Sub CloseScan()
        scan.Close()
        Assert.True(WaitFor(Function() scan.IsDisposed))
        WaitFor(Function() False, 500)
    End Sub

    ''' <summary>
    ''' Raises a mouse event on a control as the mouse would.
    ''' </summary>
    Protected Shared Sub Mouse(ByVal target As Control, ByVal handler As String, ByVal at As Point, ByVal button As MouseButtons)
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(target, {New MouseEventArgs(button, 1, at.X, at.Y, 0)})
    End Sub

    ''' <summary>
    ''' Presses the left button on a control, moves to another point and lets go.
    ''' </summary>
    Protected Shared Sub Drag(ByVal target As Control, ByVal from As Point, ByVal [to] As Point)
        Mouse(target, "OnMouseDown", from, MouseButtons.Left)
        Mouse(target, "OnMouseMove", [to], MouseButtons.Left)
        Mouse(target, "OnMouseUp", [to], MouseButtons.Left)
    End Sub

    Protected Function Field(ByVal name As String) As Object
        Return GetType(Global.Scan.Scan).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(scan)
    End Function

    Protected Sub SetField(ByVal name As String, ByVal value As Object)
        GetType(Global.Scan.Scan).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(scan, value)
    End Sub

    Protected Function Run(ByVal name As String, ParamArray ByVal args() As Object) As Object
        Return GetType(Global.Scan.Scan).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(scan, args)
    End Function

    ''' <summary>
    ''' A fresh folder that becomes the save folder.
    ''' </summary>
    Protected Function NewSaveFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "scan-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        scan.TextBox文件目录.Text = folder
        Return folder
    End Function

    ''' <summary>
    ''' Presses the photo button and returns the path of the file the list gains.
    ''' </summary>
    Protected Function TakePhoto(Optional ByVal button As Button = Nothing) As String
        Dim count = scan.ListView1.Items.Count
        If button Is Nothing Then button = scan.Button主头拍照
        button.PerformClick()
        Assert.True(WaitFor(Function() scan.ListView1.Items.Count > count), "no photo listed")
        Return scan.ListView1.Items(scan.ListView1.Items.Count - 1).Name
    End Function

    ''' <summary>
    ''' Answers the next dialog of the given type with the given text in its first text box
    ''' (Nothing: cancel).
    ''' </summary>
    Protected Shared Sub AnswerDialog(Of T As Form)(ByVal text As String)
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    Dim dialog = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                    If dialog Is Nothing OrElse Not dialog.Visible Then Exit Sub
                                    answer.Stop()
                                    If text Is Nothing Then
                                        dialog.DialogResult = DialogResult.Cancel
                                    Else
                                        dialog.Controls.OfType(Of TextBox)().First().Text = text
                                        dialog.DialogResult = DialogResult.OK
                                    End If
                                End Sub
        answer.Start()
    End Sub

    ''' <summary>
    ''' Makes the virtual camera see a white page on the desk (grey, or the given colour) with the
    ''' given drawing on it. A view already set is drawn anew: a running camera reads it again.
    ''' </summary>
    Protected Shared Sub CameraSees(ByVal draw As Action(Of Graphics), Optional ByVal desk As Integer = 110)
        Dim view = If(Environment.GetEnvironmentVariable("CAMAPI_IMAGE"), Path.Combine(Path.GetTempPath(), "view-" & Guid.NewGuid().ToString("N") & ".bmp"))
        Using bmp As New Bitmap(1600, 1200, Imaging.PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.FromArgb(desk, desk, desk))
                g.FillRectangle(Brushes.White, 300, 100, 1000, 1000)
                draw(g)
            End Using
            bmp.Save(view, Imaging.ImageFormat.Bmp)
        End Using
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE", view)
    End Sub

    ''' <summary>
    ''' Runs a command-line tool that writes a PNG and returns the picture.
    ''' </summary>
    Protected Shared Function ToolImage(ByVal tool As String, ByVal args As String) As Image
        Dim png = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Process.Start(New ProcessStartInfo(tool, args & " -o " & png) With {.UseShellExecute = False}).WaitForExit()
        Return Image.FromFile(png)
    End Function

    ''' <summary>
    ''' The PDFs the printer stand-in (cups-pdf) has written into its output folder.
    ''' </summary>
    Protected Shared Function PrintedFiles() As Integer
        Dim folder = PrintFolder()
        Return If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf").Length, 0)
    End Function

    Protected Shared Function PrintFolder() As String
        Dim user = Environment.UserName
        Dim home = File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = user)(5)
        Return Path.Combine(home, "PDF")
    End Function

    ''' <summary>
    ''' Pages of a PDF (Nothing when it cannot be opened without a password, or is not whole yet).
    ''' </summary>
    Protected Shared Function PdfPages(ByVal file As String, Optional ByVal password As String = Nothing) As Integer?
        Try
            Using pdf = If(password Is Nothing, PdfSharp.Pdf.IO.PdfReader.Open(file, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import),
                           PdfSharp.Pdf.IO.PdfReader.Open(file, password, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import))
                Return pdf.PageCount
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Answers the next showing of a common dialog: prepare fills it in, then its OK button (a
    ''' private field of Mono's dialog, named by okButton) is pressed, or without one the dialog's
    ''' window is closed with OK.
    ''' </summary>
    Protected Shared Sub AnswerCommonDialog(ByVal dialog As CommonDialog, ByVal okButton As String, ByVal prepare As Action)
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    Dim form As Form = GetType(CommonDialog).GetField("form", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dialog)
                                    If form Is Nothing OrElse Not form.Visible Then Exit Sub
                                    answer.Stop()
                                    prepare()
                                    If okButton Is Nothing Then
                                        form.DialogResult = DialogResult.OK
                                    Else
                                        CType(DialogField(dialog, okButton).GetValue(dialog), Button).PerformClick()
                                    End If
                                End Sub
        answer.Start()
    End Sub

    Protected Shared Function DialogField(ByVal dialog As CommonDialog, ByVal name As String) As Reflection.FieldInfo
        Dim type = dialog.GetType()
        While type.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing
            type = type.BaseType
        End While
        Return type.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    End Function

    ''' <summary>
    ''' Closes the next window other than Scan that is shown (a message box or a preview) and
    ''' returns a function telling whether that happened.
    ''' </summary>
    Protected Function CloseNextWindow() As Func(Of Boolean)
        Dim closed = False
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each window In Application.OpenForms.Cast(Of Form)().ToList()
                                        If window IsNot scan AndAlso window.Visible AndAlso (window.Modal OrElse window.GetType().Name.Contains("MessageBox")) Then
                                            answer.Stop()
                                            window.Close()
                                            closed = True
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Return Function() closed
    End Function

    ''' <summary>
    ''' The text of a message box (Mono's draws its text itself and keeps it in this field).
    ''' </summary>
    Protected Shared Function MessageText(ByVal box As Form) As String
        Return box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)
    End Function

    Protected Shared Function IniValue(ByVal key As String) As String
        For Each line In File.ReadAllLines(IniFile)
            If line.StartsWith(key & "=") Then Return line.Substring(key.Length + 1)
        Next
        Return Nothing
    End Function
End Class
