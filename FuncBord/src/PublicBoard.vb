' Runs a small draggable toolbar that switches between companion programs kept beside the
' executable. On load it docks to the bottom-right of the primary screen and reads the board
' program's path from path.xml. It then loads or seeds the save folder and camera id under the
' current user's registry key and starts Scan. Buttons 3, 4 and 6 ask some of the other programs
' to close and then start their own target unless it already runs. Closing the form calls
' Set_Light_B with the stored camera id and level 0.
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Public Class PublicBoard
    Private SavePath As String
    ''' <summary>
    ''' This is the default save folder, MyIMG under the user's Personal folder. ReadRegistry2 uses
    ''' it only when the registry holds no savepath yet.
    ''' </summary>
    Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + IO.Path.DirectorySeparatorChar + "MyIMG"
    ''' <summary>
    ''' This is the camera id handed to Set_Light_B on closing. It stays 0 unless ReadRegistry2
    ''' finds a CamID value.
    ''' </summary>
    Dim CamID As Integer = 0
    ''' <summary>
    ''' Button1 opens this path. It is empty until readXMl runs and stays empty if path.xml is
    ''' absent, so Button1 then does nothing.
    ''' </summary>
    Private BordPath As String = ""
    '鼠标位置
    Dim isdown As Boolean = False
    Dim dx As Integer, dy As Integer
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpOperation As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFile As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpParameters As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' Fills SavePath and CamID from HKCU\ljbpathconfig and makes sure the save folder exists. It
    ''' creates the key, or writes default values, when the key is missing or empty. It returns True
    ''' whenever it completes, while a CamID that is not a whole number makes CInt throw.
    ''' </summary>
    Public Function ReadRegistry2(ByVal savefolder As String) As Boolean
        Dim regField As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
        Dim regKey As Microsoft.Win32.RegistryKey = regField.OpenSubKey("ljbpathconfig", True)
        If regKey Is Nothing Then
            ' Directory.CreateDirectory does nothing for a folder that already exists, so the
            ' folder exists after this either way.
            If Dir(savefolder) = "" Then
                System.IO.Directory.CreateDirectory(savefolder)
            End If
            SavePath = savefolder
            regKey = regField.CreateSubKey("ljbpathconfig")
            regKey.SetValue("savepath", SavePath)
            regKey.SetValue("CamID", "0")
        Else
            ' A key with values is expected to hold savepath. A key with no values is seeded the
            ' same way as a new one.
            If regKey.ValueCount > 0 Then '不为空
                Dim va As Object = regKey.GetValue("savepath")
                SavePath = va.ToString
                If Dir(SavePath) = "" Then
                    System.IO.Directory.CreateDirectory(SavePath)
                End If
                va = regKey.GetValue("CamID")
                ' When there is no CamID value, it writes "0" and the field keeps its initial 0.
                If va = Nothing Then
                    regKey.SetValue("CamID", "0")
                Else
                    CamID = CInt(va.ToString)

                End If

            Else
                If Dir(savefolder) = "" Then
                    System.IO.Directory.CreateDirectory(savefolder)
                End If
                SavePath = savefolder
                regKey.SetValue("savepath", SavePath)
                regKey.SetValue("CamID", "0")
            End If
        End If
        Return True
    End Function
    Declare Function Set_Light_B Lib "ledcontrol.dll" (ByVal id As Integer, ByVal level As Integer) As Integer

    ''' <summary>
    ''' Walks path.xml in the application folder and keeps the text of a bord element in BordPath.
    ''' If several bord elements hold text, the last one read wins. Any load or parse error is shown
    ''' with its stack trace and leaves BordPath unchanged.
    ''' </summary>
    Private Sub readXMl(ByVal xmlFileName As String)
        Try
            If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + xmlFileName) Then
                Dim xmldoc As XmlDocument = New XmlDocument
                xmldoc.Load(My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + xmlFileName)
                Dim reader As XmlNodeReader = New XmlNodeReader(xmldoc)
                Dim lastXmlNodeName As String = ""
                Dim nowXmlNodeName As String = ""
                While reader.Read
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            ' The name persists until the next element starts, so text that
                            ' follows a closing tag is still matched against this name.
                            nowXmlNodeName = reader.Name '当前节点名称

                        Case XmlNodeType.Text
                            If nowXmlNodeName.Equals("bord") Then
                                BordPath = reader.Value

                            End If

                    End Select
                End While
                ' A missing or stale bord path falls back to Board.exe beside this executable.
                ' This check runs only when path.xml exists.
                If IO.File.Exists(BordPath) Then

                Else
                    BordPath = My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + "Board.exe"

                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    Private Sub PublicBoard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Set_Light_B(CamID, 0)

    End Sub

    Private Sub PublicBoard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Puts the toolbar in the bottom-right corner of the primary screen's working area; Mono
        ' would centre it after Load while the start position stays CenterScreen.
        Me.StartPosition = FormStartPosition.Manual
        ' Example: a 1920x1040 working area and a 400x60 form give Left 1520 and Top 980.
        Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        readXMl("path.xml")
        ReadRegistry2(folder)
        ' The loop returns at the first Scan process found, leaving a running copy alone.
        ' Otherwise Scan.exe is started if it exists.
        For Each pa As Process In Process.GetProcessesByName("Scan")
            If pa.ProcessName = "Scan" Then

                Return
            End If
        Next
        Dim exepath As String = My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + "Scan.exe"
        If System.IO.File.Exists(exepath) Then
            System.Diagnostics.Process.Start(exepath)
        End If
    End Sub

    ''' <summary>
    ''' Switches to ShowPiece by asking one Scan, one ImgContrast and one Browser process to close,
    ''' since Exit For stops after the first of each. CloseMainWindow only posts a close request and
    ''' does not wait, so ShowPiece may start while the others are still shutting down.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        For Each pa As Process In Process.GetProcessesByName("Scan")
            If pa.ProcessName = "Scan" Then
                pa.CloseMainWindow()
                Exit For
            End If

        Next
        For Each pa As Process In Process.GetProcessesByName("ImgContrast")
            If pa.ProcessName = "ImgContrast" Then
                pa.CloseMainWindow()
                Exit For
            End If

        Next
        For Each pa As Process In Process.GetProcessesByName("Browser")
            If pa.ProcessName = "Browser" Then
                pa.CloseMainWindow()
                Exit For
            End If

        Next
        For Each pa As Process In Process.GetProcessesByName("ShowPiece")
            If pa.ProcessName = "ShowPiece" Then

                Return
            End If
        Next
        Dim exepath As String = My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + "ShowPiece.exe"
        If System.IO.File.Exists(exepath) Then
            System.Diagnostics.Process.Start(exepath)
        End If
    End Sub
    ''' <summary>
    ''' This handler has no Exit For, so every running instance of the six listed programs is asked
    ''' to close. Then the form closes, which runs FormClosing.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        For Each pa As Process In Process.GetProcessesByName("ImgContrast")
            If pa.ProcessName = "ImgContrast" Then
                pa.CloseMainWindow()

            End If

        Next
        For Each pa As Process In Process.GetProcessesByName("ShowPiece")
            If pa.ProcessName = "ShowPiece" Then
                pa.CloseMainWindow()

            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("Board")
            If pa.ProcessName = "Board" Then
                pa.CloseMainWindow()

            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("Scan")
            If pa.ProcessName = "Scan" Then
                pa.CloseMainWindow()

            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("POWERPNT")
            If pa.ProcessName = "POWERPNT" Then
                pa.CloseMainWindow()

            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("Browser")
            If pa.ProcessName = "Browser" Then
                pa.CloseMainWindow()

            End If
        Next
        Me.Close()
    End Sub


    ''' <summary>
    ''' Uses the screen cursor position rather than e.Location, so deltas stay valid while the form
    ''' moves under the cursor.
    ''' </summary>
    Private Sub PublicBoard_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            isdown = True
            dx = Cursor.Position.X
            dy = Cursor.Position.Y
        End If
    End Sub

    Private Sub PublicBoard_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        isdown = False
    End Sub

    ''' <summary>
    ''' Calls ShellExecute with the default verb (Nothing), no owner window and show command 1, the
    ''' normal window state.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim path As String = BordPath
        If System.IO.File.Exists(path) Then
            ShellExecute(0, Nothing, path, Nothing, Nothing, 1)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Switches to Scan by closing one ShowPiece, one ImgContrast and one Browser process. It then
    ''' starts Scan.exe unless Scan already runs.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For Each pa As Process In Process.GetProcessesByName("ShowPiece")
            If pa.ProcessName = "ShowPiece" Then
                pa.CloseMainWindow()

                Exit For
            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("ImgContrast")
            If pa.ProcessName = "ImgContrast" Then
                pa.CloseMainWindow()

                Exit For
            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("Browser")
            If pa.ProcessName = "Browser" Then
                pa.CloseMainWindow()

                Exit For
            End If

        Next
        For Each pa As Process In Process.GetProcessesByName("Scan")
            If pa.ProcessName = "Scan" Then

                Return
            End If
        Next
        Dim exepath As String = My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + "Scan.exe"
        If System.IO.File.Exists(exepath) Then
            System.Diagnostics.Process.Start(exepath)
        End If
    End Sub

    ''' <summary>
    ''' Moves the form by the cursor change since the last event and then clamps it into the primary
    ''' screen's working area. Example: Top 500, dy 600 and cursor Y 620 give Top 520, and dy
    ''' becomes 620. With a 1040-high area and a 60-high form, any Top above 980 is pulled back to
    ''' 980.
    ''' </summary>
    Private Sub PublicBoard_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If isdown Then
            Me.Top = Me.Top + Cursor.Position.Y - dy
            Me.Left = Me.Left + Cursor.Position.X - dx
            dx = Cursor.Position.X
            dy = Cursor.Position.Y
            If Me.Top >= Screen.PrimaryScreen.WorkingArea.Height - Me.Height Then
                Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height

            End If
            If Me.Top <= 0 Then
                Me.Top = 0
            End If
            If Me.Left >= Screen.PrimaryScreen.WorkingArea.Width - Me.Width Then
                Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
            End If
            If Me.Left <= 0 Then
                Me.Left = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Probes fixed install folders numbered 7 to 16 in order. Once a path exists, every later
    ''' check is skipped, so the lowest-numbered existing copy starts, and nothing starts if none
    ''' exists.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim path As String = "C:\Program Files\Microsoft Office\Office7\POWERPNT.EXE"
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office8\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office9\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office10\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office11\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office12\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office13\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office14\POWERPNT.EXE" 'PPT2010路径
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office15\POWERPNT.EXE"
        End If
        If Not System.IO.File.Exists(path) Then
            path = "C:\Program Files\Microsoft Office\Office16\POWERPNT.EXE"
        End If
        If System.IO.File.Exists(path) Then
            System.Diagnostics.Process.Start(path)
        End If

    End Sub

    ''' <summary>
    ''' Switches to Browser by closing one ShowPiece, one ImgContrast and one Scan process. It then
    ''' starts Browser.exe from the application folder unless Browser already runs.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        For Each pa As Process In Process.GetProcessesByName("ShowPiece")
            If pa.ProcessName = "ShowPiece" Then
                pa.CloseMainWindow()

                Exit For
            End If
        Next

        For Each pa As Process In Process.GetProcessesByName("ImgContrast")
            If pa.ProcessName = "ImgContrast" Then
                pa.CloseMainWindow()

                Exit For
            End If
        Next
        For Each pa As Process In Process.GetProcessesByName("Scan")
            If pa.ProcessName = "Scan" Then
                pa.CloseMainWindow()

                Exit For
            End If
        Next

        For Each pa As Process In Process.GetProcessesByName("Browser")
            If pa.ProcessName = "Browser" Then

                Return
            End If
        Next
        Dim exepath As String = My.Application.Info.DirectoryPath + IO.Path.DirectorySeparatorChar + "Browser.exe"
        If System.IO.File.Exists(exepath) Then
            System.Diagnostics.Process.Start(exepath)
        End If
    End Sub
End Class
