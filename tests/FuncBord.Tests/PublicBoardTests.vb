Public Class PublicBoardTests
    Implements IDisposable

    Private ReadOnly binDir As String = Path.GetDirectoryName(GetType(FuncBord.PublicBoard).Assembly.Location)
    Private ReadOnly board As New FuncBord.PublicBoard
    ''' <summary>
    ''' These are the process names the toolbar starts or ends; Scan is matched separately through
    ''' ScanProcesses.
    ''' </summary>
    Private Shared ReadOnly StandIns() As String = {"ShowPiece", "Browser", "Board", "MyBoard"}

    Public Sub New()
        ' Passing False lets the delete pass silently when the key is absent, so every test starts
        ' with no settings.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("ljbpathconfig", False)
        File.Delete(Path.Combine(binDir, "path.xml"))
        EndStandIns()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        board.Dispose()
        File.Delete(Path.Combine(binDir, "path.xml"))
        EndStandIns()
    End Sub

    Private Shared Sub EndStandIns()
        Dim ended As New List(Of Process)
        For Each name In StandIns
            ended.AddRange(Process.GetProcessesByName(name))
        Next
        ended.AddRange(ScanProcesses())
        For Each p In ended
            p.Kill()
            p.WaitForExit()
            ' Mono reaps its children a moment later; until then the program's own process
            ' loops would meet an exited process.
            For i = 1 To 100
                ' Polls up to 100 times at 20 ms, about two seconds, and stops early once the
                ' process's /proc entry is gone.
                If Not Directory.Exists("/proc/" & p.Id) Then Exit For
                Threading.Thread.Sleep(20)
            Next
        Next
    End Sub

    ' Scan runs as mono-sgen under Mono, so it is found by its command line.
    Private Shared Function ScanProcesses() As List(Of Process)
        Dim found As New List(Of Process)
        For Each p In Process.GetProcesses()
            Try
                ' A process can end between listing and reading its cmdline; the IOException is
                ' then swallowed and that process skipped.
                If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("Scan.exe") Then found.Add(p)
            Catch ex As IOException
            End Try
        Next
        Return found
    End Function

    Private Shared Function Running(ByVal name As String, Optional ByVal count As Integer = 1) As Boolean
        ' Waits up to 50 × 100 ms, that is 5 seconds, for exactly count processes of that name; a
        ' count of 0 checks that they have all ended.
        For i = 1 To 50
            If Process.GetProcessesByName(name).Length = count Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Shared Sub StartStandIn(ByVal name As String)
        ' The executable is taken from the test assembly's folder, the same folder binDir names.
        Process.Start(Path.Combine(Path.GetDirectoryName(GetType(FuncBord.PublicBoard).Assembly.Location), name + ".exe"))
        Assert.True(Running(name))
    End Sub

    Private Function RegistryKey() As Microsoft.Win32.RegistryKey
        Return My.Computer.Registry.CurrentUser.OpenSubKey("ljbpathconfig")
    End Function

    ' The toolbar sits at the bottom-right, creates the registry key and the save folder.
    <Fact>
    Public Sub LoadPlacesTheToolbarAndCreatesTheSettings()
        board.Show()
        Dim area = Screen.PrimaryScreen.WorkingArea
        ' For example, a working area 1920 wide and a toolbar 300 wide put Left at 1620.
        Assert.Equal(area.Width - board.Width, board.Left)
        Assert.Equal(area.Height - board.Height, board.Top)
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "MyIMG")
        Assert.Equal(folder, RegistryKey().GetValue("savepath"))
        Assert.Equal("0", RegistryKey().GetValue("CamID"))
        Assert.True(Directory.Exists(folder))
    End Sub

    ' With a Scan already running the toolbar starts none, and still reads the settings.
    <Fact>
    Public Sub LoadWhileScanRunsStillReadsTheSettings()
        Dim scanStandIn = Path.Combine(Path.GetTempPath(), "Scan.exe")
        ' The copy yields a process named Scan whose command line holds Scan.exe, so both Running
        ' and ScanProcesses see it.
        File.Copy(Path.Combine(binDir, "Board.exe"), scanStandIn, True)
        Dim standIn = Process.Start(scanStandIn)
        Try
            Assert.True(Running("Scan"))
            board.Show()
            Assert.Equal("0", RegistryKey().GetValue("CamID"))
            ' Exactly one match means the toolbar started no second Scan.
            Assert.Single(ScanProcesses())
        Finally
            standIn.Kill()
        End Try
    End Sub

    ' path.xml names the whiteboard (the last bord wins) and its button starts it.
    <Fact>
    Public Sub WhiteboardButtonStartsTheBoardNamedInPathXml()
        Dim myBoard = Path.Combine(Path.GetTempPath(), "MyBoard.exe")
        File.Copy(Path.Combine(binDir, "Board.exe"), myBoard, True)
        ' There are two bord entries: the first names a missing file and the second the MyBoard
        ' copy. Board must stay unstarted, which shows that the later entry is used.
        File.WriteAllText(Path.Combine(binDir, "path.xml"), "<path><bord>/nowhere/First.exe</bord><bord>" + myBoard + "</bord></path>")
        board.Show()
        board.Button1.PerformClick()
        Assert.True(Running("MyBoard"))
        Assert.Empty(Process.GetProcessesByName("Board"))
    End Sub

    ' A bord that names no file falls back to Board.exe beside the program.
    <Fact>
    Public Sub MissingBoardFallsBackToBoardBesideTheProgram()
        ' The named path does not exist, so the button has to use Board.exe from binDir.
        File.WriteAllText(Path.Combine(binDir, "path.xml"), "<path><bord>/nowhere/Board.exe</bord></path>")
        board.Show()
        board.Button1.PerformClick()
        Assert.True(Running("Board"))
    End Sub

    ' The scan button ends ShowPiece and Browser and starts Scan.
    <Fact>
    Public Sub ScanButtonEndsTheOtherPrograms()
        board.Show()
        ' Runs after Show so that any Scan started on load is ended; the later NotEmpty check then
        ' shows that the button itself started Scan.
        EndStandIns()
        StartStandIn("ShowPiece")
        StartStandIn("Browser")
        board.Button3.PerformClick()
        Assert.True(Running("ShowPiece", 0))
        Assert.True(Running("Browser", 0))
        Assert.NotEmpty(ScanProcesses())
    End Sub

    ' The ShowPiece button ends Browser and starts ShowPiece once.
    <Fact>
    Public Sub ShowPieceButtonStartsShowPieceOnce()
        StartStandIn("Browser")
        board.Show()
        board.Button4.PerformClick()
        Assert.True(Running("Browser", 0))
        Assert.True(Running("ShowPiece"))
        board.Button4.PerformClick()
        ' The wait gives a second start time to appear before exactly one ShowPiece is required.
        Threading.Thread.Sleep(1000)
        Assert.Single(Process.GetProcessesByName("ShowPiece"))
    End Sub

    ' The edit button ends ShowPiece and starts Browser once.
    <Fact>
    Public Sub EditButtonStartsBrowserOnce()
        StartStandIn("ShowPiece")
        board.Show()
        board.Button6.PerformClick()
        Assert.True(Running("ShowPiece", 0))
        Assert.True(Running("Browser"))
        board.Button6.PerformClick()
        Threading.Thread.Sleep(1000)
        Assert.Single(Process.GetProcessesByName("Browser"))
    End Sub

    ' While short-lived processes end during the look-ups, the toolbar stays open.
    <Fact>
    Public Sub ButtonsKeepWorkingWhileProcessesEnd()
        ' A shell loop keeps spawning and ending /bin/true, so processes vanish while the toolbar
        ' enumerates them.
        Dim churn = Process.Start("/bin/sh", "-c ""while :; do /bin/true; done""")
        board.Show()
        For i = 1 To 5
            board.Button6.PerformClick()
            board.Button4.PerformClick()
        Next
        churn.Kill()
        Assert.True(board.Visible)
        Assert.True(Running("ShowPiece"))
    End Sub

    ' Exit ends every named program, closes the toolbar and turns off the registry's light.
    <Fact>
    Public Sub ExitEndsEverythingAndTurnsTheLightOff()
        Dim log = Path.GetTempFileName()
        ' After exit, the file named by LEDCONTROL_LOG must read "3 0": the CamID 3 stored below,
        ' then 0.
        Environment.SetEnvironmentVariable("LEDCONTROL_LOG", log)
        My.Computer.Registry.CurrentUser.CreateSubKey("ljbpathconfig").SetValue("savepath", Path.GetTempPath())
        My.Computer.Registry.CurrentUser.CreateSubKey("ljbpathconfig").SetValue("CamID", "3")
        For Each name In {"ShowPiece", "Browser", "Board"}
            StartStandIn(name)
        Next
        board.Show()
        board.Button5.PerformClick()
        For Each name In {"ShowPiece", "Browser", "Board"}
            Assert.True(Running(name, 0), name)
        Next
        ' Either outcome passes, since closing may dispose the form or only hide it.
        Assert.True(board.IsDisposed OrElse Not board.Visible)
        Assert.Equal("3 0", File.ReadAllText(log).Trim())
        ' Cleared so later tests run without the log variable.
        Environment.SetEnvironmentVariable("LEDCONTROL_LOG", Nothing)
    End Sub

    ' Dragging with the left button moves the toolbar and keeps it inside the working area.
    <Fact>
    Public Sub DraggingMovesTheToolbarInsideTheWorkingArea()
        board.Show()
        Dim start = board.Location
        ' The handlers receive MouseEventArgs at 0,0, so the drag follows Cursor.Position. Moving
        ' from 600,600 to 500,550 shifts the toolbar by -100,-50.
        Cursor.Position = New Point(600, 600)
        Mouse("OnMouseDown", MouseButtons.Left)
        Cursor.Position = New Point(500, 550)
        Mouse("OnMouseMove", MouseButtons.Left)
        Assert.Equal(New Point(start.X - 100, start.Y - 50), board.Location)
        Dim area = Screen.PrimaryScreen.WorkingArea
        ' A drag far to the bottom-right is clamped so the toolbar's far edges meet the working
        ' area's.
        Cursor.Position = New Point(area.Width - 1, area.Height - 1)
        Mouse("OnMouseMove", MouseButtons.Left)
        Assert.Equal(New Point(area.Width - board.Width, area.Height - board.Height), board.Location)
        ' A drag to the top-left stops at 0,0.
        Cursor.Position = New Point(0, 0)
        Mouse("OnMouseMove", MouseButtons.Left)
        Assert.Equal(New Point(0, 0), board.Location)
        Mouse("OnMouseUp", MouseButtons.Left)
        Cursor.Position = New Point(300, 300)
        ' Once the button is released, a move with no button pressed leaves the location
        ' unchanged.
        Mouse("OnMouseMove", MouseButtons.None)
        Assert.Equal(New Point(0, 0), board.Location)
    End Sub

    Private Sub Mouse(ByVal handler As String, ByVal button As MouseButtons)
        ' OnMouseDown and the other handlers are protected on Control, so they are found with
        ' NonPublic and invoked on the board by reflection.
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(board, {New MouseEventArgs(button, 1, 0, 0, 0)})
    End Sub

    ' ReadRegistry2: a missing key and an empty key get the defaults; a key with values keeps
    ' them, creates the folder and writes a missing CamID as "0".
    <Fact>
    Public Sub ReadRegistry2FillsMissingSettings()
        ' The folder name is unique and does not exist yet, so the test can see ReadRegistry2
        ' create it.
        Dim folder = Path.Combine(Path.GetTempPath(), "funcbord-" + Guid.NewGuid().ToString("N"))
        Assert.True(board.ReadRegistry2(folder))
        Assert.Equal(folder, RegistryKey().GetValue("savepath"))
        Assert.Equal("0", RegistryKey().GetValue("CamID"))
        Assert.True(Directory.Exists(folder))

        ' Second case: the key exists but holds no values.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("ljbpathconfig")
        My.Computer.Registry.CurrentUser.CreateSubKey("ljbpathconfig").Close()
        board.ReadRegistry2(folder + "-empty")
        Assert.Equal(folder + "-empty", RegistryKey().GetValue("savepath"))
        Assert.Equal("0", RegistryKey().GetValue("CamID"))

        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("ljbpathconfig")
        ' Third case: only savepath is set, so it must be kept over the argument and created on
        ' disk, with CamID written as "0".
        My.Computer.Registry.CurrentUser.CreateSubKey("ljbpathconfig").SetValue("savepath", folder + "-kept")
        board.ReadRegistry2(folder)
        Assert.Equal(folder + "-kept", RegistryKey().GetValue("savepath"))
        Assert.Equal("0", RegistryKey().GetValue("CamID"))
        Assert.True(Directory.Exists(folder + "-kept"))
    End Sub
End Class
