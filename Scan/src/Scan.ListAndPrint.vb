' Watermarks captured bitmaps, manages the list of captured files, prints them and stores naming,
' folder, format and camera settings into Config. Each list item's Name holds the file's full path
' and its Text the shown name, and every file action works from those. Renaming spans three
' handlers: the rename menu item fills the form fields mIndex, oldFileName and renameFolder,
' ListView1_AfterLabelEdit uses them and may clear CharIsNormal, and ListView1_MouseMove then
' undoes a refused name. Printing is driven by PrintDocument1_PrintPage, which isCopytoprint and
' printItem steer from one page to the next.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws mWaterMark's text, and optionally the current time, onto a copy of the picture and
    ''' returns the copy. The bitmap passed in is disposed before returning, so callers must use
    ''' only the returned one. The result is 24 bpp RGB, so any alpha in the source is dropped,
    ''' while the text itself is drawn with the brush's alpha.
    ''' </summary>
    Public Function ConfigWaterMark(ByVal mbmp As Bitmap) As Bitmap
        Dim tempBitMap As Bitmap = mbmp

        Dim myWaterBitMap As Bitmap
        Dim myBrush As SolidBrush
        Dim timeStr As String
        Dim fontStr As String = "宋体"
        Dim myColor As Color = Color.Red

        ' An index outside 0–4 keeps the first font name.
        Select Case mWaterMark.字体Index
            Case 0
                fontStr = "宋体"
            Case 1
                fontStr = "黑体"
            Case 2
                fontStr = "幼圆"
            Case 3
                fontStr = "楷体"
            Case 4
                fontStr = "新宋体"
        End Select

        ' An index outside 0–5 keeps the default, which is opaque red and ignores mWaterMark.alpa.
        Select Case mWaterMark.colorIndex
            Case 0
                myColor = Color.FromArgb(mWaterMark.alpa, Color.White)
            Case 1
                myColor = Color.FromArgb(mWaterMark.alpa, Color.Black)
            Case 2
                myColor = Color.FromArgb(mWaterMark.alpa, Color.Red)
            Case 3
                myColor = Color.FromArgb(mWaterMark.alpa, Color.Blue)
            Case 4
                myColor = Color.FromArgb(mWaterMark.alpa, Color.Green)
            Case 5
                myColor = Color.FromArgb(mWaterMark.alpa, Color.Yellow)
        End Select

        myBrush = New SolidBrush(myColor)

        ' A size of zero or less is replaced by 20 and written back into mWaterMark, so the change
        ' lasts for later calls.
        If mWaterMark.fontsize <= 0 Then
            mWaterMark.fontsize = 20
        End If

        Dim tempp As New Point()
        Dim tempf As New Font(fontStr, mWaterMark.fontsize)
        Dim bmpwidth As Integer = TextRenderer.MeasureText(mWaterMark.水印内容, tempf).Width
        Dim bmpHeight As Integer = TextRenderer.MeasureText(mWaterMark.水印内容, tempf).Height
        ' offsetX is a percentage that slides the text from the right edge to the left. For a
        ' 1000-pixel-wide picture and 195-pixel text the free run is 1000-195-5 = 800: offset 0
        ' gives X = 800 (5 pixels from the right), 50 gives 400 and 100 gives 0. Y works the same
        ' way up from the bottom.
        tempp.X = tempBitMap.Width - bmpwidth - 5 - CInt((tempBitMap.Width - bmpwidth - 5) / 100 * mWaterMark.offsetX)
        tempp.Y = tempBitMap.Height - bmpHeight - 5 - CInt((tempBitMap.Height - bmpHeight - 5) / 100 * mWaterMark.offsetY)

        '水印时间
        timeStr = ""
        Dim tempTimes As Point
        Dim tempfTimes As Font
        Dim timeWidth As Integer
        Dim timeHeight As Integer
        tempfTimes = New Font(fontStr, mWaterMark.fontsize)
        timeWidth = 0
        timeHeight = 0
        ' Without the time, timeStr stays empty and tempTimes stays at (0,0), so the later
        ' DrawString for it draws nothing.
        If mWaterMark.isAddTime Then
            timeStr = Format(Now, "yyyy-M-d H:mm:ss")
            timeWidth = TextRenderer.MeasureText(timeStr, tempfTimes).Width
            timeHeight = TextRenderer.MeasureText(timeStr, tempfTimes).Height
            tempTimes.X = tempBitMap.Width - timeWidth - 5 - CInt((tempBitMap.Width - timeWidth - 5) / 100 * mWaterMark.offsetX)

            If mWaterMark.水印内容.Length > 0 Then
                ' With both lines, the two heights plus a 2-pixel gap are placed as one block. For
                ' an 800-pixel-high picture, 30-pixel lines and offsetY 0, the text goes to Y =
                ' 800-30-30-2-5 = 733 and the time to 733+30+2 = 765, ending 5 pixels above the
                ' bottom.
                tempp.Y = tempBitMap.Height - bmpHeight - timeHeight - 2 - 5 - CInt((tempBitMap.Height - bmpHeight - timeHeight - 2 - 5) / 100 * mWaterMark.offsetY)
                tempTimes.Y = tempp.Y + timeHeight + 2
            Else
                tempTimes.Y = tempBitMap.Height - timeHeight - 5 - CInt((tempBitMap.Height - timeHeight - 5) / 100 * mWaterMark.offsetY)
            End If

        End If

        ' Drawing onto a fresh 24 bpp bitmap works for any source format, including indexed ones
        ' that Graphics.FromImage rejects.
        myWaterBitMap = New Bitmap(tempBitMap.Width, tempBitMap.Height, PixelFormat.Format24bppRgb)
        Dim tempg As Graphics = Graphics.FromImage(myWaterBitMap)

        tempg.DrawImage(tempBitMap, 0, 0)
        tempg.DrawString(mWaterMark.水印内容, tempf, myBrush, tempp)
        tempg.DrawString(timeStr, tempfTimes, myBrush, tempTimes)
        tempg.Dispose()
        myBrush.Dispose()
        tempf.Dispose()
        tempfTimes.Dispose()
        ' tempBitMap is the caller's bitmap itself, not a copy, so this disposes the input.
        tempBitMap.Dispose()
        tempBitMap = myWaterBitMap

        Return tempBitMap

    End Function

    ''' <summary>
    ''' Show opens the WaterMark form without blocking, so this form stays usable while it is open.
    ''' </summary>
    Private Sub Button配水印_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button配水印.Click
        WaterMark.Show()
    End Sub

    ''' <summary>
    ''' Keeps the camera object's flag and the stored Config value in step; Config holds 1 or 0
    ''' rather than a Boolean.
    ''' </summary>
    Private Sub CheckBox打水印_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox打水印.CheckedChanged
        If CheckBox打水印.Checked = True Then
            myMainCam.isWaterMark = True
            Config.isAddMark = 1
        Else
            myMainCam.isWaterMark = False
            Config.isAddMark = 0
        End If
    End Sub

    Private Sub ToolStripMenuItem全选_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem全选.Click
        Dim i As Integer = 0
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Removes each selected item and its thumbnail from the view and deletes the file at the path
    ''' held in its Name.
    ''' </summary>
    Private Sub 删除ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        Dim i As Integer = 0

        If ListView1.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        Dim list As New List(Of String)

        For Each oItem As ListViewItem In ListView1.SelectedItems
            list.Add(oItem.Name)

            ' The thumbnail is removed first, while oItem.Index still points at it; each later item
            ' keeps its own thumbnail, now one place lower.
            For Each later As ListViewItem In ListView1.Items
                If later.ImageIndex > oItem.Index Then later.ImageIndex -= 1
            Next
            ImageList1.Images.RemoveAt(oItem.Index)
            ListView1.Items.Remove(oItem)
            Try

                ' A failed delete is ignored, so the item leaves the list even when the file stays
                ' on disk.
                File.Delete(oItem.Name)
            Catch ex As Exception

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Opens each selected file with ShellExecute; the null verb lets the shell choose the default
    ''' action. Nothing opens while multiPDFCombine is set.
    ''' </summary>
    Private Sub 打开ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        If multiPDFCombine Then
            MsgBox("当前为多页PDF状态，如需预览请先完成多页PDF!")
            Exit Sub
        End If

        For Each oItem As ListViewItem In ListView1.SelectedItems
            Dim myString As String
            myString = oItem.Name

            ' 3 is the Win32 show command that maximises the window.
            Const SW_MAXIMIZE = 3
            ShellExecute(0, Nothing, myString, Nothing, Nothing, SW_MAXIMIZE)
        Next oItem
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        Clipboard.SetDataObject(DBNull.Value)
        ' Every selected file goes into one data object.
        Dim aryFiles As Array
        ' Each path goes in at its own position within SelectedItems, so the array order matches
        ' the selection order.
        aryFiles = Array.CreateInstance(Type.GetType("System.String"), ListView1.SelectedItems.Count)
        For Each oItem As ListViewItem In ListView1.SelectedItems
            aryFiles.SetValue(oItem.Name, ListView1.SelectedItems.IndexOf(oItem))
        Next
        ' "FileNameW" is the Unicode file-name clipboard format.
        Dim dataObj As DataObject = New DataObject("FileNameW", aryFiles)
        ' Passing True keeps the data on the clipboard after the program exits.
        Clipboard.SetDataObject(dataObj, True)
    End Sub

    ''' <summary>
    ''' Starts an in-place rename. It stores the item's index, shown name and folder in form fields
    ''' that ListView1_AfterLabelEdit and ListView1_MouseMove read later, so these fields must be
    ''' set before BeginEdit.
    ''' </summary>
    Private Sub 重命名ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        Dim FileName As String
        Dim nIndex As Integer
        mIndex = ListView1.SelectedItems(0).Index

        For Each oItem As ListViewItem In ListView1.SelectedItems
            oldFileName = oItem.Text
            FileName = oItem.Name
            nIndex = FileName.LastIndexOf(IO.Path.DirectorySeparatorChar)
            ' renameFolder keeps everything up to and including the last separator, so with '/' as
            ' the separator "/scans/a.jpg" gives "/scans/". A path with no separator gives nIndex
            ' = -1 and an empty folder.
            renameFolder = Microsoft.VisualBasic.Left(FileName, nIndex + 1)
            ' Only the first selected item is edited, so its name is the one kept.
            Exit For
        Next
        ' Mono's ListView starts label edits on right-clicks and then throws in ItemsMouseDown, so
        ' label editing is on only for this rename.
        ListView1.LabelEdit = True
        ListView1.SelectedItems(0).BeginEdit()

    End Sub

    ''' <summary>
    ''' Runs when the label edit ends. It turns label editing off again, checks the new name and
    ''' renames the file on disk. A refused name sets CharIsNormal to False, and ListView1_MouseMove
    ''' then puts the old text back.
    ''' </summary>
    Private Sub ListView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView1.AfterLabelEdit
        ListView1.LabelEdit = False
        newFileName = e.Label
        ' e.Label is Nothing when the edit is cancelled without changes, so nothing is renamed.
        If newFileName Is Nothing Then
            Exit Sub
        End If
        ' Any of these eight characters marks the name as unusable. The edit itself is not
        ' cancelled, so the typed text stays on screen until the mouse next moves over the list.
        If InStr(newFileName, "?") > 0 Or InStr(newFileName, "\") > 0 Or InStr(newFileName, "/") > 0 Or InStr(newFileName, "*") > 0 _
            Or InStr(newFileName, "|") > 0 Or InStr(newFileName, "<") > 0 Or InStr(newFileName, ">") > 0 Or InStr(newFileName, ":") > 0 Then
            CharIsNormal = False
        End If

        If CharIsNormal = True Then
            ' An existing target is refused the same way as a bad character, with a message first.
            If File.Exists(renameFolder & newFileName) Then
                MsgBox("文件已存在，请重新命名")
                CharIsNormal = False
                Exit Sub
            Else
                ' The old path joins oldFileName, the item's shown text, to the stored folder. The
                ' new full path then becomes the item's Name, so later opens, copies and prints
                ' use it.
                FileSystem.Rename(renameFolder & oldFileName, renameFolder & newFileName)
                ListView1.Items(mIndex).Name = renameFolder & newFileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Undoes a refused rename on the next mouse move over the list by setting the item's text back
    ''' to oldFileName and clearing the flag, so the restore happens only once.
    ''' </summary>
    Private Sub ListView1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove

        If CharIsNormal = False Then
            ListView1.Items(mIndex).Text = oldFileName
            CharIsNormal = True
        End If
    End Sub

    ''' <summary>
    ''' With several items selected only the last one's path is passed on, and with none an empty
    ''' string is passed.
    ''' </summary>
    Private Sub 属性ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 属性ToolStripMenuItem.Click
        Dim FileName As String = ""
        For Each oItem As ListViewItem In ListView1.SelectedItems
            FileName = oItem.Name
        Next
        FilePropertie.ShowPropertie(Handle, FileName)
    End Sub

    ''' <summary>
    ''' Works like the open menu item but uses the "open" verb and a normal window (1 is SW_SHOW).
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        If multiPDFCombine Then
            MsgBox("当前为多页PDF状态，如需预览请先完成多页PDF!")
            Exit Sub
        End If

        For Each oItem As ListViewItem In ListView1.SelectedItems
            Dim myString As String
            myString = oItem.Name
            Const SW_SHOW = 1
            ShellExecute(0, "open", myString, Nothing, Nothing, SW_SHOW)
        Next oItem
    End Sub

    ''' <summary>
    ''' Prints the selected files. Any selected name ending in "pdf", in any case, stops the whole
    ''' job before the dialog appears. DocumentName ends up as the last selected path. Each page is
    ''' then produced by PrintDocument1_PrintPage, which walks the selection using printItem.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim myString As String
        For Each oItem As ListViewItem In ListView1.SelectedItems
            myString = oItem.Name
            PrintDocument1.DocumentName = myString
            Dim extension As String
            ' The check looks at the last three characters of the shown name rather than a parsed
            ' extension, so a name such as "notpdf" matches too.
            extension = Microsoft.VisualBasic.Right(oItem.Text, 3)
            extension = extension.ToLower
            If extension = "pdf" Then
                MsgBox("暂不支持PDF文件打印")
                Exit Sub
            End If
        Next oItem
        PrintDialog1.Document = PrintDocument1
        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Mono: a print preview leaves its own controller on the document, which sends no job.
            PrintDocument1.PrintController = New Printing.StandardPrintController
            PrintDocument1.Print()
        End If

    End Sub

    ''' <summary>
    ''' Index into ListView1.SelectedItems of the next file to print. It returns to 0 after the last
    ''' page, so each job starts at the first selected file.
    ''' </summary>
    Private printItem As Integer
    ''' <summary>
    ''' This handler has two modes. With isCopytoprint set, the single file at printpath is printed
    ''' once and the flag is cleared. Otherwise each selected file is drawn on a page of its own,
    ''' printItem counting them, and HasMorePages asks for the next.
    ''' </summary>
    Public Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Mono's print Graphics draws a picture one unit per point (1/72 inch) while this layout
        ' is in hundredths of an inch, so the pictures are scaled to match (not in a preview). The
        ' scale is set, not added.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not PrintDocument1.PrintController.IsPreview Then e.Graphics.Transform = New Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
        If isCopytoprint Then
            isCopytoprint = False
            Dim myString As String
            myString = printpath
            Dim bmp As Bitmap = New Bitmap(myString)
            ' libgdiplus stores no resolution in the images it saves and reads 0 back; the
            ' photos were taken at h_dpi.
            If bmp.HorizontalResolution = 0 Then bmp.SetResolution(h_dpi, h_dpi)
            Dim pX As Integer
            Dim pY As Integer
            Dim pWidth As Integer
            Dim pHeight As Integer
            Dim landscape As Integer
            ' Page sizes come from the printer's default page settings, in hundredths of an inch.
            pX = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Left
            pY = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Top
            pWidth = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Right - PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Left
            pHeight = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Bottom - PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Top
            ' Mono leaves PrintableArea empty; the whole paper is the printable area there.
            If pWidth = 0 Then pWidth = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width : pHeight = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height
            ' Assigning the Boolean to an Integer gives 0 for portrait and -1 for landscape, so
            ' the tests below use = 0 and <> 0.
            landscape = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape
            Dim pX2 As Integer
            Dim pY2 As Integer
            ' pX2 and pY2 are the width and height of the page as printed; the printable sizes are
            ' swapped when Landscape is set.
            If (landscape = 0) Then
                pX2 = pWidth
                pY2 = pHeight
            Else
                pX2 = pHeight
                pY2 = pWidth
            End If
            If (print_type = 2 Or print_type = 1) Then
                ' An ID-card capture is turned a quarter turn only on landscape paper. Other
                ' pictures are turned when RoateCount is even on portrait paper or odd on
                ' landscape paper, and are left as they are otherwise.
                If MySub.mCaptureType = MySub.CaptureType.pIdCard Then
                    If landscape <> 0 Then
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If

                Else
                    If (RoateCount = 0 Or RoateCount = 2) And (landscape = 0) Then

                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If
                    If (RoateCount = 1 Or RoateCount = 3) And (landscape <> 0) Then
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If

                End If

                Dim ZW As Integer
                Dim ZH As Integer
                ' A picture smaller than the page in both directions is drawn at one pixel per
                ' hundredth of an inch. Otherwise it is scaled to fill the tighter side: after any
                ' rotation, a 1500×2000 picture on an 827×1169 area has ratio 0.75, above 0.707,
                ' so ZW = 827 and ZH = 827×2000/1500 ≈ 1103.
                If bmp.Width < pX2 And bmp.Height < pY2 Then
                    ZW = bmp.Width
                    ZH = bmp.Height
                ElseIf bmp.Width / bmp.Height < pX2 / pY2 Then
                    ZH = pY2
                    ZW = pY2 * bmp.Width / bmp.Height
                Else
                    ZW = pX2
                    ZH = pX2 * bmp.Height / bmp.Width
                End If
                Dim ZY, ZX As Integer
                ' Centres the picture. In the example above, ZY = (1169-1103)/2 = 33 and ZX = 0;
                ' each division gives a Double that is rounded when assigned to Integer.
                ZY = (pY2 - ZH) / 2
                ZX = (pX2 - ZW) / 2
                Dim drawRect As New System.Drawing.Rectangle(ZX, ZY, ZW, ZH)
                e.Graphics.DrawImage(bmp, drawRect, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
                bmp.Dispose()

            ElseIf print_type = 3 Then
                If MySub.mCaptureType = MySub.CaptureType.pIdCard Then
                    If landscape <> 0 Then
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If

                Else
                    If (RoateCount = 0 Or RoateCount = 2) And (landscape = 0) Then

                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If
                    If (RoateCount = 1 Or RoateCount = 3) And (landscape <> 0) Then
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If

                End If

                Dim w As Integer
                Dim H As Integer
                ' print_type 3 prints at real size. Pixels times 100 over dots per inch gives
                ' hundredths of an inch, so 2480 pixels at 300 dpi becomes 827, and the resampled
                ' copy is drawn at one pixel per unit. A picture larger than the page gets
                ' negative offsets and extends past both edges equally.
                w = bmp.Width * 100 / bmp.HorizontalResolution
                H = bmp.Height * 100 / bmp.VerticalResolution
                Dim newImage As Bitmap = New Bitmap(w, H)
                Dim grp As Graphics = Graphics.FromImage(newImage)

                grp.DrawImage(bmp, 0, 0, w, H)
                grp.Dispose()
                newImage.SetResolution(h_dpi, h_dpi)
                Dim ZY As Integer = (pY2 - newImage.Height) / 2
                Dim ZX As Integer = (pX2 - newImage.Width) / 2
                Dim df As New System.Drawing.Rectangle(ZX, ZY, newImage.Width, newImage.Height)
                e.Graphics.DrawImage(newImage, df, 0, 0, newImage.Width, newImage.Height, GraphicsUnit.Pixel)
                bmp.Dispose()
                newImage.Dispose()
            End If

        Else

            ' With nothing selected the page is left blank and HasMorePages stays False, which
            ' ends the job.
            If ListView1.SelectedItems.Count > 0 Then
                Dim oItem As ListViewItem = ListView1.SelectedItems(printItem)
                    Dim myString As String
                    myString = oItem.Name
                    Dim bmp As Bitmap = New Bitmap(myString)
                    If bmp.HorizontalResolution = 0 Then bmp.SetResolution(h_dpi, h_dpi)
                    Dim pX As Integer
                    Dim pY As Integer
                    Dim pWidth As Integer
                    Dim pHeight As Integer
                    Dim landscape As Integer
                    pX = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Left
                    pY = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Top
                    pWidth = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Right - PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Left
                    pHeight = PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Bottom - PrintDialog1.PrinterSettings.DefaultPageSettings.PrintableArea.Top
                    If pWidth = 0 Then pWidth = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width : pHeight = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height

                    landscape = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape
                    Dim pX2 As Integer
                    Dim pY2 As Integer
                    If (landscape = 0) Then
                        pX2 = pWidth
                        pY2 = pHeight
                    Else
                        pX2 = pHeight
                        pY2 = pWidth
                    End If
                    ' Listed files get the same fit and real-size layouts as above but have no
                    ' ID-card case; only the RoateCount rule decides rotation.
                    If (print_type = 2 Or print_type = 1) Then
                        If (RoateCount = 0 Or RoateCount = 2) And (landscape = 0) Then

                            bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        End If
                        If (RoateCount = 1 Or RoateCount = 3) And (landscape <> 0) Then
                            bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        End If

                        Dim ZW As Integer
                        Dim ZH As Integer
                        If bmp.Width < pX2 And bmp.Height < pY2 Then
                            ZW = bmp.Width
                            ZH = bmp.Height
                        ElseIf bmp.Width / bmp.Height < pX2 / pY2 Then
                            ZH = pY2
                            ZW = pY2 * bmp.Width / bmp.Height
                        Else
                            ZW = pX2
                            ZH = pX2 * bmp.Height / bmp.Width
                        End If
                        Dim ZY, ZX As Integer
                        ZY = (pY2 - ZH) / 2
                        ZX = (pX2 - ZW) / 2
                        Dim drawRect As New System.Drawing.Rectangle(ZX, ZY, ZW, ZH)
                        e.Graphics.DrawImage(bmp, drawRect, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
                        bmp.Dispose()

                    ElseIf print_type = 3 Then
                        If (RoateCount = 0 Or RoateCount = 2) And (landscape = 0) Then

                            bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        End If
                        If (RoateCount = 1 Or RoateCount = 3) And (landscape <> 0) Then
                            bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        End If

                        Dim w As Integer
                        Dim H As Integer
                        w = bmp.Width * 100 / bmp.HorizontalResolution
                        H = bmp.Height * 100 / bmp.VerticalResolution
                        Dim newImage As Bitmap = New Bitmap(w, H)
                        Dim grp As Graphics = Graphics.FromImage(newImage)

                        grp.DrawImage(bmp, 0, 0, w, H)
                        grp.Dispose()
                        newImage.SetResolution(h_dpi, h_dpi)
                        Dim ZY As Integer = (pY2 - newImage.Height) / 2
                        Dim ZX As Integer = (pX2 - newImage.Width) / 2
                        Dim df As New System.Drawing.Rectangle(ZX, ZY, newImage.Width, newImage.Height)
                        e.Graphics.DrawImage(newImage, df, 0, 0, newImage.Width, newImage.Height, GraphicsUnit.Pixel)
                        bmp.Dispose()
                        newImage.Dispose()
                    End If

                printItem += 1
                ' Asking for another page makes the print system raise this event again, with
                ' printItem now pointing at the next selected file.
                e.HasMorePages = printItem < ListView1.SelectedItems.Count
                If Not e.HasMorePages Then printItem = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the selected files in a preview at 100% zoom and refuses if any shown name ends in
    ''' "pdf". The preview runs PrintDocument1_PrintPage under a preview controller, so the Mono
    ''' scale step is skipped there. The last preview page resets printItem, so printing afterwards
    ''' starts at the first file again.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim myString As String
        For Each oitem In ListView1.SelectedItems
            myString = Microsoft.VisualBasic.Right((oitem.Text), 3)
            myString = myString.ToLower
            If myString = "pdf" Then
                MsgBox("暂不支持PDF文件打印预览")
                Exit Sub
            End If
        Next

        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.PrintPreviewControl.Zoom = 1
        PrintPreviewDialog1.WindowState = FormWindowState.Normal
        If PrintPreviewDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Each of the four buttons stores its number, 1 to 4, in Config.命名方式 and clears the other
    ''' three by hand. Their handlers then run with Checked False and change nothing.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            Config.命名方式 = 1
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Config.命名方式 = 2
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            Config.命名方式 = 3
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked Then
            Config.命名方式 = 4
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
        End If
    End Sub

    Private Sub TextBox命名_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox命名.KeyPress

        ' Blocks typing of these eleven characters by marking the key handled. Only typed keys are
        ' filtered here.
        If e.KeyChar = "!"c Or e.KeyChar = """"c Or e.KeyChar = "&"c Or e.KeyChar = "*"c Or e.KeyChar = "/"c Or e.KeyChar = ":"c Or e.KeyChar = "<"c _
            Or e.KeyChar = ">"c Or e.KeyChar = "?"c Or e.KeyChar = "\"c Or e.KeyChar = "|"c Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub TextBox后缀_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox后缀.KeyPress
        ' Only digits and Backspace reach the suffix box.
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the suffix and naming texts into Config and returns True. An empty suffix returns
    ''' False and leaves Config unchanged.
    ''' </summary>
    Public Function CheckNameRule() As Boolean

        If TextBox后缀.Text = "" Then
            Return False
        End If

        Config.命名后缀 = TextBox后缀.Text
        Config.命名规则 = TextBox命名.Text
        Return True
    End Function

    ''' <summary>
    ''' A new folder is saved through SaveConfig, and then the thumbnail list and the list view are
    ''' emptied; ListView.Clear also removes any columns.
    ''' </summary>
    Private Sub Button浏览_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button浏览.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox文件目录.Text = FolderBrowserDialog1.SelectedPath
            SaveConfig()
            ImageList1.Images.Clear()
            ListView1.Clear()

            FolderBrowserDialog1.Dispose()
        End If
    End Sub

    Private Sub ComboBox文件类型_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox文件类型.SelectedIndexChanged
        ' Stores the chosen index in Config and moves focus away to Panel2.
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
        Panel2.Focus()
    End Sub

    Private Sub ComboBox颜色格式_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox颜色格式.SelectedIndexChanged
        Config.颜色格式Index = ComboBox颜色格式.SelectedIndex
        Panel2.Focus()
    End Sub

    ''' <summary>
    ''' Acts only while the camera is open. It sends the default brightness through CAM_ProSetA,
    ''' updates the label and bar, and turns on automatic exposure if Config says it is off.
    ''' Checking the box runs CheckBox自动曝光_CheckedChanged, which disables the exposure bar and
    ''' updates Config.
    ''' </summary>
    Private Sub Button默认_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button默认.Click
        If isOpenMainCam = True Then
            CAM_ProSetA(0, 亮度默认值, 2)
            Label亮度.Text = 亮度默认值
            ' Setting Value in code does not raise the Scroll event, so the scroll handler does
            ' not run for this change.
            TrackBar亮度.Value = 亮度默认值
            ' Kept in Config as a scroll would, so the next start does not bring back the old value.
            Config.亮度值 = 亮度默认值
            If Not Config.是否自动曝光 Then
                CheckBox自动曝光.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scroll fires only for moves made by the user. With the camera closed the bar still moves,
    ''' but nothing is sent or stored.
    ''' </summary>
    Private Sub TrackBar亮度_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar亮度.Scroll
        If isOpenMainCam = True Then
            CAM_ProSetA(0, TrackBar亮度.Value, 0)
            Label亮度.Text = TrackBar亮度.Value
            Config.亮度值 = TrackBar亮度.Value
            Panel2.Focus()
        End If
    End Sub

    Private Sub TrackBar曝光_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar曝光.Scroll
        If isOpenMainCam = True Then
            ' Sends the exposure value through CAM_CtlSetA with 4 as the first argument and 0 as
            ' the last, as Button默认 and the unchecked auto-exposure case also do.
            CAM_CtlSetA(4, TrackBar曝光.Value, 0)
            Label曝光.Text = TrackBar曝光.Value
            Config.曝光值 = TrackBar曝光.Value
            Panel2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' When checked, the bar is disabled and, if the camera is open, CAM_CtlSetA gets the current
    ''' bar value with 1 as its last argument. When unchecked, the bar is enabled and CAM_CtlSetA
    ''' gets 曝光默认值 with 0, without testing isOpenMainCam; the bar and label keep their previous
    ''' value.
    ''' </summary>
    Private Sub CheckBox自动曝光_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox自动曝光.CheckedChanged
        If CheckBox自动曝光.Checked Then
            TrackBar曝光.Enabled = False
            If isOpenMainCam Then
                CAM_CtlSetA(4, TrackBar曝光.Value, 1)
            End If
            Config.是否自动曝光 = True
        Else
            TrackBar曝光.Enabled = True
            Config.是否自动曝光 = False
            CAM_CtlSetA(4, 曝光默认值, 0)
        End If
    End Sub

    Private Sub Button主图像设置_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button主图像设置.Click
        If isOpenMainCam = True Then
            CAM_showDLGA()
        End If
    End Sub
End Class
