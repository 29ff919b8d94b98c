''' <summary>
''' Tests of what MM2HACK does, then of the faults its INI rules rest on. Each test runs in a new
''' working folder holding the INI files and a copy of the Midtown2.exe stand-in, which is started
''' where a test needs the game and ended after it.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly OutputFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mm2hack-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Started As New List(Of Process)
    Private Form As Form1
    Private Ticked As Boolean

    ''' <summary>
    ''' Settings, one city in every list, and that city's water zones: the player at game x 40, y 50
    ''' stands on the edge of Zone1, inside Zone2 and inside Zone3.
    ''' </summary>
    Private Const Settings As String =
        "[Settings]" & vbCrLf & "Sirens=1" & vbCrLf & "KPH=0" & vbCrLf & "ParkedCars=1" & vbCrLf & "Water=2" & vbCrLf & "Trains=1" & vbCrLf &
        "[Sirens]" & vbCrLf & "Number=1" & vbCrLf & "Siren1=london,siren_uk" & vbCrLf &
        "[ParkedCars]" & vbCrLf & "Number=1" & vbCrLf & "PCar1=london,vpbug_london_parked" & vbCrLf &
        "[Trains]" & vbCrLf & "Number=1" & vbCrLf & "Train1=london,tube_train_sound" & vbCrLf &
        "[Water]" & vbCrLf & "Number=1" & vbCrLf & "Water1=london" & vbCrLf
    Private Const Water As String =
        "[WaterInfo]" & vbCrLf & "Levels=3" & vbCrLf & "Zones=3" & vbCrLf &
        "[Levels]" & vbCrLf & "Level1=1.5" & vbCrLf & "Level2=-2.25" & vbCrLf & "Level3=7" & vbCrLf &
        "[Zones]" & vbCrLf & "Zone1=-40,0;0,100;1" & vbCrLf & "Zone2=-50,0;0,100;2" & vbCrLf & "Zone3=-60,0;0,100;3" & vbCrLf

    Public Sub New()
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(OutputFolder, "Midtown2.exe"), Path.Combine(Folder, "Midtown2.exe"))
        Environment.CurrentDirectory = Folder
        WriteIni("MM2Hack.ini", Settings)
        WriteIni("london_water.ini", Water)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A game that the launcher started ends first, while the launcher can still reap it.
        For Each p As Process In Process.GetProcessesByName("Midtown2").Concat(Started)
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        ' A tick started Timer2, whose last tick ends the launcher once the game is gone; that must
        ' happen before the next test's form opens.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While Ticked AndAlso Not Form.IsDisposed AndAlso watch.Elapsed.TotalSeconds < 10
            Threading.Thread.Sleep(20)
        Loop
        If Form IsNot Nothing Then Form.Dispose()
        ' A game that is ended but not yet reaped would still be found by name in the next test.
        watch.Restart()
        Do While Process.GetProcessesByName("Midtown2").Length > 0 AndAlso watch.Elapsed.TotalSeconds < 10
            Threading.Thread.Sleep(20)
        Loop
        Environment.CurrentDirectory = OutputFolder
        Directory.Delete(Folder, True)
    End Sub

    Private Sub WriteIni(ByVal FileName As String, ByVal Text As String)
        File.WriteAllText(Path.Combine(Folder, FileName), Text)
    End Sub

    Private Function StartGame() As Process
        Dim game As Process = Process.Start(New ProcessStartInfo(Path.Combine(Folder, "Midtown2.exe")) With {.UseShellExecute = False})
        Started.Add(game)
        Return game
    End Function

    Private Sub ShowForm()
        Form = New Form1()
        Form.Show()
    End Sub

    Private Function Find(Of T As Control)(ByVal Name As String) As T
        Return CType(Form.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Sets what StartMM2 sets before it starts the timer: the game and the chosen feature flags.
    ''' </summary>
    Private Sub Launch(ByVal Game As Process, ByVal ParamArray Flags As String())
        GetType(Form1).GetField("MM2", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, Game)
        For Each flag As String In Flags
            GetType(Form1).GetField(flag, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, True)
        Next
    End Sub

    Private Sub Tick()
        Ticked = True
        GetType(Form1).GetMethod("Timer2_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Function ReadName(ByVal Address As Integer) As String
        Return ReadMemory(Of String)(Address, 32, False).Split(Chr(0))(0)
    End Function

    <Fact>
    Public Sub StartTicksTheBoxesWhoseStoredValueIsExactlyOne()
        ShowForm()
        Assert.Equal("MM2Hack", Form.Text)
        Assert.True(Find(Of CheckBox)("SirenBox").Checked)
        Assert.False(Find(Of CheckBox)("KphBox").Checked)
        Assert.True(Find(Of CheckBox)("PCarsBox").Checked)
        Assert.False(Find(Of CheckBox)("WaterBox").Checked)
        Assert.True(Find(Of CheckBox)("TrainBox").Checked)
    End Sub

    <Fact>
    Public Sub ClosingWritesTheBoxStates()
        ShowForm()
        Find(Of CheckBox)("SirenBox").Checked = False
        Find(Of CheckBox)("KphBox").Checked = True
        Find(Of CheckBox)("WaterBox").Checked = True
        Find(Of CheckBox)("TrainBox").Checked = False
        Form.Close()
        Assert.Contains("Sirens=0" & vbCrLf & "KPH=1" & vbCrLf & "ParkedCars=1" & vbCrLf & "Water=1" & vbCrLf & "Trains=0" & vbCrLf & "[Sirens]",
                        File.ReadAllText(Path.Combine(Folder, "MM2Hack.ini")))
    End Sub

    <Fact>
    Public Sub InspectorWritesAndReadsBackInTheGame()
        StartGame()
        ShowForm()
        For Each entry As String() In {New String() {"Int32Button", "780000", "-123456"}, New String() {"StringButton", "6B167C", "chicago"}}
            Find(Of RadioButton)(entry(0)).Checked = True
            Find(Of TextBox)("WPropText").Text = entry(1)
            Find(Of TextBox)("WValText").Text = entry(2)
            Find(Of Button)("WriteButton").PerformClick()
            Find(Of TextBox)("WValText").Text = ""
            Find(Of Button)("ReadButton").PerformClick()
            Assert.Equal(entry(2), Find(Of TextBox)("WValText").Text.Split(Chr(0))(0))
        Next
        Assert.Equal("chicago", ReadName(&H6B167C))
    End Sub

    <Fact>
    Public Sub SilentStartLaunchesTheGameWithTheOtherArguments()
        Started.Add(Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(OutputFolder, "MM2HACK.exe") & """ -silent -x") With {.UseShellExecute = False, .WorkingDirectory = Folder}))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until Process.GetProcessesByName("Midtown2").Length > 0 OrElse watch.Elapsed.TotalSeconds > 60
            Threading.Thread.Sleep(100)
        Loop
        Dim game As Process = Process.GetProcessesByName("Midtown2")(0)
        Dim args As String() = File.ReadAllText("/proc/" & game.Id & "/cmdline").TrimEnd(Chr(0)).Split(Chr(0))
        Assert.Equal(New String() {"-x", "-nolockcheck"}, args.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub TickPatchesTheCurrentCity()
        Dim game As Process = StartGame()
        ShowForm()
        WriteMemory(7018108, "london", False)
        WriteMemory(6452972, CByte(1), False)
        ' Player: 0x780000 + &HE28 -> 0x781000 + &H48 -> 0x782000 + &H24 holds x, 8 bytes on y.
        WriteMemory(6163776, &H780000, False)
        WriteMemory(&H780E28, &H781000, False)
        WriteMemory(&H781048, &H782000, False)
        WriteMemory(&H782024, 40.0F, False)
        WriteMemory(&H78202C, 50.0F, False)
        ' Speed: 0x783000 + &HCC -> 0x784000 + &H50 -> 0x785000 + &H24C; written to 0x780000 + &HE64.
        WriteMemory(6641552, &H783000, False)
        WriteMemory(&H7830CC, &H784000, False)
        WriteMemory(&H784050, &H785000, False)
        WriteMemory(&H78524C, 60.0F, False)
        Launch(game, "KPH", "CustomSiren", "CustomParkedCars", "TrainSound", "WaterLevels")

        Tick()

        Assert.Equal("siren_uk", ReadName(7012160))
        Assert.Equal("vpbug_london_parked", ReadName(6144160))
        Assert.Equal("tube_train_sound", ReadName(6144108))
        Assert.Equal(-2.25F, ReadMemory(Of Single)(6461836, 4, False))
        Assert.Equal(96.6, ReadMemory(Of Single)(&H780E64, 4, False), 4)
    End Sub

    <Fact>
    Public Sub TickWritesTheDefaultsOverALongerNameForACityWithNoEntry()
        Dim game As Process = StartGame()
        ShowForm()
        Launch(game, "CustomParkedCars", "TrainSound")
        WriteMemory(7018108, "london", False)
        Tick()
        WriteMemory(7018108, "paris", False)
        Tick()
        Assert.Equal("giz_pcar%02d_l", ReadName(6144160))
        Assert.Equal("subwaycar", ReadName(6144108))
    End Sub

    <Fact>
    Public Sub LauncherClosesWhenTheGameHasExited()
        Dim game As Process = StartGame()
        ShowForm()
        game.Kill()
        game.WaitForExit()
        Launch(game)
        Tick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub MalformedCityOrZoneStopsTheStart()
        WriteIni("MM2Hack.ini", Settings.Replace("Siren1=london,siren_uk", "Siren1=london"))
        Assert.Throws(Of IndexOutOfRangeException)(Function() New Form1())
        WriteIni("MM2Hack.ini", Settings)
        WriteIni("london_water.ini", Water.Replace("0,100;1", "0,100;0"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New Form1())
    End Sub

End Class
