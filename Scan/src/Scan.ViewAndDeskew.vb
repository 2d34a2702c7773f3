' Sizes and places the preview image inside Panel11, opens the two camera preview streams, chooses
' an h_dpi value from the capture resolution, and turns edge-detection output into crop corners,
' bounds, angle and size. OpenCamera has to run first: it sets ImgWidth and ImgHeight and
' allocates the buffers that the view methods and jiupian read. The view methods share four pieces
' of state: 放大倍数 as a percentage, RoateCount as a quarter-turn index, the 图片起始X/Y offsets, and the
' 临时文字 label with its tick stamp. jiupian scales raw corners into return_val and can copy them to
' pVal; getCutParameter later reads one eight-value block of corners to derive x/y bounds, 角度,
' last_w and last_h.
Imports System.Text
Imports System.Drawing.Imaging
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holding the delegate in a field keeps it referenced for as long as previewDeviceA uses it.
    ''' </summary>
    Dim callback As CamCallFunc
    '定义一个委托类型的监听函数对象，并创建该函数实例
    Dim bufo As IntPtr
    ''' <summary>
    ''' OpenCamera sizes each array with ReDim(ImgHeight * ImgWidth), which gives one element per
    ''' pixel plus one.
    ''' </summary>
    Dim CMP_SRC(), CMP_BUF() As Byte
    Dim callback2 As CamCallFunc
    '定义一个委托类型的监听函数对象，并创建该函数实例
    Dim bufo2 As IntPtr
    ''' <summary>
    ''' OpenCamera reads videoMode from this object when it starts the main preview.
    ''' </summary>
    Public myMainCam As mainCam
    ''' <summary>
    ''' OpenCamera2 takes both the device id and the videoMode from this object.
    ''' </summary>
    Dim mySecCam As secondCam
    ''' <summary>
    ''' Factor that jiupian multiplies raw edge results by to get pixel coordinates; it is also
    ''' passed to jiupian5_sub.
    ''' </summary>
    Dim 裁边间隔 As Integer
    ''' <summary>
    ''' Scratch buffer handed to jiupian5_sub, with one byte per pixel plus one.
    ''' </summary>
    Dim jiupian_buf_tmp() As Byte
    ''' <summary>
    ''' 40 values, read by getCutParameter as five blocks of eight, each block being four x,y
    ''' points.
    ''' </summary>
    Public return_val(39) As Integer
    ''' <summary>
    ''' Raw jiupian5_sub output, before scaling and mirroring into return_val.
    ''' </summary>
    Dim return_val2(39) As Integer
    Dim DeviceVIDPID As String
    ''' <summary>
    ''' RoateCount stays within 0..3 because RoatL and RoatR wrap it; 1 and 3 mean the image is
    ''' turned a quarter turn, so width and height swap roles.
    ''' </summary>
    Dim ImgWidth, ImgHeight, 放大倍数, RoateCount As Integer
    ''' <summary>
    ''' Image offset relative to Panel11; a negative value leaves a margin, for example -200 centres
    ''' a 400-pixel image in an 800-pixel panel.
    ''' </summary>
    Dim 图片起始X, 图片起始Y As Integer
    ''' <summary>
    ''' Every zoom change sets this to the "N%" text and stamps 临时文字时间 with GetTickCount.
    ''' </summary>
    Public 临时文字 As String
    Public 临时文字时间 As Integer

    ''' <summary>
    ''' When True, jiupian copies its corners into pVal.
    ''' </summary>
    Dim isGetBmp As Boolean
    ''' <summary>
    ''' Kept in step with RoateCount: 0, 90, 180 or 270.
    ''' </summary>
    Dim 翻转角度 As Integer
    ''' <summary>
    ''' OpenCamera2 sizes this with ReDim(w * h * 3).
    ''' </summary>
    Dim secBuf() As Byte
    Public isWiseShoot As Boolean
    ''' <summary>
    ''' jiupian fills only the first eight entries, the first two groups of four.
    ''' </summary>
    Dim wiseShootCorners(39) As Integer
    '大图片拍摄，需要小图片辅助

    Private Function GetCamPixHeights(ByVal id As Integer, ByVal format As Integer) As Integer()
        ' Makes two passes over the same triples: the first counts entries that match format so
        ' the array can be sized, and the second fills in the heights. With formats {1,a,480,
        ' 2,b,720, 1,c,1080}, a count of 3 and format 1, the result is {480,1080}. When nothing
        ' matches, ReDim heights(-1) returns an empty array.
        Dim heights(), formats() As Integer
        Dim count, i, num As Integer
        Dim path(1023) As Byte
        ReDim formats(1023)
        count = CAM_EnumFormat(id, formats, path)
        num = 0
        ' CAM_EnumFormat returns count entries of three integers each; this code reads slot 0 as
        ' the format and slot 2 as the height.
        For i = 0 To count * 3 - 1 Step 3
            If formats(i) = format Then
                num = num + 1
            End If
        Next i
        ReDim heights(num - 1)
        Dim k As Integer
        k = 0
        For i = 0 To count * 3 - 1 Step 3
            If formats(i) = format Then
                heights(k) = formats(i + 2)
                k = k + 1
            End If
        Next i
        GetCamPixHeights = heights
    End Function

    ''' <summary>
    ''' Fits the image to Panel11. An image smaller than the panel stays at 100% and is centred.
    ''' Otherwise the axis that limits the fit sets the scale. For a 3000x1000 image in an 800x600
    ''' panel the width limits: 放大倍数 = 80000/3000 = 26.67, which becomes 27 when stored as an
    ''' Integer, and 图片起始Y = -(600 - 266.67)/2, which becomes -167.
    ''' </summary>
    Private Sub SuitableSize()
        If RoateCount = 0 Or RoateCount = 2 Then
            If ImgWidth < Panel11.Width And ImgHeight < Panel11.Height Then
                放大倍数 = 100
                图片起始X = 0 - (Panel11.Width - ImgWidth) / 2
                图片起始Y = 0 - (Panel11.Height - ImgHeight) / 2
            ElseIf ImgWidth / ImgHeight < Panel11.Width / Panel11.Height Then
                放大倍数 = (Panel11.Height * 100) / ImgHeight
                图片起始X = 0 - (Panel11.Width - (Panel11.Height * (ImgWidth / ImgHeight))) / 2
                图片起始Y = 0
            Else
                放大倍数 = (Panel11.Width * 100) / ImgWidth
                图片起始X = 0
                图片起始Y = 0 - (Panel11.Height - (Panel11.Width * (ImgHeight / ImgWidth))) / 2
            End If
        ElseIf RoateCount = 1 Or RoateCount = 3 Then
            ' On a quarter turn the image height lies along the panel width, so each comparison
            ' below uses the swapped dimensions.
            Dim o_Width, o_Height As Integer
            o_Height = ImgHeight
            o_Width = ImgWidth
            If o_Height < Panel11.Width And o_Width < Panel11.Height Then
                放大倍数 = 100
                图片起始X = 0 - (Panel11.Width - o_Height) / 2
                图片起始Y = 0 - (Panel11.Height - o_Width) / 2
            ElseIf o_Height / o_Width < Panel11.Width / Panel11.Height Then
                放大倍数 = (Panel11.Height * 100) / o_Width
                图片起始X = 0 - (Panel11.Width - (Panel11.Height * (o_Height / o_Width))) / 2
                图片起始Y = 0
            Else
                放大倍数 = (Panel11.Width * 100) / o_Height
                图片起始X = 0
                图片起始Y = 0 - (Panel11.Height - (Panel11.Width * (o_Width / o_Height))) / 2
            End If
        End If
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
    End Sub

    ''' <summary>
    ''' Returns to 100% and centres the image. A 2000-pixel-wide image in an 800-pixel panel gets
    ''' 图片起始X = 600; a 400-pixel one gets -200. At 100% the rescale by 100/放大倍数 leaves the offset
    ''' unchanged.
    ''' </summary>
    Private Sub RealitySize()
        Dim w, h As Integer
        w = ImgWidth * 放大倍数 / 100
        h = ImgHeight * 放大倍数 / 100

        放大倍数 = 100
        w = ImgWidth * 放大倍数 / 100
        h = ImgHeight * 放大倍数 / 100
        临时文字 = 100 & "%"
        临时文字时间 = GetTickCount()

        图片起始X = (w - Panel11.Width) / 2
        图片起始Y = (h - Panel11.Height) / 2
        图片起始X = (图片起始X * 100) / 放大倍数
        图片起始Y = (图片起始Y * 100) / 放大倍数
    End Sub

    ''' <summary>
    ''' Lowers the scale by one percentage point, with a floor of 5, then re-centres the image.
    ''' </summary>
    Private Sub ZoomIn()
        Dim o_Width, o_Height As Integer
        ' These branches swap width and height for rotations 1 and 3, so w and h are the on-screen
        ' size.
        If RoateCount = 0 Or RoateCount = 2 Then
            o_Width = ImgWidth
            o_Height = ImgHeight
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            o_Width = ImgHeight
            o_Height = ImgWidth
        End If
        放大倍数 = 放大倍数 - 1
        If 放大倍数 < 5 Then
            放大倍数 = 5
        End If
        Dim w, h As Integer
        w = o_Width * 放大倍数 / 100
        h = o_Height * 放大倍数 / 100
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
        ' When the scaled image overflows an axis, that axis's offset is divided by 放大倍数/100,
        ' turning it into unscaled image pixels. Otherwise it stays in panel pixels. Example:
        ' width 2000 at 49% gives w = 980; (980 - 800)/2 = 90, and 90*100/49 becomes 184.
        If w >= Panel11.Width Or h >= Panel11.Height Then
            图片起始X = (w - Panel11.Width) / 2
            图片起始Y = (h - Panel11.Height) / 2
            If w >= Panel11.Width Then
                图片起始X = (图片起始X * 100) / 放大倍数
            End If
            If h >= Panel11.Height Then
                图片起始Y = (图片起始Y * 100) / 放大倍数
            End If

        Else
            图片起始X = (w - Panel11.Width) / 2
            图片起始Y = (h - Panel11.Height) / 2
        End If

    End Sub
    ''' <summary>
    ''' Raises the scale by two percentage points, capped at 400, and re-centres the image by the
    ''' same rules as ZoomIn.
    ''' </summary>
    Private Sub ZoomOut()
        Dim o_Width, o_Height As Integer
        If RoateCount = 0 Or RoateCount = 2 Then
            o_Width = ImgWidth
            o_Height = ImgHeight
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            o_Width = ImgHeight
            o_Height = ImgWidth
        End If
        放大倍数 = 放大倍数 + 2
        If 放大倍数 > 400 Then
            放大倍数 = 400
        End If
        Dim w, h As Integer
        w = o_Width * 放大倍数 / 100
        h = o_Height * 放大倍数 / 100
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
        If w >= Panel11.Width Or h >= Panel11.Height Then
            图片起始X = (w - Panel11.Width) / 2
            图片起始Y = (h - Panel11.Height) / 2
            If w >= Panel11.Width Then
                图片起始X = (图片起始X * 100) / 放大倍数
            End If
            If h >= Panel11.Height Then
                图片起始Y = (图片起始Y * 100) / 放大倍数
            End If
        Else
            图片起始X = (w - Panel11.Width) / 2
            图片起始Y = (h - Panel11.Height) / 2
        End If
    End Sub
    ''' <summary>
    ''' Steps RoateCount forward, wrapping 3 to 0, and updates 翻转角度 to match.
    ''' </summary>
    Private Sub RoatL()
        RoateCount = RoateCount + 1
        If RoateCount > 3 Then
            RoateCount = 0
        End If
        If RoateCount = 0 Then
            翻转角度 = 0
        ElseIf RoateCount = 1 Then
            翻转角度 = 90
        ElseIf RoateCount = 2 Then
            翻转角度 = 180
        ElseIf RoateCount = 3 Then
            翻转角度 = 270
        End If
        Dim w, h As Integer
        Dim nw, nh As Integer
        ' w and h are computed for the new orientation at the current scale.
        If RoateCount = 0 Or RoateCount = 2 Then
            w = ImgWidth * 放大倍数 / 100
            h = ImgHeight * 放大倍数 / 100
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            w = ImgHeight * 放大倍数 / 100
            h = ImgWidth * 放大倍数 / 100
        End If
        ' The two steps together shift X by w/2 - h/2 and Y by h/2 - w/2. Example: a 2000x1000
        ' image at 50% turning to RoateCount 1 gives w = 500 and h = 1000, so X moves by -250 and
        ' Y by +250.
        nw = 图片起始X - CInt(h / 2)
        nh = 图片起始Y - CInt(w / 2)
        图片起始X = nw + CInt(w / 2)
        图片起始Y = nh + CInt(h / 2)

    End Sub
    ''' <summary>
    ''' Same as RoatL, except RoateCount steps backward and wraps 0 to 3.
    ''' </summary>
    Private Sub RoatR()
        RoateCount = RoateCount - 1
        If RoateCount < 0 Then
            RoateCount = 3
        End If
        If RoateCount = 0 Then
            翻转角度 = 0
        ElseIf RoateCount = 1 Then
            翻转角度 = 90
        ElseIf RoateCount = 2 Then
            翻转角度 = 180
        ElseIf RoateCount = 3 Then
            翻转角度 = 270
        End If
        Dim w, h As Integer
        Dim nw, nh As Integer
        If RoateCount = 0 Or RoateCount = 2 Then
            w = ImgWidth * 放大倍数 / 100
            h = ImgHeight * 放大倍数 / 100
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            w = ImgHeight * 放大倍数 / 100
            h = ImgWidth * 放大倍数 / 100
        End If
        nw = 图片起始X - CInt(h / 2)
        nh = 图片起始Y - CInt(w / 2)
        图片起始X = nw + CInt(w / 2)
        图片起始Y = nh + CInt(h / 2)

    End Sub
    Private Sub CloseCamera()
        CloseDeviceA()
    End Sub
    Private Sub CloseCamera2()
        CloseDeviceB()
    End Sub
    ''' <summary>
    ''' Reads an 8-byte ID from the device and decodes it as gb2312. For either of the two listed
    ''' IDs, it picks h_dpi from a table keyed on w * h and on whether Config.A3orA4 is 0. Any other
    ''' ID or pixel count leaves h_dpi as the caller set it, which is why OpenCamera assigns a
    ''' default first.
    ''' </summary>
    Public Sub CalculateDPI(ByVal id As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim idSN As Byte() = New Byte(7) {}
        CAM_GetDevPID(id, idSN)
        DeviceVIDPID = Encoding.GetEncoding("gb2312").GetString(idSN)
        If (DeviceVIDPID = "0c456366") Then
            If Config.A3orA4 = 0 Then
                ' The match is on the product w * h, not on width and height separately, so any
                ' two modes with equal area get the same value.
                If w * h = 7990272 Then
                    h_dpi = 258
                ElseIf w * h = 5038848 Then
                    h_dpi = 205
                ElseIf w * h = 3145728 Then
                    h_dpi = 162
                ElseIf w * h = 2073600 Then
                    h_dpi = 152
                ElseIf w * h = 1920000 Then
                    h_dpi = 126
                ElseIf w * h = 1228800 Then
                    h_dpi = 101
                ElseIf w * h = 921600 Then
                    h_dpi = 101
                ElseIf w * h = 786432 Then
                    h_dpi = 81
                ElseIf w * h = 480000 Then
                    h_dpi = 64
                ElseIf w * h = 307200 Then
                    h_dpi = 51
                End If

            Else
                ' For a nonzero A3orA4, both device IDs use identical values.
                If w * h = 7990272 Then
                    h_dpi = 188
                ElseIf w * h = 5038848 Then
                    h_dpi = 150
                ElseIf w * h = 3145728 Then
                    h_dpi = 118
                ElseIf w * h = 2073600 Then
                    h_dpi = 111
                ElseIf w * h = 1920000 Then
                    h_dpi = 92
                ElseIf w * h = 1228800 Then
                    h_dpi = 74
                ElseIf w * h = 921600 Then
                    h_dpi = 74
                ElseIf w * h = 786432 Then
                    h_dpi = 59
                ElseIf w * h = 480000 Then
                    h_dpi = 46
                ElseIf w * h = 307200 Then
                    h_dpi = 37
                End If

            End If
        End If
        If (DeviceVIDPID = "0ac83370") Then
            If Config.A3orA4 = 0 Then
                If w * h = 7990272 Then
                    h_dpi = 265
                ElseIf w * h = 5038848 Then
                    h_dpi = 212
                ElseIf w * h = 3145728 Then
                    h_dpi = 167
                ElseIf w * h = 2073600 Then
                    h_dpi = 156
                ElseIf w * h = 1920000 Then
                    h_dpi = 130
                ElseIf w * h = 1228800 Then
                    h_dpi = 104
                ElseIf w * h = 921600 Then
                    h_dpi = 104
                ElseIf w * h = 786432 Then
                    h_dpi = 83
                ElseIf w * h = 480000 Then
                    h_dpi = 65
                ElseIf w * h = 307200 Then
                    h_dpi = 52
                End If

            Else
                If w * h = 7990272 Then
                    h_dpi = 188
                ElseIf w * h = 5038848 Then
                    h_dpi = 150
                ElseIf w * h = 3145728 Then
                    h_dpi = 118
                ElseIf w * h = 2073600 Then
                    h_dpi = 111
                ElseIf w * h = 1920000 Then
                    h_dpi = 92
                ElseIf w * h = 1228800 Then
                    h_dpi = 74
                ElseIf w * h = 921600 Then
                    h_dpi = 74
                ElseIf w * h = 786432 Then
                    h_dpi = 59
                ElseIf w * h = 480000 Then
                    h_dpi = 46
                ElseIf w * h = 307200 Then
                    h_dpi = 37
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the capture size, sets a default h_dpi from the pixel count, and lets CalculateDPI
    ''' override it for recognised devices. It then allocates the working buffers and bitmap, and
    ''' starts the main preview with callback_do. It returns whatever previewDeviceA returns.
    ''' </summary>
    Private Function OpenCamera(ByVal id As Integer, ByVal format As Integer, w As Integer, h As Integer) As Integer
        ImgWidth = w
        ImgHeight = h
        If ImgWidth * ImgHeight = 7990272 Then
            h_dpi = 258
            ' Items.Contains is checked before SelectedItem is read, so the 266 override applies
            ' only when that resolution is both listed and selected.
            If Me.ComboBox主头分辨率.Items.Contains("3672*2856") Then
                If Me.ComboBox主头分辨率.SelectedItem.ToString = "3672*2856" Then
                    h_dpi = 266
                End If
            End If

        ElseIf ImgWidth * ImgHeight = 5038848 Then
            h_dpi = 205
        ElseIf ImgWidth * ImgHeight = 3145728 Then
            h_dpi = 162
        ElseIf ImgWidth * ImgHeight = 2073600 Then
            h_dpi = 152
        ElseIf ImgWidth * ImgHeight = 1920000 Then
            h_dpi = 126
        ElseIf ImgWidth * ImgHeight = 1228800 Then
            h_dpi = 101
        ElseIf ImgWidth * ImgHeight = 921600 Then
            h_dpi = 101
        ElseIf ImgWidth * ImgHeight = 786432 Then
            h_dpi = 81
        ElseIf ImgWidth * ImgHeight = 480000 Then
            h_dpi = 64
        ElseIf ImgWidth * ImgHeight = 307200 Then
            h_dpi = 51
        End If
        CalculateDPI(id, ImgWidth, ImgHeight)

        ReDim CMP_SRC(ImgHeight * ImgWidth)
        ReDim CMP_BUF(ImgHeight * ImgWidth)
        ' mainBuf holds 31461696 bytes for the 7990272-pixel mode and 9600000 for the
        ' 1920000-pixel mode; every other mode gets exactly 3 bytes per pixel.
        If ImgHeight * ImgWidth = 7990272 Then
            ReDim mainBuf(31461695)
        ElseIf ImgHeight * ImgWidth = 1920000 Then
            ReDim mainBuf(9600000 - 1)
        Else
            ReDim mainBuf(ImgWidth * ImgHeight * 3 - 1)
        End If
        ReDim jiupian_buf_tmp(ImgHeight * ImgWidth)

        ' GetBmp is recreated as a 24bpp bitmap at the new capture size.
        GetBmp = New Bitmap(ImgWidth, ImgHeight, PixelFormat.Format24bppRgb)

        ' The delegate is stored before previewDeviceA receives it.
        callback = AddressOf callback_do
        bufo = getbuf(ImgWidth * ImgHeight * 3 - 1)
        Dim value As Integer = previewDeviceA(id, myMainCam.videoMode, ImgWidth, ImgHeight, callback)
        Return value
    End Function
    ''' <summary>
    ''' Starts the second preview with callback_do2. It leaves ImgWidth and ImgHeight alone, so the
    ''' view methods keep working in the main camera's dimensions.
    ''' </summary>
    Private Function OpenCamera2(ByVal id As Integer, ByVal format As Integer, w As Integer, h As Integer) As Integer
        callback2 = AddressOf callback_do2
        bufo2 = getbuf2(w * h * 3)
        ReDim secBuf(w * h * 3)
        Dim value2 As Integer = previewDeviceB(mySecCam.id, mySecCam.videoMode, w, h, callback2)
        Return value2
    End Function
    Private Sub jiupian(ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer)
        '处理图片左右裁边
        Dim ret As Integer = jiupian5_sub(ptr, jiupian_buf_tmp, return_val2, w, h, 裁边间隔, 10, 50, 40, 20)

        ' A result of 0 is treated as success. Each x is mirrored as w - raw * 裁边间隔 and each y is
        ' scaled as raw * 裁边间隔. Example: w = 1600 with an interval of 4 maps a raw point (100, 50)
        ' to (1200, 200).
        If ret = 0 Then
            For j As Integer = 0 To 9
                return_val(j * 4) = w - return_val2(j * 4) * 裁边间隔
                return_val(j * 4 + 1) = return_val2(j * 4 + 1) * 裁边间隔
                return_val(j * 4 + 2) = w - return_val2(j * 4 + 2) * 裁边间隔
                return_val(j * 4 + 3) = return_val2(j * 4 + 3) * 裁边间隔
            Next
            ' Only the first two corner groups are kept for the wise-shoot case.
            If isWiseShoot = True Then
                For j As Integer = 0 To 1
                    wiseShootCorners(j * 4) = w - return_val2(j * 4) * 裁边间隔
                    wiseShootCorners(j * 4 + 1) = return_val2(j * 4 + 1) * 裁边间隔
                    wiseShootCorners(j * 4 + 2) = w - return_val2(j * 4 + 2) * 裁边间隔
                    wiseShootCorners(j * 4 + 3) = return_val2(j * 4 + 3) * 裁边间隔
                Next
            End If

            ' pVal receives the 40 scaled values when isGetBmp, OtherType_AutoCut or isWiseShoot
            ' is set; otherwise it keeps its earlier contents.
            If isGetBmp = True Or OtherType_AutoCut = True Then
                For jj As Integer = 0 To 39
                    pVal(jj) = return_val(jj)
                Next
            End If
            If isWiseShoot = True Then
                For jj As Integer = 0 To 39
                    pVal(jj) = return_val(jj)
                Next
            End If
        Else
            ' On failure both corner arrays and the four bounds are zeroed; pVal is not touched.
            For jj As Integer = 0 To 39
                return_val2(jj) = 0
                return_val(jj) = 0
            Next
            x_max = 0
            x_min = 0
            y_max = 0
            y_min = 0
        End If
    End Sub
    ''' <summary>
    ''' num from 1 to 5 selects the block starting at 8*(num-1); any other value falls back to block
    ''' 0.
    ''' </summary>
    Private Sub getCutParameter(ByVal buf() As Integer, ByVal num As Integer)
        Dim blockStart As Integer = 0
        Dim dy, idx, dx As Integer
        Dim extreme As Integer
        If num = 1 Then
            blockStart = 0
        End If
        If num = 2 Then
            blockStart = 8
        End If
        If num = 3 Then
            blockStart = 16
        End If
        If num = 4 Then
            blockStart = 24
        End If
        If num = 5 Then
            blockStart = 32
        End If

        ' Each loop seeds extreme with the block's first x or y and compares it against itself
        ' first, so x_min, x_max, y_min and y_max are always written.
        extreme = buf(0 + blockStart)
        For idx = 0 + blockStart To 7 + blockStart Step 2
            If extreme >= buf(idx) Then
                extreme = buf(idx)
                x_min = extreme
            End If
        Next idx
        extreme = buf(0 + blockStart)
        For idx = 0 + blockStart To 7 + blockStart Step 2
            If extreme <= buf(idx) Then
                extreme = buf(idx)
                x_max = extreme
            End If
        Next idx
        extreme = buf(1 + blockStart)
        For idx = 1 + blockStart To 7 + blockStart Step 2
            If extreme >= buf(idx) Then
                extreme = buf(idx)
                y_min = extreme
            End If
        Next idx
        extreme = buf(1 + blockStart)
        For idx = 1 + blockStart To 7 + blockStart Step 2
            If extreme <= buf(idx) Then
                extreme = buf(idx)
                y_max = extreme
            End If
        Next idx
        ' dy is taken as y0 - y1 so that a rise on screen, where y grows downward, counts as
        ' positive. Example: points (100,200) and (300,100) give dy = 100 and dx = 200; Atan(0.5)
        ' = 0.4636 rad, and with 3.14 this converts to about 26.6 degrees.
        dy = buf(1 + blockStart) - buf(3 + blockStart)
        dx = buf(2 + blockStart) - buf(0 + blockStart)
        角度 = Math.Atan(dy / dx)
        角度 = 角度 * 180 / 3.14

        ' Side lengths come from pVal, not buf. Above 45 degrees, the distance from point 0 to
        ' point 1 becomes the height and from point 0 to point 3 the width; otherwise the two
        ' swap.
        If 角度 > 45 Then
            last_h = Math.Sqrt(Math.Pow(Math.Abs(pVal(3 + blockStart) - pVal(1 + blockStart)), 2) + Math.Pow(Math.Abs(pVal(2 + blockStart) - pVal(0 + blockStart)), 2))
            last_w = Math.Sqrt(Math.Pow(Math.Abs(pVal(7 + blockStart) - pVal(1 + blockStart)), 2) + Math.Pow(Math.Abs(pVal(6 + blockStart) - pVal(0 + blockStart)), 2))
        Else
            last_w = Math.Sqrt(Math.Pow(Math.Abs(pVal(3 + blockStart) - pVal(1 + blockStart)), 2) + Math.Pow(Math.Abs(pVal(2 + blockStart) - pVal(0 + blockStart)), 2))
            last_h = Math.Sqrt(Math.Pow(Math.Abs(pVal(7 + blockStart) - pVal(1 + blockStart)), 2) + Math.Pow(Math.Abs(pVal(6 + blockStart) - pVal(0 + blockStart)), 2))
        End If

        ' An angle above 45 is shifted by 270; for example, 60 becomes 330.
        If 角度 > 45 Then
            角度 = 角度 + 270
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke queues TakePhoto1 on the form's UI thread and returns immediately.
    ''' </summary>
    Public Sub TakePhoto()
        BeginInvoke(New EventHandler(AddressOf TakePhoto1), Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Invoke blocks the caller until TakePhoto2 has finished on the UI thread.
    ''' </summary>
    Public Sub SecCamTakePhoto()
        Invoke(New EventHandler(AddressOf TakePhoto2), Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Like TakePhoto, this queues CutBMP on the UI thread without waiting.
    ''' </summary>
    Public Sub CutBitmap()
        BeginInvoke(New EventHandler(AddressOf CutBMP), Me, EventArgs.Empty)
    End Sub
End Class
