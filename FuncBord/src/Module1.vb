''' <summary>
''' Finds where installed Office applications live by reading the local machine registry through
''' Win32 calls. Each public getter hands a ProgID to one shared lookup. That lookup turns the
''' ProgID into its CLSID, then reads the class's LocalServer32 command line. Any switches after the
''' first slash are cut off, and no path comes back when a lookup fails.
''' </summary>
Module Module1

    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" _
        (ByVal hKey As Long, _
        ByVal lpSubKey As String, _
        ByVal ulOptions As Long, _
        ByVal samDesired As Long, _
        ByRef phkResult As Long) As Long

    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" _
        (ByVal hKey As Long, _
        ByVal lpValueName As String, _
        ByVal lpReserved As Long, _
        ByRef lpType As Integer, _
        ByVal lpData As String, _
        ByRef lpcbData As Integer) As Long

    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Long) As Long

    Private Const REG_SZ As Long = 1
    Private Const KEY_READ = &H20019
    Private Const HKEY_LOCAL_MACHINE = &H80000002

    ''' <summary>
    ''' Adding another application needs only one more wrapper like these, passing its ProgID.
    ''' </summary>
    Public Function GetWordPath() As String

        GetWordPath = GetOfficeAppPath("Word.Application")

    End Function

    Public Function GetExcelPath() As String

        GetExcelPath = GetOfficeAppPath("Excel.Application")

    End Function

    Public Function GetAccessPath() As String

        GetAccessPath = GetOfficeAppPath("Access.Application")

    End Function

    Public Function GetOutlookPath() As String

        GetOutlookPath = GetOfficeAppPath("Outlook.Application")

    End Function

    Public Function GetPowerPointPath() As String

        GetPowerPointPath = GetOfficeAppPath("PowerPoint.Application")

    End Function

    Public Function GetFrontPagePath() As String

        GetFrontPagePath = GetOfficeAppPath("FrontPage.Application")

    End Function

    Private Function GetOfficeAppPath(ByVal ProgID As String) As String

        Dim h_Key As Long
        Dim strSizeValue As Integer
        Dim lResult As Long
        Dim strStringValue As String
        Dim strStringValue1 As String
        Dim lPosition As Long
        Dim regKey, regSubKey As String

        regKey = "Software\Classes\" & ProgID & "\CLSID"

        lResult = RegOpenKeyEx(HKEY_LOCAL_MACHINE, regKey, 0, KEY_READ, h_Key)

        If lResult = 0 Then
            ' Passing an empty buffer makes the call report only the needed byte count in
            ' strSizeValue, which then sizes the buffer for the real read below.
            lResult = RegQueryValueEx(h_Key, "", 0, REG_SZ, "", strSizeValue)
            strStringValue = Space(strSizeValue)
            lResult = RegQueryValueEx(h_Key, "", 0, REG_SZ, strStringValue, strSizeValue)
            ' The reported size counts the trailing null character, so one character is dropped: a
            ' size of 39 keeps 38 characters.
            If lResult = 0 And strSizeValue > 0 Then strStringValue = [Left](strStringValue, strSizeValue - 1)
            Call RegCloseKey(h_Key)
        End If

        ' This path is built from the CLSID read above, so the second lookup depends on the first;
        ' when that read fails the path holds no CLSID.
        regSubKey = "Software\Classes\CLSID\" & strStringValue & "\LocalServer32"

        lResult = RegOpenKeyEx(HKEY_LOCAL_MACHINE, regSubKey, 0, KEY_READ, h_Key)

        If lResult = 0 Then
            lResult = RegQueryValueEx(h_Key, "", 0, REG_SZ, "", strSizeValue)
            strStringValue1 = Space(strSizeValue)
            lResult = RegQueryValueEx(h_Key, "", 0, REG_SZ, strStringValue1, strSizeValue)
            If lResult = 0 And strSizeValue > 0 Then strStringValue1 = [Left](strStringValue1, strSizeValue - 1)
            Call RegCloseKey(h_Key)
        End If

        ' A command line such as "C:\App\APP.EXE /automation" is cut at the slash and trimmed to
        ' "C:\App\APP.EXE".
        lPosition = InStr(strStringValue1, "/")
        If lPosition > 0 Then
            strStringValue1 = Trim([Left](strStringValue1, lPosition - 1))
        End If

        ' No path is returned when the LocalServer32 key cannot be opened.
        GetOfficeAppPath = strStringValue1

    End Function

End Module
