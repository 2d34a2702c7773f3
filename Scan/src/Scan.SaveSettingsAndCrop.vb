' Saves the scanner settings, keeps the output folder in the current user's registry, and turns
' the area the user selected on the main camera frame into an output file. AreaTakePhoto runs the
' frame through one of these color paths: 8-bit indexed, thresholded 8-bit indexed, background
' removal, or the frame as is. It then crops the frame, optionally checks direction and adds a
' watermark, and hands the page to merging, to the multi-page PDF, or to a single file saved in
' the chosen format. GetSuffix and UpdateSuffix format and advance the counter stored in
' Config.命名后缀, which mode 1 file names use. TextBox文件目录 holds the output folder: ReadRegistry2
' fills it and the save paths read it.
Imports System.Math
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Data
Imports System.Drawing.Printing
Imports System.Management
Imports System.Text
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Config field is written as text under one key, so whatever reads the file back must
    ''' parse the same strings, for example CStr of a Boolean gives "True" or "False".
    ''' </summary>
    Public Sub setConfigParameter()

        Dim myConfigFile As String
        ' All settings go to WHOFFICESET.ini in My Documents, under section "SET".
        myConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + IO.Path.DirectorySeparatorChar + "WHOFFICESET.ini"

        WritePrivateProfileString("SET", "ImgIndex", CStr(Config.图像序号), myConfigFile)
        WritePrivateProfileString("SET", "FileIndex", CStr(Config.文件格式Index), myConfigFile)
        WritePrivateProfileString("SET", "ColorIndex", CStr(Config.颜色格式Index), myConfigFile)
        WritePrivateProfileString("SET", "WaterString", Config.水印内容, myConfigFile)
        WritePrivateProfileString("SET", "FontIndex", CStr(Config.字体Index), myConfigFile)
        WritePrivateProfileString("SET", "WaterColor", CStr(Config.水印颜色选择Index), myConfigFile)
        WritePrivateProfileString("SET", "OffSetX", CStr(Config.水印偏移X), myConfigFile)
        WritePrivateProfileString("SET", "OffSetY", CStr(Config.水印偏移Y), myConfigFile)
        WritePrivateProfileString("SET", "FontSize", CStr(Config.fontsize), myConfigFile)
        WritePrivateProfileString("SET", "Alpa", CStr(Config.alpa), myConfigFile)
        WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, myConfigFile)

        ' RoateCount is copied into Config first, so the saved rotation and the in-memory Config
        ' agree after the call.
        Config.RotateDir = RoateCount
        WritePrivateProfileString("SET", "RotateDir", CStr(Config.RotateDir), myConfigFile)
        WritePrivateProfileString("SET", "isQrCheck", CStr(Config.isQrCheck), myConfigFile)
        WritePrivateProfileString("SET", "PrintType", CStr(Config.PrintType), myConfigFile)
        WritePrivateProfileString("SET", "isAddMark", CStr(Config.isAddMark), myConfigFile)
        WritePrivateProfileString("SET", "isCheckDir", CStr(Config.isCheckDir), myConfigFile)
        WritePrivateProfileString("SET", "PdfEncrypt", CStr(Config.PdfEncrypt), myConfigFile)
        WritePrivateProfileString("SET", "addSound", CStr(Config.addSound), myConfigFile)
        WritePrivateProfileString("SET", "IsAddTime", CStr(Config.是否添加时间), myConfigFile)

        WritePrivateProfileString("SET", "secCamTop", CStr(Config.secCamTop), myConfigFile)
        WritePrivateProfileString("SET", "secCamLeft", CStr(Config.secCamLeft), myConfigFile)
        WritePrivateProfileString("SET", "brightness", CStr(Config.亮度值), myConfigFile)
        WritePrivateProfileString("SET", "exposure", CStr(Config.曝光值), myConfigFile)
        WritePrivateProfileString("SET", "AutoExposure", CStr(Config.是否自动曝光), myConfigFile)

        WritePrivateProfileString("SET", "NameType", CStr(Config.命名方式), myConfigFile)
        ' The substitution changes Config itself, not just the written value, so an empty rule
        ' stays "NULL" in memory after saving.
        If Config.命名规则 = "" Then
            Config.命名规则 = "NULL"
        End If
        WritePrivateProfileString("SET", "NameRule", Config.命名规则, myConfigFile)
        ' Writing "0001" back into Config keeps later CInt calls in GetSuffix and UpdateSuffix
        ' from seeing an empty string; CInt("0001") gives 1.
        If Config.命名后缀 = "" Then
            Config.命名后缀 = "0001"
        End If
        WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, myConfigFile)

        WritePrivateProfileString("SET", "iscorrect", CStr(Config.是否纠偏), myConfigFile)
        WritePrivateProfileString("SET", "ismorecut", CStr(Config.是否多图裁剪), myConfigFile)
        WritePrivateProfileString("SET", "isDelBackCol", CStr(Config.isDelBackCol), myConfigFile)
        WritePrivateProfileString("SET", "ImgQuality", CStr(Config.图像质量), myConfigFile)
        WritePrivateProfileString("SET", "A3orA4", CStr(Config.A3orA4), myConfigFile)

    End Sub
    Function ReadRegistry() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Picks the output folder for TextBox文件目录 from the value savepath under HKCU\ljbpathconfig,
    ''' and falls back to savefolder when needed. There are three cases: no key, a key with a stored
    ''' path, and a key with no values. The first and last write savefolder back to the registry.
    ''' The chosen folder is created if it is missing.
    ''' </summary>
    Function ReadRegistry2(ByVal savefolder As String) As Boolean
        Dim SubRegistryKey As Microsoft.Win32.RegistryKey

        Dim MyReg As Microsoft.Win32.RegistryKey
        SubRegistryKey = My.Computer.Registry.CurrentUser
        ' Opened writable because the missing-key and empty-key branches store savefolder into it.
        MyReg = SubRegistryKey.OpenSubKey("ljbpathconfig", True)
        If MyReg Is Nothing Then
            If Dir(savefolder) = "" Then
                System.IO.Directory.CreateDirectory(savefolder)
            End If
            TextBox文件目录.Text = savefolder
            MyReg = SubRegistryKey.CreateSubKey("ljbpathconfig")
            MyReg.SetValue("savepath", TextBox文件目录.Text)
        Else
            ' The stored path is kept only when its drive letter is one of the machine's current
            ' logical drives, so a path on a removed drive falls back to savefolder without
            ' touching the registry.
            If MyReg.ValueCount > 0 Then

                Dim obj As Object = MyReg.GetValue("savepath")
                ' The drive prefix runs up to and including the first path separator, e.g. "D:\data"
                ' gives "D:\", matching the form GetLogicalDrives returns. A path with no
                ' backslash gives "", which matches no drive and so falls back to savefolder.
                Dim littlepath As Integer = obj.ToString().IndexOf(IO.Path.DirectorySeparatorChar)
                Dim diskstr As String = obj.ToString().Substring(0, littlepath + 1)
                Dim diskexit As Boolean = False
                Dim drives As String() = System.IO.Directory.GetLogicalDrives()
                ' The comparison is exact and case-sensitive, so "d:\" would not match "D:\" and
                ' would fall back as well.
                For i As Integer = 0 To drives.Length - 1
                    If drives(i) = diskstr Then
                        diskexit = True
                        Exit For
                    End If
                Next
                If Not diskexit Then
                    TextBox文件目录.Text = savefolder
                Else
                    TextBox文件目录.Text = obj.ToString()
                End If
                ' Whichever folder was chosen, CreateDirectory also builds any missing parent
                ' folders along its path.
                If Dir(TextBox文件目录.Text) = "" Then
                    System.IO.Directory.CreateDirectory(TextBox文件目录.Text)
                End If
            Else
                ' A key that exists but holds no values is treated like a fresh install:
                ' savefolder is used and stored.
                If Dir(savefolder) = "" Then
                    System.IO.Directory.CreateDirectory(savefolder)
                End If
                TextBox文件目录.Text = savefolder
                MyReg.SetValue("savepath", TextBox文件目录.Text)
            End If
        End If
        ' All three branches leave MyReg set, either opened or created, before this close.
        MyReg.Close()
        Return True
    End Function
    Function WriteRegistry() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Stores the folder currently in TextBox文件目录 under the same key and value name that
    ''' ReadRegistry2 reads back on the next start.
    ''' </summary>
    Function WriteRegistry2() As Boolean
        Dim SubRegistryKey As Microsoft.Win32.RegistryKey
        Dim MyReg As Microsoft.Win32.RegistryKey
        SubRegistryKey = My.Computer.Registry.CurrentUser
        MyReg = SubRegistryKey.OpenSubKey("ljbpathconfig", True)
        MyReg.SetValue("savepath", TextBox文件目录.Text)
        MyReg.Close()
        Return True
    End Function
    ''' <summary>
    ''' Toggles crop mode and does nothing while the main camera is closed. Entering the mode resets
    ''' the selection and swaps the cursor. Leaving it restores the default cursor. In both cases
    ''' bm_缓存 is recreated at the size the new mode uses.
    ''' </summary>
    Private Sub ToolStripButton裁剪_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton裁剪.Click
        If isOpenMainCam = False Then
            Return
        End If
        If isCut = False Then
            isCut = True
            If bm_缓存 IsNot Nothing Then
                bm_缓存.Dispose()
            End If
            ' In crop mode the buffer matches Panel11's client size, so a selection drawn over the
            ' panel maps one to one onto it.
            bm_缓存 = New Bitmap(Panel11.Width, Panel11.Height)
            ' The selection starts as a 1 by 1 rectangle at the origin rather than an empty one.
            point1_rec.X = 0
            point1_rec.Y = 0
            point2_rec.X = 1
            point2_rec.Y = 1
            RcDraw.Width = 1
            RcDraw.Height = 1
            ' The cursor file is loaded from the Cursors folder next to the executable; a missing
            ' file makes the Cursor constructor throw.
            myCursor = New Cursor(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "Cursors" & IO.Path.DirectorySeparatorChar & "cross_il.cur")
            Me.Cursor = myCursor

        Else
            isCut = False
            Me.Cursor = Cursors.Default
            If bm_缓存 IsNot Nothing Then
                bm_缓存.Dispose()
            End If
            ' Outside crop mode the buffer is a quarter of the frame in each direction, e.g. a
            ' 2592 by 1944 frame gives 648 by 486.
            bm_缓存 = New Bitmap(CInt(图片宽度 / 4), CInt(图片高度 / 4))
        End If
    End Sub
    ''' <summary>
    ''' Builds one page from the selected area of the current frame and then routes it. With image
    ''' merging checked it goes to 合并拍照. Otherwise it is named, offered to the multi-page PDF, and
    ''' saved in the chosen file type. It is then listed with a thumbnail, and the counter advances
    ''' and the sound plays. The multi-page return at the existing comment is the one path that
    ''' skips the final steps.
    ''' </summary>
    Private Sub AreaTakePhoto()
        ' The four entries of re are taken as two opposite corners, so they may arrive in any
        ' order and are normalised below.
        Dim i_minx As Integer = re(0)
        Dim i_miny As Integer = re(1)
        Dim i_maxx As Integer = re(2)
        Dim i_maxy As Integer = re(3)
        ' A selection dragged right to left or bottom to top has its corners swapped. Equal
        ' corners get a default span of 32 pixels.
        If i_maxx < i_minx Then
            Dim iw As Integer = i_minx
            Dim ie As Integer = i_maxx
            i_maxx = iw
            i_minx = ie
        ElseIf i_maxx = i_minx Then
            i_maxx = i_minx + 32
        End If
        If i_maxy < i_miny Then

            Dim iw As Integer = i_miny
            Dim ie As Integer = i_maxy
            i_maxy = iw
            i_miny = ie
        ElseIf i_maxy = i_miny Then
            i_maxy = i_miny + 32
        End If
        ' Both sides are rounded down to a multiple of 4, e.g. a width of 203 becomes 200. A side
        ' that rounds to 0, such as 3, becomes 64.
        Dim i_width As Integer = i_maxx - i_minx
        Dim i_height As Integer = i_maxy - i_miny
        i_width = i_width \ 4
        i_width = i_width * 4
        i_height = i_height \ 4
        i_height = i_height * 4
        If i_width = 0 Then
            i_width = 64
        End If
        If i_height = 0 Then
            i_height = 64
        End If
        ' Index 1 of ComboBox颜色格式 runs toGray8Bit on mainBuf in place. The buffer is then wrapped
        ' as an 8bpp indexed bitmap with a stride of 图片宽度, one byte per pixel, and given the
        ' palette from GetPalette.
        If ComboBox颜色格式.SelectedIndex = 1 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            Dim bm As New System.Drawing.Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
            bm.Palette = GetPalette()
            CAM1_img = CType(bm.Clone(), Bitmap)
            bm.Dispose()
        ElseIf ComboBox颜色格式.SelectedIndex = 2 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            Dim thre As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
            toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, thre)
            Dim bm As New System.Drawing.Bitmap(图片宽度, 图片高度, 图片宽度, System.Drawing.Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
            bm.Palette = GetPalette()
            CAM1_img = CType(bm.Clone(), Bitmap)
            bm.Dispose()
        ElseIf Config.isDelBackCol = True Then
            DelBackColor2(mainBuf, 图片宽度, 图片高度)
            ' The bitmap is a copy of mainBuf, at 3 bytes per pixel.
            CAM1_img = CopyBitmap24(图片宽度, 图片高度, 图片宽度 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
            If GetBmp IsNot Nothing Then
                GetBmp.Dispose()
            End If
        Else
            ' Without a color conversion or background removal the frame bitmap GetBmp is used
            ' directly, and it is disposed later through CAM1_img.
            CAM1_img = GetBmp
        End If

        ' A plain bitmap: libgdiplus 6.1 aborts in RotateFlip (CheckDirection) on a drawn-on 24-bit one.
        Dim docBMP As New System.Drawing.Bitmap(i_width, i_height)
        Dim gr As Graphics = Graphics.FromImage(docBMP)
        Dim rec As New Rectangle(i_minx, i_miny, i_width, i_height)
        ' This overload copies only the source rectangle rec from CAM1_img to the origin of
        ' docBMP, which performs the crop.
        gr.DrawImage(CAM1_img, 0, 0, rec, GraphicsUnit.Pixel)
        gr.Dispose()
        ' Only the value 1 of Config.isCheckDir runs CheckDirection; any other value skips it.
        If Config.isCheckDir = 1 Then
            CheckDirection(docBMP)
        End If
        If myMainCam.isWaterMark Then
            ' ConfigWaterMark returns a bitmap that replaces docBMP, and all later steps use the
            ' returned one.
            docBMP = ConfigWaterMark(docBMP)
        End If

        If (Me.CheckBox图像合并.Checked = True) Then
            合并拍照(docBMP)
            CAM1_img.Dispose()
            docBMP.Dispose()
        Else
            ' namenum is computed for every mode, but only modes 1 and 3 put it into the name.
            Dim namenum As String = ""
            namenum = GetSuffix()
            Dim snapfilepath As String = ""
            Dim name As String = ""
            ' Mode 1 joins the rule and the padded counter, e.g. rule "A" and counter 7 with a
            ' four-character suffix box give "A_0007".
            If Config.命名方式 = 1 Then
                If Config.命名规则 = "" Then
                    name = namenum
                Else
                    name = Config.命名规则 & "_" & namenum
                End If

            ElseIf Config.命名方式 = 2 Then

                ' Mode 2 uses the time to the second, so two shots within the same second get the
                ' same name.
                name = Format(Now, "yyyyMMddHHmmss")
            ElseIf Config.命名方式 = 3 Then

                ' The first shot of a barcode uses it as is. Repeats of the same code get _1, _2
                ' and so on. Each code keeps its own count.
                name = BarCodeStr
                If name <> "" Then
                    If Not BarCounts.ContainsKey(name) Then
                        BarCounts(name) = 0
                    Else
                        BarCounts(name) += 1
                        namenum = CStr(BarCounts(name))
                        name = name & "_" & namenum
                    End If
                Else
                    ' With no barcode read, a timestamp down to milliseconds is used instead.
                    name = Format(Now, "yyyyMMddHHmmssfff")
                End If

                ' When FindChar returns True for the name, it is replaced by a seconds timestamp.
                If FindChar(name) Then
                    name = Format(Now, "yyyyMMddHHmmss")
                End If
            ElseIf Config.命名方式 = 4 Then

                ' The name dialog opens only when neither WiseShoot nor TimingShot is visible.
                ' While one of them is shown, the last FileNameStr is reused, and an empty one
                ' becomes a timestamp.
                If Not WiseShoot.Visible And Not TimingShot.Visible Then
                    InputFileName.ShowDialog()
                End If

                name = InputFileName.FileNameStr
                If name = "" Then
                    name = Format(Now, "yyyyMMddHHmmss")
                End If
            End If

            ' The DPI is set before multiPDFpPro so the JPEG it writes for the PDF page carries
            ' h_dpi.
            If docBMP IsNot Nothing Then
                docBMP.SetResolution(h_dpi, h_dpi)
            End If
            multiPDFpPro(name, docBMP)
            ' When multi-page PDF mode is on and source images are not kept, the page goes only
            ' into the PDF. This return skips UpdateSuffix (完成 in MultiPDFDlg advances the counter
            ' when it finishes the file), and it also skips the shutter sound.
            If Not (Me.CheckBox保留素材.Checked) And multiPDFCombine Then
                docBMP.Dispose()
                CAM1_img.Dispose()
                Return
            End If

            Dim nameruler2 As String = ""
            ' The file type index picks the extension and writer: 0 is BMP, 1 JPEG, 2 TIFF, 3 PDF,
            ' 4 PNG, 5 GIF. Any other index saves nothing, and snapfilepath stays empty.
            If ComboBox文件类型.SelectedIndex = 1 Then
                nameruler2 = ".jpg"
                name = name & nameruler2

                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                Dim objEncoderParameters As New System.Drawing.Imaging.EncoderParameters()
                ' JPEG quality comes from Config.图像质量 and is passed as a Long, as the Quality
                ' encoder parameter expects.
                objEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Config.图像质量))
                Dim arrayICI As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                Dim ICI As System.Drawing.Imaging.ImageCodecInfo = Nothing
                ' The loop keeps the last encoder whose MIME type is image/jpeg.
                For Each enc As System.Drawing.Imaging.ImageCodecInfo In arrayICI
                    If enc.MimeType = "image/jpeg" Then
                        ICI = enc
                    End If
                Next
                If snapfilepath <> "" Or ICI IsNot Nothing Then
                    docBMP.SetResolution(h_dpi, h_dpi)
                    docBMP.Save(snapfilepath, ICI, objEncoderParameters)
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                nameruler2 = ".bmp"
                name = name & nameruler2
                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                docBMP.SetResolution(h_dpi, h_dpi)

                docBMP.Save(snapfilepath, System.Drawing.Imaging.ImageFormat.Bmp)
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                nameruler2 = ".tif"
                name = name & nameruler2
                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                docBMP.SetResolution(h_dpi, h_dpi)
                docBMP.Save(snapfilepath, System.Drawing.Imaging.ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                ' For PDF the page goes through 导出PDF函数 to the file path, and PdfEncrypt is then
                ' called on that same file.
                nameruler2 = ".pdf"
                name = name & nameruler2
                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                导出PDF函数(snapfilepath, docBMP)
                PdfEncrypt(snapfilepath)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                nameruler2 = ".png"
                name = name & nameruler2
                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                docBMP.SetResolution(h_dpi, h_dpi)
                docBMP.Save(snapfilepath, System.Drawing.Imaging.ImageFormat.Png)
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                nameruler2 = ".gif"
                name = name & nameruler2
                snapfilepath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & name
                docBMP.SetResolution(h_dpi, h_dpi)
                docBMP.Save(snapfilepath, System.Drawing.Imaging.ImageFormat.Gif)
            End If


            ' With CheckBoxQR checked, the text GetQRString returns for the page is put into
            ' qr.TextBox1 and the window is brought forward.
            If CheckBoxQR.Checked Then
                qr.TextBox1.Text = GetQRString(docBMP)
                qr.Show()
                qr.Focus()
            End If

            ' Any failure while making the thumbnail or list entry is swallowed, so the file on
            ' disk stays saved even if it is not listed.
            Try
                Dim thumbmp As Bitmap = GenThumbnail(docBMP)
                Me.ImageList1.Images.Add(thumbmp)

                ' The new item's image index is the item count before adding, which lines up with
                ' the thumbnail just appended to ImageList1 as long as the two lists grow
                ' together.
                Me.ListView1.Items.Add(name, Me.ListView1.Items.Count)
                ' The item's Name holds the full saved path, and the visible text is the file name
                ' only.
                Me.ListView1.Items.Item(Me.ListView1.Items.Count - 1).Name = snapfilepath

                Me.ListView1.Items.Item(Me.ListView1.Items.Count - 1).EnsureVisible()
            Catch ex As Exception
            End Try
            docBMP.Dispose()
            ' isCopy is a one-shot flag: the saved file is passed to CopyToPrint once and the flag
            ' is cleared.
            If isCopy Then
                printpath = snapfilepath
                CopyToPrint(snapfilepath)
                isCopy = False
            End If
            If isOpenMainCam Then
                Me.Cursor = Cursors.Default
            End If
        End If
        ' UpdateSuffix runs after both the merge and the single-file paths, so mode 1 counters
        ' advance for merged pages too.
        CAM1_img.Dispose()
        UpdateSuffix()
        ' The sound plays only when Config.addSound is 1 and snap.wav exists beside the
        ' executable.
        If Config.addSound = 1 Then
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "snap.wav") Then
                My.Computer.Audio.Play(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & "snap.wav")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the counter from Config.命名后缀. In mode 1 it is left-padded with zeros to the length
    ''' of TextBox后缀's text, from 1 to 7 characters, e.g. a length of 5 and a counter of 42 give
    ''' "00042". Other modes get the plain number.
    ''' </summary>
    Public Function GetSuffix() As String
        Dim nam As Integer = 0
        Dim sufstr As String = ""
        ' CInt drops any existing leading zeros, so "0042" becomes 42 before being padded again.
        nam = CInt(Config.命名后缀)
        sufstr = CStr(nam)
        If Config.命名方式 = 1 Then
            ' A number with at least as many digits as the box length matches no band and is
            ' returned unpadded, e.g. a length of 3 and 1234 give "1234".
            If TextBox后缀.Text.Length = 1 Then
                sufstr = CStr(nam)
            End If
            If TextBox后缀.Text.Length = 2 Then

                If nam > 0 And nam < 10 Then
                    sufstr = "0" & nam
                End If
            End If
            If TextBox后缀.Text.Length = 3 Then
                If nam > 0 And nam < 10 Then
                    sufstr = "00" & nam
                End If
                If nam >= 10 And nam < 100 Then
                    sufstr = "0" & nam
                End If
            End If

            If TextBox后缀.Text.Length = 4 Then
                If nam > 0 And nam < 10 Then
                    sufstr = "000" & nam
                End If
                If nam >= 10 And nam < 100 Then
                    sufstr = "00" & nam
                End If
                If nam >= 100 And nam < 1000 Then
                    sufstr = "0" & nam
                End If
            End If
            If TextBox后缀.Text.Length = 5 Then
                If nam > 0 And nam < 10 Then
                    sufstr = "0000" & nam
                End If
                If nam >= 10 And nam < 100 Then
                    sufstr = "000" & nam
                End If
                If nam >= 100 And nam < 1000 Then
                    sufstr = "00" & nam
                End If
                If nam >= 1000 And nam < 10000 Then
                    sufstr = "0" & nam
                End If
            End If
            If TextBox后缀.Text.Length = 6 Then
                If nam > 0 And nam < 10 Then
                    sufstr = "00000" & nam
                End If
                If nam >= 10 And nam < 100 Then
                    sufstr = "0000" & nam
                End If
                If nam >= 100 And nam < 1000 Then
                    sufstr = "000" & nam
                End If
                If nam >= 1000 And nam < 10000 Then
                    sufstr = "00" & nam
                End If
                If nam >= 10000 And nam < 100000 Then
                    sufstr = "0" & nam
                End If
            End If
            If TextBox后缀.Text.Length = 7 Then
                If nam > 0 And nam < 10 Then
                    sufstr = "000000" & nam
                End If
                If nam >= 10 And nam < 100 Then
                    sufstr = "00000" & nam
                End If
                If nam >= 100 And nam < 1000 Then
                    sufstr = "0000" & nam
                End If
                If nam >= 1000 And nam < 10000 Then
                    sufstr = "000" & nam
                End If
                If nam >= 10000 And nam < 100000 Then
                    sufstr = "00" & nam
                End If
                If nam >= 100000 And nam < 1000000 Then
                    sufstr = "0" & nam
                End If
            End If
        End If
        Return sufstr
    End Function
    ''' <summary>
    ''' Advances the mode 1 counter by one and re-pads it. The padding width is taken from TextBox后缀
    ''' as it stood before this update, e.g. "0009" becomes "0010". The width can grow: "9" becomes
    ''' "10", and a later call then pads to two characters.
    ''' </summary>
    Public Sub UpdateSuffix()
        If Config.命名方式 = 1 Then
            Dim nam As Integer = CInt(Config.命名后缀)
            nam = nam + 1
            ' The bare incremented number is stored first because GetSuffix reads Config.命名后缀 as
            ' its input.
            Config.命名后缀 = CStr(nam)

            Dim namestr As String = GetSuffix()

            Config.命名后缀 = namestr
            ' Writing the padded text back into TextBox后缀 fixes the width that the next GetSuffix
            ' call uses.
            TextBox后缀.Text = Config.命名后缀

        End If
    End Sub
    ''' <summary>
    ''' Adds one page to the running multi-page PDF and returns at once when multiPDFCombine is off.
    ''' The first page, when thePdfCount is 0, starts a new PDF named after namestr in the output
    ''' folder and lists it. Every page is then written to a JPEG and added. The MultiPDFDlg preview
    ''' is redrawn with the new page count.
    ''' </summary>
    Public Sub multiPDFpPro(ByVal namestr As String, ByVal bm As Bitmap)
        If multiPDFCombine = False Then
            Return
        End If

        If thePdfCount = 0 Then
            multiPDFpath = TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & namestr & ".pdf"

            Dim newPtr As Byte()
            ' The path is handed to pdf_start as gb2312 bytes rather than as a .NET string.
            newPtr = System.Text.Encoding.GetEncoding("gb2312").GetBytes(TextBox文件目录.Text & IO.Path.DirectorySeparatorChar & namestr & ".pdf")
            pdf_start(newPtr)
            Try
                Dim thumbmp As Bitmap = GenThumbnail(bm)
                Me.ImageList1.Images.Add(thumbmp)

                Me.ListView1.Items.Add(namestr & ".pdf", Me.ListView1.Items.Count)
                Me.ListView1.Items.Item(Me.ListView1.Items.Count - 1).Name = multiPDFpath

                Me.ListView1.Items.Item(Me.ListView1.Items.Count - 1).EnsureVisible()
            Catch ex As Exception
            End Try
        End If

        ' Every page reuses the same pdf.jpg in My Documents, which is overwritten before it is
        ' passed to pdf_addPage.
        Dim snapfilepath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & IO.Path.DirectorySeparatorChar & "pdf.jpg"
        Dim objEncoderParameters As New System.Drawing.Imaging.EncoderParameters()
        objEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Config.图像质量))
        Dim arrayICI As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        Dim ICI As System.Drawing.Imaging.ImageCodecInfo = Nothing
        ' As in AreaTakePhoto, the last image/jpeg encoder is used, with quality from Config.图像质量.
        For Each enc As System.Drawing.Imaging.ImageCodecInfo In arrayICI
            If enc.MimeType = "image/jpeg" Then
                ICI = enc
            End If
        Next
        bm.SetResolution(h_dpi, h_dpi)
        bm.Save(snapfilepath, ICI, objEncoderParameters)
        Dim newPtr2 As Byte()
        newPtr2 = System.Text.Encoding.GetEncoding("gb2312").GetBytes(snapfilepath)
        pdf_addPage(newPtr2)
        ' thePdfCount is raised only after the page is added, so it equals the number of pages
        ' added so far and is the number drawn on the preview.
        thePdfCount += 1

        If backGroupBmp IsNot Nothing Then
            backGroupBmp.Dispose()
        End If
        ' The preview is a quarter-size copy of the page, and the previous preview bitmap is
        ' disposed before it is replaced.
        backGroupBmp = New Bitmap(CInt(bm.Width / 4), CInt(bm.Height / 4))
        Dim gr2 As Graphics = Graphics.FromImage(backGroupBmp)

        gr2.DrawImage(bm, 0, 0, CInt(bm.Width / 4), CInt(bm.Height / 4))
        Dim fnFont As New Font("黑体", 32) '创建Font对象
        Dim fbSolidBrush As New SolidBrush(Color.Red)
        ' The label position comes from PictureBox1's size, not the preview bitmap's, e.g. a 400
        ' by 300 box places it at 168, 150.
        Dim pfPoint As New PointF(CSng(MultiPDFDlg.PictureBox1.Width / 2 - 32), CSng(MultiPDFDlg.PictureBox1.Height / 2)) '创建PointF对象
        gr2.DrawString(CStr(thePdfCount), fnFont, fbSolidBrush, pfPoint)
        gr2.Dispose()
        fnFont.Dispose()
        fbSolidBrush.Dispose()
        MultiPDFDlg.PictureBox1.BackgroundImage = backGroupBmp
    End Sub
    ''' <summary>
    ''' When background removal is on, the path is passed to DelBackColor as gb2312 bytes and the
    ''' file at that path is loaded again as the result. Otherwise tbmp is returned unchanged.
    ''' </summary>
    Public Function Delete_BackColor(ByVal path As String, ByVal tbmp As Bitmap) As Bitmap
        If Config.isDelBackCol Then
            Dim newPtr As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(path)
            DelBackColor(newPtr)
            ' The file is read whole into a memory stream, which the bitmap keeps for as long as it lives.
            tbmp = CType(Bitmap.FromStream(New MemoryStream(File.ReadAllBytes(path)), False), Bitmap)
        End If
        Return tbmp
    End Function
End Class
