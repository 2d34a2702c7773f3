' Loads the scanner form's settings from an INI file named WHOFFICESET.ini in the user's Documents
' folder, always under section SET, and copies each value into the shared Config object and into
' the watermark object or the matching form controls. Each key is read with
' GetPrivateProfileString. When a key is missing, a default is chosen and written back with
' WritePrivateProfileString. When a key is present, it is parsed, clamped where a range applies,
' and then applied. If the file does not exist, every default is assigned in one block and all
' keys are written, which creates the file. The watermark defaults are set before any key is read
' because several fallbacks copy from them.
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Call this before the form needs Config, since this method is where Config and the related
  ''' controls get their values. A present but non-numeric value for an integer key makes CInt
  ''' throw, and nothing here catches it.
  ''' </summary>
  Public Sub getConfigParameter()
    '从配置文件中获取配置信息
    Dim strFilename As String
    ' Fixed-size text buffer that GetPrivateProfileString fills for every key, reused from one
    ' read to the next.
    Dim temp As String
    ' Number of characters the API copied into temp, which is 0 when the key is missing.
    Dim result As Integer
    Dim strPart As String
    ' Environment.SpecialFolder.Personal is the user's Documents folder, so each Windows user has
    ' a separate settings file.
    strFilename = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & _
                                      IO.Path.DirectorySeparatorChar & "WHOFFICESET.ini"
    '判断配置文件是否存在 
    If System.IO.File.Exists(strFilename) = True Then
        '存在则读取设置信息
      ComboBox文件类型.SelectedIndex = 0
      ' Watermark and combo defaults are reset in both branches, so a missing key falls back to
      ' these values rather than to values left over from an earlier call.
      ComboBox颜色格式.SelectedIndex = 0
      mWaterMark.水印内容 = "WaterMark"
      mWaterMark.字体Index = 0
      mWaterMark.colorIndex = 0
      mWaterMark.offsetX = 0
      mWaterMark.offsetY = 0
      mWaterMark.isAddTime = False
      mWaterMark.alpa = 255
      mWaterMark.fontsize = 50
      ' Pads temp to 256 spaces so the API has room to write into it. Values longer than 255
      ' characters come back truncated, because the API needs one slot for the terminating null.
      temp = LSet(temp, 256)
      ' An empty default means a missing key, or a key with an empty value, returns 0 characters,
      ' and the If below uses that to detect it.
      result = GetPrivateProfileString("SET", "ImgIndex", "", temp, Len(temp), strFilename)
      ' Missing key: keep the default and write it back, so the file ends up holding a complete
      ' set of keys.
      If result = 0 Then
        Config.图像序号 = 0
        WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, strFilename)
      Else
        ' The API writes the value and then a Chr(0), leaving the padding after it. For example,
        ' if the value is "75", InStr finds the null at position 3 and Left keeps the first 2
        ' characters, "75".
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.图像序号 = CInt(strPart)
        If Config.图像序号 < 0 Then      '如果序号小于0则给其赋0
          Config.图像序号 = 0
        End If
      End If

      ' When this key is missing, the file-type combo's current index (0 from the reset above)
      ' becomes the stored value.
      result = GetPrivateProfileString("SET", "FileIndex", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
        WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.文件格式Index = CInt(strPart)
        If Config.文件格式Index < 0 Then      '如果序号小于0则给其赋0
          Config.文件格式Index = 0
        End If
        ' Selecting the stored index also changes what the combo shows to the user.
        ComboBox文件类型.SelectedIndex = Config.文件格式Index
      End If
      result = GetPrivateProfileString("SET", "ColorIndex", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.颜色格式Index = ComboBox颜色格式.SelectedIndex
        WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.颜色格式Index = CInt(strPart)
        If Config.颜色格式Index < 0 Then      '如果序号小于0则给其赋0
          Config.颜色格式Index = 0
        End If
        ComboBox颜色格式.SelectedIndex = Config.颜色格式Index
      End If
      ' The watermark text is stored as raw text, so no CInt runs and the 255-character buffer
      ' limit applies.
      result = GetPrivateProfileString("SET", "WaterString", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.水印内容 = mWaterMark.水印内容
        WritePrivateProfileString("SET", "WaterString", Config.水印内容, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.水印内容 = strPart
        ' An empty value is replaced by the same "WaterMark" text used as the default.
        If Config.水印内容 = "" Then      '水印内容为空则使用默认内容
          Config.水印内容 = "WaterMark"
        End If
        mWaterMark.水印内容 = Config.水印内容
      End If
      result = GetPrivateProfileString("SET", "FontIndex", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.字体Index = mWaterMark.字体Index
        WritePrivateProfileString("SET", "FontIndex", Config.字体Index, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.字体Index = CInt(strPart)
        If Config.字体Index < 0 Then      '如果序号小于0则给其赋0
          Config.字体Index = 0
        End If
        mWaterMark.字体Index = Config.字体Index
      End If
      ' The font size is clamped differently from the indexes. For example, a stored 0 or -5
      ' becomes 20, not 0, while an absent key gets 50 from mWaterMark.
      result = GetPrivateProfileString("SET", "FontSize", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.fontsize = mWaterMark.fontsize
        WritePrivateProfileString("SET", "FontSize", Config.fontsize, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.fontsize = CInt(strPart)
        If Config.fontsize <= 0 Then      '字号不大于0则给其赋20
          Config.fontsize = 20
        End If
        mWaterMark.fontsize = Config.fontsize
      End If
      result = GetPrivateProfileString("SET", "WaterColor", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.水印颜色选择Index = mWaterMark.colorIndex
        WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.水印颜色选择Index = CInt(strPart)
        If Config.水印颜色选择Index < 0 Then      '如果序号小于0则给其赋0
          Config.水印颜色选择Index = 0
        End If
        mWaterMark.colorIndex = Config.水印颜色选择Index
      End If
      result = GetPrivateProfileString("SET", "OffSetX", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.水印偏移X = mWaterMark.offsetX
        WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.水印偏移X = CInt(strPart)
        If Config.水印偏移X < 0 Then      '如果偏移小于0则给其赋0
          Config.水印偏移X = 0
        End If
        mWaterMark.offsetX = Config.水印偏移X
      End If
      result = GetPrivateProfileString("SET", "OffSetY", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.水印偏移Y = mWaterMark.offsetY
        WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.水印偏移Y = CInt(strPart)
        If Config.水印偏移Y < 0 Then      '如果偏移小于0则给其赋0
          Config.水印偏移Y = 0
        End If
        mWaterMark.offsetY = Config.水印偏移Y
      End If
      ' A stored value other than exactly "True" or "False" (for example "1") leaves Config.是否添加时间
      ' unchanged, and that value is then copied to the watermark.
      result = GetPrivateProfileString("SET", "IsAddTime", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.是否添加时间 = mWaterMark.isAddTime
        WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        If strPart = "True" Then
          Config.是否添加时间 = True
        ElseIf strPart = "False" Then
            Config.是否添加时间 = False
          End If
        mWaterMark.isAddTime = Config.是否添加时间
      End If
      ' The camera panel coordinates are stored as integers, and negative values are clamped to 0.
      result = GetPrivateProfileString("SET", "secCamTop", "", temp, Len(temp), strFilename)
      If result = 0 Then
        ' With no stored value, the current position of Panel11 on the form becomes the default
        ' that is saved.
        Config.secCamTop = Panel11.Top
        WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.secCamTop = CInt(strPart)
        If Config.secCamTop < 0 Then      '如果位置小于0则给其赋0
          Config.secCamTop = 0
        End If
        Panel10.Top = Config.secCamTop
      End If
      result = GetPrivateProfileString("SET", "secCamLeft", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.secCamLeft = Panel11.Left
        WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.secCamLeft = CInt(strPart)
        If Config.secCamLeft < 0 Then      '如果位置小于0则给其赋0
          Config.secCamLeft = 0
        End If
        Panel10.Left = Config.secCamLeft
      End If
      ' Brightness and exposure are read with no range check, so any integer in the file is used
      ' as it is. The default for each is 100.
      result = GetPrivateProfileString("SET", "brightness", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.亮度值 = 100
        WritePrivateProfileString("SET", "brightness", Config.亮度值, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.亮度值 = CInt(strPart)
      End If

      result = GetPrivateProfileString("SET", "exposure", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.曝光值 = 100
        WritePrivateProfileString("SET", "exposure", Config.曝光值, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.曝光值 = CInt(strPart)
      End If

      ' Automatic exposure defaults to True. As with the other flags, unrecognised text leaves the
      ' current Config value in place.
      result = GetPrivateProfileString("SET", "AutoExposure", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.是否自动曝光 = True
        WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        If strPart = "True" Then
          Config.是否自动曝光 = True
        End If
        If strPart = "False" Then
          Config.是否自动曝光 = False
        End If
      End If

      ' The naming type is stored as an integer with default 1 and is not range-checked.
      result = GetPrivateProfileString("SET", "NameType", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.命名方式 = 1
        WritePrivateProfileString("SET", "NameType", Config.命名方式, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.命名方式 = CInt(strPart)
      End If

      ' An empty value reads as a missing key and would be replaced by "IMG". The literal "NULL"
      ' is therefore how the file stores an empty naming rule, and it is turned back into "" here.
      result = GetPrivateProfileString("SET", "NameRule", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.命名规则 = "IMG"
        WritePrivateProfileString("SET", "NameRule", Config.命名规则, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.命名规则 = strPart
        If Config.命名规则 = "NULL" Then                    '规则无效
          Config.命名规则 = ""
        End If
      End If

      ' The naming suffix is kept as text, so leading zeros such as "0001" survive.
      result = GetPrivateProfileString("SET", "NameSuffix", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.命名后缀 = "0001"
        WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.命名后缀 = strPart
        If Config.命名后缀 = "" Then                    '规则无效
          Config.命名后缀 = "0001"
        End If
      End If

      ' The comparisons match the text VB produces when a Boolean is converted to a string, which
      ' is how these flags reach the file.
      result = GetPrivateProfileString("SET", "iscorrect", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.是否纠偏 = False
        WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        If strPart = "True" Then
          Config.是否纠偏 = True
        End If
        If strPart = "False" Then
          Config.是否纠偏 = False
        End If
      End If
      ' The checkbox is updated after both branches, so it reflects either the default or the
      ' stored value.
      CheckBox自动纠偏.Checked = Config.是否纠偏

      result = GetPrivateProfileString("SET", "ismorecut", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.是否多图裁剪 = False
        WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        If strPart = "True" Then
          Config.是否多图裁剪 = True
        End If
        If strPart = "False" Then
          Config.是否多图裁剪 = False
        End If
      End If
      '是否多图裁剪
      If Config.是否多图裁剪 = False Then
        RadioButton单图.Checked = True
      Else
        RadioButton多图.Checked = True
      End If

      ' Both crop-mode buttons are enabled only when correction is on, so the crop mode can only
      ' be changed while correction is active.
      If Config.是否纠偏 = False Then
        RadioButton单图.Enabled = False
        RadioButton多图.Enabled = False
      Else
        RadioButton单图.Enabled = True
        RadioButton多图.Enabled = True
      End If

      ' Image quality must be between 1 and 100. A stored 150 or 0 becomes 60, while a missing key
      ' gives 80. Only a stored value updates the trackbar and its percentage label.
      result = GetPrivateProfileString("SET", "ImgQuality", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.图像质量 = 80
        WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.图像质量 = CInt(strPart)
        If Config.图像质量 < 1 Or Config.图像质量 > 100 Then
          Config.图像质量 = 60
        End If
        TrackBar图像质量.Value = Config.图像质量
        ' The label reads back TrackBar图像质量.Value after assignment, so a value of 80 is shown as
        ' "80%".
        Label图像质量.Text = CStr(TrackBar图像质量.Value) & "%"
      End If
      ' Alpha must stay within the 0–255 byte range. For example, a stored 300 or -1 becomes 128,
      ' while a missing key gives 255 from mWaterMark.
      result = GetPrivateProfileString("SET", "Alpa", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.alpa = mWaterMark.alpa
        WritePrivateProfileString("SET", "Alpa", Config.alpa, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.alpa = CInt(strPart)
        If Config.alpa < 0 Or Config.alpa > 255 Then
          Config.alpa = 128
        End If
        mWaterMark.alpa = Config.alpa
      End If
      ' Only this branch assigns Config.isDelBackCol. The file-missing branch further down writes
      ' whatever value the field already holds.
      result = GetPrivateProfileString("SET", "isDelBackCol", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.isDelBackCol = False
        WritePrivateProfileString("SET", "isDelBackCol", Config.isDelBackCol, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        If strPart = "True" Then
          Config.isDelBackCol = True
        End If
        If strPart = "False" Then
          Config.isDelBackCol = False
        End If
      End If

      ' The resolution is stored as a single text value such as "0*0" and is not split or checked
      ' here.
      result = GetPrivateProfileString("SET", "ResolutionStr", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.ResolutionStr = "0*0"
        WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.ResolutionStr = strPart
      End If

      ' The rotation is a count of quarter turns from 0 to 3, and anything outside that range
      ' becomes 0.
      result = GetPrivateProfileString("SET", "RotateDir", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.RotateDir = 0
        WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.RotateDir = CInt(strPart)
        If Config.RotateDir < 0 Or Config.RotateDir > 3 Then
          Config.RotateDir = 0
        End If
        ' RoateCount and 翻转角度 are set only when a value is stored. For example, a stored 2 gives
        ' RoateCount 2 and an angle of 180.
        RoateCount = Config.RotateDir
        If RoateCount = 0 Then
          翻转角度 = 0
        ElseIf RoateCount = 1 Then
          翻转角度 = 90
        ElseIf RoateCount = 2 Then
          翻转角度 = 180
        ElseIf RoateCount = 3 Then
          翻转角度 = 270
        End If
      End If

      ' This and the following integer flags use 1 for on and 0 for off. Any other number is kept
      ' in Config but leaves its checkbox as it was.
      result = GetPrivateProfileString("SET", "isQrCheck", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.isQrCheck = 0
        WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.isQrCheck = CInt(strPart)
        If Config.isQrCheck = 1 Then
          CheckBoxQR.Checked = True
        End If
        If Config.isQrCheck = 0 Then
          CheckBoxQR.Checked = False
        End If
      End If

      ' Only 2 and 3 are valid print types. For example, a stored 5 becomes 3. Type 2 checks
      ' RadioButton缩放 and type 3 checks RadioButton1比1.
      result = GetPrivateProfileString("SET", "PrintType", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.PrintType = 3
        WritePrivateProfileString("SET", "PrintType", Config.PrintType, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.PrintType = CInt(strPart)
        If (Config.PrintType <> 2) And (Config.PrintType <> 3) Then
          Config.PrintType = 3
        End If
        If Config.PrintType = 2 Then
          RadioButton缩放.Checked = True
        ElseIf Config.PrintType = 3 Then
          RadioButton1比1.Checked = True
        End If
      End If

      ' The watermark on/off flag drives CheckBox打水印.
      result = GetPrivateProfileString("SET", "isAddMark", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.isAddMark = 0
        WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.isAddMark = CInt(strPart)
        If Config.isAddMark = 1 Then
          CheckBox打水印.Checked = True
        End If
        If Config.isAddMark = 0 Then
          CheckBox打水印.Checked = False
        End If
      End If

      ' The directory-check flag drives CheckBoxDir.
      result = GetPrivateProfileString("SET", "isCheckDir", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.isCheckDir = 0
        WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.isCheckDir = CInt(strPart)
        If Config.isCheckDir = 1 Then
          CheckBoxDir.Checked = True
        End If
        If Config.isCheckDir = 0 Then
          CheckBoxDir.Checked = False
        End If
      End If

      ' The PDF encryption flag drives CheckBoxPDF加密.
      result = GetPrivateProfileString("SET", "PdfEncrypt", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.PdfEncrypt = 0
        WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.PdfEncrypt = CInt(strPart)
        If Config.PdfEncrypt = 1 Then
          CheckBoxPDF加密.Checked = True
        End If
        If Config.PdfEncrypt = 0 Then
          CheckBoxPDF加密.Checked = False
        End If
      End If

      ' The sound flag drives CheckBoxSound.
      result = GetPrivateProfileString("SET", "addSound", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.addSound = 0
        WritePrivateProfileString("SET", "addSound", Config.addSound, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.addSound = CInt(strPart)
        If Config.addSound = 1 Then
          CheckBoxSound.Checked = True
        End If
        If Config.addSound = 0 Then
          CheckBoxSound.Checked = False
        End If
      End If

      ' Here 1 means A3 and checks RadioButtonA3, while 0 means A4 and only unchecks it, so
      ' another button in the same group is expected to represent A4.
      result = GetPrivateProfileString("SET", "A3orA4", "", temp, Len(temp), strFilename)
      If result = 0 Then
        Config.A3orA4 = 0
        WritePrivateProfileString("SET", "A3orA4", Config.A3orA4, strFilename)
      Else
        strPart = Microsoft.VisualBasic.Left(temp, InStr(temp, Chr(0)) - 1)
        Config.A3orA4 = CInt(strPart)
        If Config.A3orA4 = 1 Then
          RadioButtonA3.Checked = True
        End If
        If Config.A3orA4 = 0 Then
          RadioButtonA3.Checked = False
        End If
      End If

    Else
      '自动创建并写入设置信息
      ComboBox文件类型.SelectedIndex = 0
      ' This branch runs when the file does not exist. It uses the same defaults as the
      ' missing-key fallbacks above, except that no checkbox, radio button or trackbar is updated.
      ComboBox颜色格式.SelectedIndex = 0
      mWaterMark.水印内容 = "WaterMark"
      mWaterMark.字体Index = 0
      mWaterMark.colorIndex = 0
      mWaterMark.offsetX = 0
      mWaterMark.offsetY = 0
      mWaterMark.isAddTime = False
      mWaterMark.alpa = 255
      mWaterMark.fontsize = 50
      ' Every Config field is filled before any write, so the writes below save a consistent set
      ' of defaults.
      Config.图像序号 = 0
      Config.文件格式Index = ComboBox文件类型.SelectedIndex
      Config.颜色格式Index = ComboBox颜色格式.SelectedIndex
      Config.水印内容 = mWaterMark.水印内容
      Config.字体Index = mWaterMark.字体Index
      Config.水印颜色选择Index = mWaterMark.colorIndex
      Config.水印偏移X = mWaterMark.offsetX
      Config.水印偏移Y = mWaterMark.offsetY
      Config.是否添加时间 = mWaterMark.isAddTime
      Config.fontsize = mWaterMark.fontsize
      Config.alpa = mWaterMark.alpa
      Config.secCamTop = Panel11.Top
      Config.secCamLeft = Panel11.Left
      Config.亮度值 = 100
      Config.曝光值 = 100
      Config.是否自动曝光 = True
      Config.命名方式 = 1
      Config.命名规则 = "IMG"
      Config.命名后缀 = "0001"
      Config.是否纠偏 = False
      Config.是否多图裁剪 = False     '默认是单图裁剪
      Config.图像质量 = 80
      Config.ResolutionStr = "0*0"
      Config.RotateDir = 0
      Config.isQrCheck = 0
      Config.PrintType = 3
      Config.isAddMark = 0  ' 0 不打水印 1打水印
      Config.isCheckDir = 0 ' 0 不检查 1检查
      Config.PdfEncrypt = 0 ' 0不加密 1加密
      Config.addSound = 0 '  0 不加声音 1加声音
      Config.A3orA4 = 0 '  0 A4 1 A3
      ' WritePrivateProfileString creates the INI file on its first call when the file is missing,
      ' and later calls add their keys to the SET section.
      WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, strFilename)
      WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, strFilename)
      WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, strFilename)
      WritePrivateProfileString("SET", "WaterString", Config.水印内容, strFilename)
      WritePrivateProfileString("SET", "FontIndex", Config.字体Index, strFilename)
      WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, strFilename)
      WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, strFilename)
      WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, strFilename)
      WritePrivateProfileString("SET", "FontSize", Config.fontsize, strFilename)
      WritePrivateProfileString("SET", "Alpa", Config.alpa, strFilename)
      WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, strFilename)
      WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, strFilename)
      WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, strFilename)
      WritePrivateProfileString("SET", "PrintType", Config.PrintType, strFilename)
      WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, strFilename)
      WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, strFilename)
      WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, strFilename)
      WritePrivateProfileString("SET", "addSound", Config.addSound, strFilename)
      ' The Boolean fields are written as "True" or "False" text, which is the exact text the read
      ' branch compares against on the next start.
      WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, strFilename)
      WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, strFilename)
      WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, strFilename)
      WritePrivateProfileString("SET", "brightness", Config.亮度值, strFilename)
      WritePrivateProfileString("SET", "exposure", Config.曝光值, strFilename)
      WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, strFilename)
      WritePrivateProfileString("SET", "NameType", Config.命名方式, strFilename)
      WritePrivateProfileString("SET", "NameRule", Config.命名规则, strFilename)
      WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, strFilename)
      WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, strFilename)
      WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, strFilename)      ' 单图裁剪还是多图裁剪
      ' Config.isDelBackCol is not assigned in this branch, so the value written is whatever the
      ' field currently holds.
      WritePrivateProfileString("SET", "isDelBackCol", Config.isDelBackCol, strFilename)
      WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, strFilename)
      WritePrivateProfileString("SET", "A3orA4", Config.A3orA4, strFilename)
    End If
  End Sub

End Class
