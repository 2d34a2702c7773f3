' Renders each camera frame into Panel11 and handles the mouse work for a crop rectangle drawn
' over that preview. 主头处理 gets a 24-bit frame pointer and keeps the off-screen bitmap bm_All sized
' to the panel. It copies the frame into bm and runs any one-shot capture work requested through
' OtherType_Capture, isGetBmp, isCut or startWiseShoot. It then draws the frame scaled by 放大倍数
' percent and offset by 图片起始X/Y, adds outlines or the crop overlay and a timed message, and
' BitBlts bm_All onto the panel. The mouse handlers map panel points into image pixels with 坐标变换,
' divide by 4, hit-test eight 4x4 handles and the RcDraw body, and pick cursors; MouseUp rebuilds
' the handles around a normalised RcDraw.
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    Private Sub 主头处理(ByVal imgptr As IntPtr, ByVal size As Integer)
        Dim newx2, newy2 As Integer
        Dim newx1, newy1 As Integer
        Dim newh, neww As Integer

        ' goflag stays False while a frame is being handled; both the minimized early exit and the
        ' normal end of the method set it back to True.
        goflag = False
        If Me.WindowState = FormWindowState.Minimized Then
            goflag = True
            Exit Sub
        End If
        ' bm_All and gr_All must match the panel's current size; when either side differs, both
        ' are disposed and recreated before anything is drawn for this frame.
        If bm_All.Width <> Panel11.Width Or bm_All.Height <> Panel11.Height Then
            bm_All.Dispose()
            gr_All.Dispose()
            bm_All = New Bitmap(Panel11.Width, Panel11.Height)
            gr_All = Graphics.FromImage(bm_All)
            ' Mono's Graphics.FromHwnd keeps the size the panel had, so it is made again too.
            grDest.Dispose()
            grDest = Graphics.FromHwnd(Panel11.Handle)
        End If

        ' A negative start shifts the image inside the panel: the destination offset becomes
        ' -start and the source starts at pixel 0. A positive start keeps the destination at 0 and
        ' skips that many source pixels. Example: 图片起始X = -40 draws from source column 0 at panel
        ' x 40, while 图片起始X = 120 draws from source column 120 at panel x 0.
        If 图片起始X < 0 Then
            newx1 = 0 - 图片起始X
            newx2 = 0
        Else
            newx1 = 0
            newx2 = 图片起始X
        End If
        If 图片起始Y < 0 Then
            newy1 = 0 - 图片起始Y
            newy2 = 0
        Else
            newy1 = 0
            newy2 = 图片起始Y
        End If
        ' Even rotations keep the frame's width and height and odd ones swap them. The displayed
        ' size is the rotated size times 放大倍数 / 100, rounded to Integer. Example: ImgWidth 2592 at
        ' 放大倍数 25 gives neww = 648. A RoateCount outside 0-3 sets none of these values, so neww
        ' and newh stay 0.
        If (RoateCount = 0 Or RoateCount = 2) Then
            图片宽度 = ImgWidth
            图片高度 = ImgHeight
            neww = ImgWidth * 放大倍数 / 100
            newh = ImgHeight * 放大倍数 / 100
        ElseIf (RoateCount = 1 Or RoateCount = 3) Then
            图片宽度 = ImgHeight
            图片高度 = ImgWidth
            neww = ImgHeight * 放大倍数 / 100
            newh = ImgWidth * 放大倍数 / 100
        End If
        ' A zero pointer skips all frame work and drawing of the image. The crop overlay, the
        ' timed text and the blit still run, so the panel is refreshed from whatever bm_All
        ' already holds.
        If imgptr <> 0 Then
            ' The background is cleared each frame so that panel areas outside the scaled image do
            ' not keep pixels from earlier frames.
            gr_All.Clear(System.Drawing.Color.FromArgb(250, 250, 250))
            ' jiupian runs on imgptr before any Bitmap copies it, so everything below reads the
            ' buffer as it is after that call.
            If (Config.是否纠偏 Or OtherType_AutoCut) Then jiupian(imgptr, 图片宽度, 图片高度)

            ' The previous frame's bitmap is released before the next replaces it.
            If bm IsNot Nothing Then bm.Dispose()
            If (RoateCount = 0) Or (RoateCount = 2) Then
                ' The bitmap is a copy of the frame. The stride is width * 3 with no row padding,
                ' so rows must be tightly packed. At rotations 1 and 3 the buffer is read as
                ' ImgHeight wide, so the frame arrives with its axes swapped.
                bm = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
            ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                bm = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
            End If

            ' OtherType_Capture is a one-shot request. mainBuf is filled from this frame before
            ' any handler runs, and each If below is tested on its own, so every matching capture
            ' type is handled. The flag is cleared afterwards so that only one frame serves the
            ' request.
            If OtherType_Capture Then
                getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                If mCaptureType = CaptureType.pDocument Or mCaptureType = CaptureType.pCopyImage Then Document_CopyImage_Scan()
                If mCaptureType = CaptureType.pBarcodeRecognite Then
                    ' The barcode is read from the live frame with the rotated width and height,
                    ' and BarCodeStr is set before BarcodeRecognite_Scan is called.
                    BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    BarcodeRecognite_Scan()
                End If
                If mCaptureType = CaptureType.pSinglePDF Or mCaptureType = CaptureType.pMultiPDF Then Single_Multi_PDF_Scan()

                If mCaptureType = CaptureType.pIdCard Then IdCard_Scan()
                If mCaptureType = CaptureType.pWiseCapture Or mCaptureType = CaptureType.pTimingCapture Then Wise_Timing_Scan()
                OtherType_Capture = False
            End If

            ' A still capture runs once per isGetBmp request and only when isJoinTakePhoto is off.
            ' Config.是否纠偏 decides the first branch; otherwise the camera's maxWidth of 3264, 1600
            ' or anything else chooses how the capture is built.
            If (isGetBmp And (Not isJoinTakePhoto)) Then
                If Config.是否纠偏 Then

                    ' At resolution index 0 on a 3264- or 1600-wide camera, mainBuf gets the frame
                    ' as well, before the colour rules below are applied.
                    If (ComboBox主头分辨率.SelectedIndex = 0 AndAlso
                        (myMainCam.maxWidth = 3264 Or myMainCam.maxWidth = 1600)) Then
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If

                    ' At colour index 0 without isDelBackCol, GetBmp is a copy of the live frame.
                    ' Every other combination copies the pixels into mainBuf instead.
                    If ComboBox颜色格式.SelectedIndex = 0 Then
                        If Config.isDelBackCol Then
                            getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                        Else
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                GetBmp = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                                GetBmp = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            End If
                        End If
                    Else
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If

                    ' When 命名方式 is 3, BarCodeStr is read from the frame here, before 拍照 runs.
                    If Config.命名方式 = 3 Then
                        BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    End If
                    ' In crop mode 拍照 is skipped; the isCut block after isGetBmp is cleared
                    ' handles the capture instead.
                    If isCut = False Then
                        拍照()
                    End If
                ElseIf (myMainCam.maxWidth = 3264) Then
                    If (ComboBox主头分辨率.SelectedIndex = 0) Then
                        Dim myRotate As Integer
                        myRotate = 0
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            myRotate = 0
                            ' The output is a fixed 3672 x 2856 image in mainBuf, with the sides
                            ' swapped at rotations 1 and 3. mainBuf must hold at least 3672 * 2856
                            ' * 3 = 31,461,696 bytes. GetBmp is then copied from mainBuf, not from
                            ' the live frame.
                            ImageInsert(imgptr, mainBuf, 图片宽度, 图片高度, 3672, 2856)
                        ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                            myRotate = 1
                            ' At odd rotations the target is 2856 wide by 3672 high, the same byte
                            ' count as 3672 x 2856.
                            ImageInsert(imgptr, mainBuf, 图片宽度, 图片高度, 2856, 3672)
                        End If
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            ' The stride is 3672 * 3 = 11,016 bytes per row, read from mainBuf and
                            ' not from the camera buffer.
                            GetBmp = CopyBitmap24(3672, 2856, 3672 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            GetBmp = CopyBitmap24(2856, 3672, 2856 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    ElseIf ComboBox颜色格式.SelectedIndex = 0 Then
                        If Config.isDelBackCol Then
                            getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                        Else
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                GetBmp = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                                GetBmp = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            End If
                        End If
                    Else
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If

                    If Config.命名方式 = 3 Then
                        BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    End If
                    If isCut = False Then
                        拍照()
                    End If
                ElseIf (myMainCam.maxWidth = 1600) Then
                    ' At resolution index 0 the frame is placed into a 2000 x 1600 buffer, or 1600
                    ' x 2000 at odd rotations. mainBuf must hold at least 2000 * 1600 * 3 =
                    ' 9,600,000 bytes, and GetBmp is then copied from it with a stride of 6,000 or
                    ' 4,800 bytes.
                    If (ComboBox主头分辨率.SelectedIndex = 0) Then
                        Dim myRotate As Integer
                        myRotate = 0
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            myRotate = 0
                            ImageInsert(imgptr, mainBuf, 图片宽度, 图片高度, 2000, 1600)
                        ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                            myRotate = 1
                            ImageInsert(imgptr, mainBuf, 图片宽度, 图片高度, 1600, 2000)
                        End If
                        If (RoateCount = 0) Or (RoateCount = 2) Then
                            GetBmp = CopyBitmap24(2000, 1600, 2000 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                        If (RoateCount = 1) Or (RoateCount = 3) Then
                            GetBmp = CopyBitmap24(1600, 2000, 1600 * 3, Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    ElseIf ComboBox颜色格式.SelectedIndex = 0 Then
                        If Config.isDelBackCol Then
                            getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                        Else
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                GetBmp = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                                GetBmp = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            End If
                        End If
                    Else
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If

                    If Config.命名方式 = 3 Then
                        BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    End If
                    If isCut = False Then
                        拍照()
                    End If
                Else
                    ' Any other camera width gets no enlargement: colour index 0 without
                    ' isDelBackCol copies the frame into GetBmp, and every other combination fills
                    ' mainBuf.
                    If ComboBox颜色格式.SelectedIndex = 0 Then
                        If Config.isDelBackCol Then
                            getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                        Else
                            If (RoateCount = 0) Or (RoateCount = 2) Then
                                GetBmp = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                                GetBmp = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                            End If
                        End If
                    Else
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If

                    If Config.命名方式 = 3 Then
                        BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    End If
                    If isCut = False Then
                        拍照()
                    End If
                End If
                ' isGetBmp is cleared once the branches above have run, so a single request
                ' captures exactly one frame.
                isGetBmp = False

                ' In crop mode GetBmp is always copied from the live frame, whatever the colour
                ' index. mainBuf is filled in the same cases as elsewhere: colour index not 0, or
                ' index 0 with isDelBackCol. Then AreaTakePhoto runs.
                If isCut = True Then
                    If (RoateCount = 0) Or (RoateCount = 2) Then
                        GetBmp = CopyBitmap24(ImgWidth, ImgHeight, ImgWidth * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                    ElseIf (RoateCount = 1) Or (RoateCount = 3) Then
                        GetBmp = CopyBitmap24(ImgHeight, ImgWidth, ImgHeight * 3, Imaging.PixelFormat.Format24bppRgb, imgptr)
                    End If
                    ' Together with the next test, this fills mainBuf in exactly the cases where
                    ' the other branches would use mainBuf instead of GetBmp alone.
                    If ComboBox颜色格式.SelectedIndex <> 0 Then
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If
                    If (ComboBox颜色格式.SelectedIndex = 0) And Config.isDelBackCol = True Then
                        getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                    End If
                    If Config.命名方式 = 3 Then
                        BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                    End If
                    AreaTakePhoto()
                End If
            End If
            If startWiseShoot = True Then
                ' mainBuf already holds at least ImgWidth * ImgHeight * 3 bytes from the camera
                ' open (sized for the largest capture), so it is not shrunk here.
                getbuf(mainBuf, imgptr, ImgWidth, ImgHeight)
                ' startWiseShoot is a one-shot request, so only the first frame after it is set is
                ' copied.
                startWiseShoot = False
            End If
            ' The source rectangle, in frame pixels from the crop offset, is scaled into the
            ' destination rectangle of the zoomed size. Example: 图片宽度 2592 at 放大倍数 25 draws 648
            ' panel pixels wide, starting at newx1.
            If Not (bm Is Nothing) Then
                gr_All.DrawImage(bm, New Rectangle(newx1, newy1, neww, newh), New Rectangle(newx2, newy2, 图片宽度, 图片高度), GraphicsUnit.Pixel)
            End If
            ' Outlines are drawn only outside crop mode and only when 是否纠偏 is on.
            If isCut = False AndAlso (Config.是否纠偏) Then

                ' return_val holds x,y pairs: 20 points, or 40 values, which is up to five
                ' quadrilaterals of four corners each. Each point is mapped with 坐标变换2 at
                ' direction 0 before drawing.
                For i = 0 To 19
                    坐标变换2(return_val(i * 2), return_val(i * 2 + 1), 0)
                Next i

                Dim mypen As Pen
                mypen = New Pen(Color.FromArgb(255, Color.Green), 2)
                ' The overlay bitmap is recreated at panel size each frame, and the previous one
                ' is disposed first. A new Bitmap starts fully transparent, so only the green
                ' lines cover the frame when it is composited.
                If bm_缓存 IsNot Nothing Then bm_缓存.Dispose()
                bm_缓存 = New Bitmap(Panel11.Width, Panel11.Height)
                Using gr As Graphics = Graphics.FromImage(bm_缓存)

                    Dim kk As Int32
                    Dim times As Int32
                    ' Single-crop mode draws one quadrilateral; multi-crop mode tries five.
                    If Config.是否多图裁剪 = False Then
                        times = 1
                    Else
                        times = 5
                    End If
                    For kk = 1 To times
                        ' The bounds tested next are read right after getCutParameter for this kk.
                        ' A quadrilateral is drawn only when its x and y spans both exceed 100.
                        getCutParameter(return_val, kk)
                        If x_max - x_min > 100 And y_max - y_min > 100 Then
                            ' Quadrilateral kk uses return_val[(kk-1)*8 .. (kk-1)*8+7]; for
                            ' example, kk = 3 uses indices 16 to 23. The four lines join corners
                            ' 0-1, 1-2, 2-3 and 3-0 to close the outline.
                            gr.DrawLine(mypen, return_val((kk - 1) * 8 + 0), return_val((kk - 1) * 8 + 1), return_val((kk - 1) * 8 + 2), return_val((kk - 1) * 8 + 3))
                            gr.DrawLine(mypen, return_val((kk - 1) * 8 + 2), return_val((kk - 1) * 8 + 3), return_val((kk - 1) * 8 + 4), return_val((kk - 1) * 8 + 5))
                            gr.DrawLine(mypen, return_val((kk - 1) * 8 + 4), return_val((kk - 1) * 8 + 5), return_val((kk - 1) * 8 + 6), return_val((kk - 1) * 8 + 7))
                            gr.DrawLine(mypen, return_val((kk - 1) * 8 + 6), return_val((kk - 1) * 8 + 7), return_val((kk - 1) * 8 + 0), return_val((kk - 1) * 8 + 1))
                        End If
                    Next kk
                    gr.Dispose()
                End Using
                mypen.Dispose()
                ' The overlay is placed at 0,0 because its points are already in panel coordinates
                ' after 坐标变换2.
                gr_All.DrawImage(bm_缓存, 0, 0)
            End If

        End If
        ' In crop mode bm_缓存 is drawn at a quarter of image-pixel scale: the source offsets and
        ' size are divided by 4, the same factor the mouse handlers apply after 坐标变换. This runs
        ' even when imgptr is 0.
        If isCut Then gr_All.DrawImage(bm_缓存, New Rectangle(newx1, newy1, neww, newh), New Rectangle(newx2 / 4, newy2 / 4, 图片宽度 / 4, 图片高度 / 4), GraphicsUnit.Pixel)

        ' 临时文字 stays on screen for 3000 ms after 临时文字时间, both in GetTickCount milliseconds. The
        ' text's top-left corner is placed at the panel centre, and the font and brush are created
        ' and disposed on each frame while it shows.
        If GetTickCount() - 临时文字时间 < 3000 Then
            Dim f As New System.Drawing.Font("黑体", 48)
            Dim b As New SolidBrush(Color.Red)
            Dim p As New PointF(Panel11.Width / 2, Panel11.Height / 2)
            gr_All.DrawString(临时文字, f, b, p)
            f.Dispose()
            b.Dispose()
        End If

        ' bm_All is turned into a GDI bitmap, selected into grSrc's device context and
        ' block-copied onto the panel's device context in a single call, which avoids drawing to
        ' the panel piece by piece.
        Try

            hdcDest = grDest.GetHdc
            hdcSrc = grSrc.GetHdc
            hBitmap = bm_All.GetHbitmap
            hOldObject = SelectObject(hdcSrc, hBitmap)
            BitBlt(hdcDest, 0, 0, Me.Width, Me.Height, hdcSrc, 0, 0, &HCC0020)

        Catch ex As Exception
            ' The handles are released once, below, on both paths.
        End Try

        ' The previous object is selected back before hBitmap is deleted, because GDI does not
        ' free a bitmap that is still selected into a device context. A new HBITMAP is created on
        ' every frame, so skipping this delete would use up GDI memory.
        SelectObject(hdcSrc, hOldObject)
        DeleteObject(hBitmap)
        grDest.ReleaseHdc(hdcDest)
        grSrc.ReleaseHdc(hdcSrc)  ' 释放 hdcSrc

        goflag = True '主头处理完成


    End Sub

    ''' <summary>
    ''' The crop cursor is restored only in crop mode; myCursor holds whichever cursor the mouse
    ''' handlers chose last.
    ''' </summary>
    Private Sub Panel11_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseEnter
        '鼠标进入
        If isCut = True Then
            Me.Cursor = myCursor
        End If
    End Sub

    Private Sub Panel11_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseLeave
        '鼠标离开
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Panel11_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseDoubleClick
    End Sub

    ''' <summary>
    ''' Records the press point and 左键按下 for dragging. In crop mode it also decides what the drag
    ''' will change: dragResize 1 to 8 for a handle, 9 for the RcDraw body, 0 for neither.
    ''' </summary>
    Private Sub Panel11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseDown
        Panel11.Focus()
        If e.Button = MouseButtons.Left Then
            上次坐标 = e.Location
            左键按下 = True
            If isCut = True Then
                Dim x, y As Int32
                x = e.X
                y = e.Y
                坐标变换(x, y, RoateCount)
                ' The image-pixel point is divided by 4 and rounded, so it is compared in the same
                ' quarter-scale space that RcDraw and the handles are stored in.
                x = x / 4
                y = y / 4
                ' Each handle test uses strict inequalities, so only the three inner values on
                ' each axis hit; with top_rec.X = 100, x must be 101, 102 or 103. Handles are
                ' tested before the body, so a point on a handle is never treated as a move.
                If (x > top_rec.X And x < top_rec.X + 4 And y > top_rec.Y And y < top_rec.Y + 4) Then
                    dragResize = 1
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > TopRight_rec.X And x < TopRight_rec.X + 4 And y > TopRight_rec.Y And y < TopRight_rec.Y + 4) Then
                    dragResize = 2
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > Right_rec.X And x < Right_rec.X + 4 And y > Right_rec.Y And y < Right_rec.Y + 4) Then
                    dragResize = 3
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > BottomRight_rec.X And x < BottomRight_rec.X + 4 And y > BottomRight_rec.Y And y < BottomRight_rec.Y + 4) Then
                    dragResize = 4
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > Bottom_rec.X And x < Bottom_rec.X + 4 And y > Bottom_rec.Y And y < Bottom_rec.Y + 4) Then
                    dragResize = 5
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > BottomLeft_rec.X And x < BottomLeft_rec.X + 4 And y > BottomLeft_rec.Y And y < BottomLeft_rec.Y + 4) Then
                    dragResize = 6
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > Left_rec.X And x < Left_rec.X + 4 And y > Left_rec.Y And y < Left_rec.Y + 4) Then
                    dragResize = 7
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > TopLeft_rec.X And x < TopLeft_rec.X + 4 And y > TopLeft_rec.Y And y < TopLeft_rec.Y + 4) Then
                    dragResize = 8
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                ElseIf (x > RcDraw.X And x < RcDraw.X + RcDraw.Width And y > RcDraw.Y And y < RcDraw.Y + RcDraw.Height) Then
                    dragResize = 9
                    isDragRcDraw = True
                    Drag_X = x
                    Drag_Y = y
                Else
                    ' A press outside every handle and the body clears the drag state, which lets
                    ' MouseUp treat the gesture as a new rectangle.
                    isDragRcDraw = False
                    dragResize = 0
                End If
                ' Opposite handles share a cursor file: top and bottom, top-right and bottom-left,
                ' right and left, bottom-right and top-left. For a body press (9) the cursor
                ' chosen while hovering is kept.
                If dragResize = 1 Or dragResize = 5 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 2 Or dragResize = 6 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 3 Or dragResize = 7 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 4 Or dragResize = 8 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size2_il.cur")
                    Me.Cursor = myCursor
                End If
            End If
        End If
    End Sub

    Private Sub Panel11_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseMove
        ' Moves reach 处理鼠标移动 only while the left button is down and MouseDown has set 左键按下.
        If e.Button = MouseButtons.Left And 左键按下 Then
            处理鼠标移动(e)
        End If
        ' Hover cursors are set only when no drag is under way and all eight handles have a
        ' positive width, which first happens once MouseUp has built them.
        If (isCut = True) And (左键按下 = False) Then
            If top_rec.Width > 0 And TopRight_rec.Width > 0 And Right_rec.Width > 0 And BottomRight_rec.Width > 0 And Bottom_rec.Width > 0 And BottomLeft_rec.Width > 0 And Left_rec.Width > 0 And TopLeft_rec.Width > 0 Then
                Dim x, y As Int32
                x = e.X
                y = e.Y
                坐标变换(x, y, RoateCount)
                x = x / 4
                y = y / 4
                ' The hit tests and cursor pairs match MouseDown, so the cursor shown on hover is
                ' the one used while dragging that handle.
                If (x > top_rec.X And x < top_rec.X + 4 And y > top_rec.Y And y < top_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > TopRight_rec.X And x < TopRight_rec.X + 4 And y > TopRight_rec.Y And y < TopRight_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > Right_rec.X And x < Right_rec.X + 4 And y > Right_rec.Y And y < Right_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > BottomRight_rec.X And x < BottomRight_rec.X + 4 And y > BottomRight_rec.Y And y < BottomRight_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size2_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > Bottom_rec.X And x < Bottom_rec.X + 4 And y > Bottom_rec.Y And y < Bottom_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > BottomLeft_rec.X And x < BottomLeft_rec.X + 4 And y > BottomLeft_rec.Y And y < BottomLeft_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > Left_rec.X And x < Left_rec.X + 4 And y > Left_rec.Y And y < Left_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > TopLeft_rec.X And x < TopLeft_rec.X + 4 And y > TopLeft_rec.Y And y < TopLeft_rec.Y + 4) Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "size2_il.cur")
                    Me.Cursor = myCursor
                ElseIf (x > RcDraw.X And x < RcDraw.X + RcDraw.Width And y > RcDraw.Y And y < RcDraw.Y + RcDraw.Height) Then
                    ' Inside the rectangle body the built-in move cursor is used; elsewhere the
                    ' cross cursor file is loaded.
                    myCursor = Cursors.SizeAll
                    Me.Cursor = myCursor
                Else
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "cross_il.cur")
                    Me.Cursor = myCursor
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing the left button ends any drag. In crop mode, when the gesture did not start on an
    ''' existing handle or body, RcDraw is normalised from point1_rec and point2_rec and the eight
    ''' handles are rebuilt.
    ''' </summary>
    Private Sub Panel11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseUp
        If e.Button = MouseButtons.Left Then 左键按下 = False
        If isCut = True And isDragRcDraw = False Then
            myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "cross_il.cur")
            Me.Cursor = myCursor
            ' Each of the three flipped drag directions moves RcDraw's origin to the top-left
            ' corner and makes its size positive. Example: point1 (50,80) and point2 (20,30) give
            ' X = 20 and Y = 30. A drag from top-left to bottom-right already fits and is left
            ' unchanged.
            If point1_rec.X < point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point1_rec.X
                RcDraw.Y = point2_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If
            If point1_rec.X > point2_rec.X And point1_rec.Y < point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point1_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If
            If point1_rec.X > point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point2_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If

            ' The handles are 4x4 squares just outside the rectangle's edges, with the mid-edge
            ' ones centred. Example: RcDraw (20,30,100,60) gives top_rec at (68,26), Right_rec at
            ' (120,58) and BottomLeft_rec at (16,90).
            top_rec.X = RcDraw.Width / 2 - 2 + RcDraw.X
            top_rec.Y = RcDraw.Y - 4
            top_rec.Width = 4
            top_rec.Height = 4
            TopRight_rec.X = RcDraw.X + RcDraw.Width
            TopRight_rec.Y = RcDraw.Y - 4
            TopRight_rec.Width = 4
            TopRight_rec.Height = 4
            Right_rec.X = RcDraw.X + RcDraw.Width
            Right_rec.Y = RcDraw.Y + RcDraw.Height / 2 - 2
            Right_rec.Width = 4
            Right_rec.Height = 4
            BottomRight_rec.X = RcDraw.X + RcDraw.Width
            BottomRight_rec.Y = RcDraw.Y + RcDraw.Height
            BottomRight_rec.Width = 4
            BottomRight_rec.Height = 4
            Bottom_rec.X = RcDraw.Width / 2 - 2 + RcDraw.X
            Bottom_rec.Y = RcDraw.Y + RcDraw.Height
            Bottom_rec.Width = 4
            Bottom_rec.Height = 4
            BottomLeft_rec.X = RcDraw.X - 4
            BottomLeft_rec.Y = RcDraw.Y + RcDraw.Height
            BottomLeft_rec.Width = 4
            BottomLeft_rec.Height = 4
            Left_rec.X = RcDraw.X - 4
            Left_rec.Y = RcDraw.Y + RcDraw.Height / 2 - 2
            Left_rec.Width = 4
            Left_rec.Height = 4
            TopLeft_rec.X = RcDraw.X - 4
            TopLeft_rec.Y = RcDraw.Y - 4
            TopLeft_rec.Width = 4
            TopLeft_rec.Height = 4
        End If
    End Sub
    ''' <summary>
    ''' Inverts the drawing in 主头处理: it turns a panel point into a frame pixel and clamps it to the
    ''' frame, and both results are written back through the ByRef arguments. The panel offset is
    ''' -start for a negative start, or -start * 放大倍数 / 100 for a positive one. Example: ImgWidth
    ''' 2592 at 放大倍数 25 and 图片起始X -40, panel x 200 gives (200 - 40) * 2592 / 648 = 640; with 图片起始X
    ''' 120 it gives (200 + 30) * 4 = 920.
    ''' </summary>
    Private Sub 坐标变换(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)
        If (方向 = 0 Or 方向 = 2) Then
            Dim oldx, oldy, newImgWidth, newImgHeight, newx2, newy2 As Integer
            If 图片起始X < 0 Then
                newx2 = 0 - 图片起始X
            Else
                newx2 = 0 - 图片起始X * 放大倍数 / 100
            End If
            If 图片起始Y < 0 Then
                newy2 = 0 - 图片起始Y
            Else
                newy2 = 0 - 图片起始Y * 放大倍数 / 100
            End If
            newImgWidth = ImgWidth * 放大倍数 / 100
            newImgHeight = ImgHeight * 放大倍数 / 100
            oldx = ((x - newx2) * ImgWidth) / newImgWidth
            oldy = ((y - newy2) * ImgHeight) / newImgHeight

            ' Points outside the drawn image clamp to the nearest edge pixel, so callers always
            ' get a valid pixel index.
            If oldx < 0 Then oldx = 0
            If oldx > ImgWidth - 1 Then oldx = ImgWidth - 1
            If oldy < 0 Then oldy = 0
            If oldy > ImgHeight - 1 Then oldy = ImgHeight - 1
            x = oldx
            y = oldy
        ElseIf (方向 = 1) Or (方向 = 3) Then
            Dim oldx, oldy, newImgWidth, newImgHeight, newx2, newy2 As Integer
            If 图片起始X < 0 Then
                newx2 = 0 - 图片起始X
            Else
                newx2 = 0 - 图片起始X * 放大倍数 / 100
            End If
            If 图片起始Y < 0 Then
                newy2 = 0 - 图片起始Y
            Else
                newy2 = 0 - 图片起始Y * 放大倍数 / 100
            End If
            newImgWidth = ImgHeight * 放大倍数 / 100
            newImgHeight = ImgWidth * 放大倍数 / 100
            oldx = ((x - newx2) * ImgHeight) / newImgWidth
            oldy = ((y - newy2) * ImgWidth) / newImgHeight

            If oldx < 0 Then oldx = 0
            If oldx > ImgHeight - 1 Then oldx = ImgHeight - 1
            If oldy < 0 Then oldy = 0
            If oldy > ImgWidth - 1 Then oldy = ImgWidth - 1
            x = oldx
            y = oldy
        End If
    End Sub

End Class
