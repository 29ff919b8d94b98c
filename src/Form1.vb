Imports System.Text
Imports System.Globalization
''' <summary>
''' Launches the game process and, on a timer, keeps patching its memory from per-city settings
''' loaded out of INI files in the working directory. The constructor loads parallel city/value
''' lists and water zones, then restores the checkbox states. StartMM2 copies those checkboxes into
''' the private flags and starts Timer2, whose handler reads the current city and player state from
''' fixed addresses and writes the matching value on each tick. The Read and Write buttons give
''' direct typed access to any address, and closing the form writes the checkbox states back.
''' </summary>
Public Class Form1

    Private CustomSiren As Boolean
    Private KPH As Boolean
    Private Lights As Boolean
    Private WaterLevels As Boolean
    Private CustomParkedCars As Boolean
    Private CheatChat As Boolean
    Private TrainSound As Boolean

    ''' <summary>
    ''' Each city list and its value list are filled together, so index i in one always pairs with
    ''' index i in the other.
    ''' </summary>
    Private CustomSiren_Cities As New List(Of String)
    Private CustomSiren_Sirens As New List(Of String)
    Private CustomPCars_Cities As New List(Of String)
    Private CustomPCars_PCars As New List(Of String)
    Private CustomTrains_Cities As New List(Of String)
    Private CustomTrains_Trains As New List(Of String)
    Private CustomWater_Cities As New List(Of String)
    ''' <summary>
    ''' One entry per water city, in CustomWater_Cities order; each zone is four integers x1, y1,
    ''' x2, y2, and the same index in CustomWater_Levels_Values holds that zone's level.
    ''' </summary>
    Private CustomWater_Levels_Zones As New List(Of List(Of List(Of Integer)))
    Private CustomWater_Levels_Values As New List(Of List(Of Single))
    ''' <summary>
    ''' Last city name read from the game; it only changes while the in-game byte checked in the
    ''' tick is 0, so the water code uses the last value seen.
    ''' </summary>
    Private curcity As String = ""
    ''' <summary>
    ''' System.Timers.Timer with a 1 ms interval; Elapsed runs on a thread-pool thread, so the
    ''' handler reads only the flag fields and lists, not the controls. It fires once, and each tick
    ''' starts it again until the game has exited, so ticks never overlap.
    ''' </summary>
    Private WithEvents Timer2 As New Timers.Timer(1) With {.AutoReset = False}

    Private MM2 As Process

    ''' <summary>
    ''' Set by a "-silent" argument; the form is then hidden and the game starts without a click.
    ''' </summary>
    Private Silent As Boolean

#Region " API-Functions"

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" ( _
     ByVal lpAppName As String, _
     ByVal lpKeyName As String, _
     ByVal lpDefault As String, _
     ByVal lpReturnedString As System.Text.StringBuilder, _
     ByVal nSize As Int32, _
     ByVal lpFileName As String) As Int32

    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

#End Region

    ''' <summary>
    ''' Reads "Number" from the section, then keys ValName1..ValNameN, each of the form
    ''' "city,value". For example, Number=2 with Siren1="cityA,valueA" gives cityA at index 0 and
    ''' valueA at index 0. An entry with no comma throws IndexOutOfRangeException, and Number 0 or
    ''' missing adds nothing.
    ''' </summary>
    Public Sub ReadCityList(ByVal Section As String, ByVal ValName As String, ByVal CityList As List(Of String), ByVal ValList As List(Of String))
        Dim cities_amount As Integer = GetPrivateProfileInt(Section, "Number", 0, Environment.CurrentDirectory & "\MM2Hack.ini")
        For i As Integer = 1 To cities_amount
            Dim sb As New StringBuilder(256)
            Dim ret As Integer = GetPrivateProfileString(Section, ValName & i.ToString, "", sb, sb.Capacity, Environment.CurrentDirectory & "\MM2Hack.ini")

            ' The API returns how many characters it copied, so this trims the 256-character
            ' buffer to the real value.
            Dim rets As String = Strings.Left(sb.ToString, ret)
            Dim n As String = rets.Split(","c)(0)
            Dim v As String = rets.Split(","c)(1)

            CityList.Add(n)
            ValList.Add(v)
        Next
    End Sub

    ''' <summary>
    ''' For each city in [Water], opens "&lt;city&gt;_water.ini": [Levels] holds Level1..LevelN as
    ''' invariant-culture floats, and [Zones] holds Zone lines such as "-100,20;50,300;2", meaning
    ''' corners (-100,20) and (50,300) using Level2.
    ''' </summary>
    Public Sub ReadWaterLevels()

        Dim waterlevels_amount As Integer = GetPrivateProfileInt("Water", "Number", 0, Environment.CurrentDirectory & "\MM2Hack.ini")

        For i As Integer = 1 To waterlevels_amount
            Dim cur_city As String = ReadINIString("Water", "Water" & i.ToString, "MM2Hack.ini")
            CustomWater_Cities.Add(cur_city)

            Dim levels_amount As Integer = GetPrivateProfileInt("WaterInfo", "Levels", 0, Environment.CurrentDirectory & "\" & cur_city & "_water.ini")
            Dim zones_amount As Integer = GetPrivateProfileInt("WaterInfo", "Zones", 0, Environment.CurrentDirectory & "\" & cur_city & "_water.ini")

            Dim levels As New List(Of Single)
            For l As Integer = 1 To levels_amount
                Dim curlevel As String = ReadINIString("Levels", "Level" & l.ToString, cur_city & "_water.ini")
                Dim lvl As Single = Single.Parse(curlevel, CultureInfo.InvariantCulture)
                levels.Add(lvl)
            Next

            Dim zones As New List(Of List(Of Integer))
            Dim zones_values As New List(Of Single)
            For z As Integer = 1 To zones_amount


                Dim currzone As String = ReadINIString("Zones", "Zone" & z.ToString, cur_city & "_water.ini")
                ' The three ';' parts must be present, or indexing the array throws.
                Dim string_zone As String() = currzone.Split(";"c)
                Dim zone_zone As String() = string_zone(0).Split(","c)
                Dim zone_pos As String() = string_zone(1).Split(","c)
                Dim x1 As Integer = Integer.Parse(zone_zone(0))
                Dim y1 As Integer = Integer.Parse(zone_zone(1))
                Dim x2 As Integer = Integer.Parse(zone_pos(0))
                Dim y2 As Integer = Integer.Parse(zone_pos(1))
                Dim zone_lvl As Integer = Integer.Parse(string_zone(2))

                Dim zone As New List(Of Integer)
                zone.Add(x1)
                zone.Add(y1)
                zone.Add(x2)
                zone.Add(y2)
                ' Level numbers in the file are 1-based, so zone level 2 takes levels(1); 0 or a
                ' number above the level count throws.
                zones_values.Add(levels(zone_lvl - 1))

                zones.Add(zone)
            Next

            CustomWater_Levels_Zones.Add(zones)
            CustomWater_Levels_Values.Add(zones_values)
        Next

    End Sub

    ''' <summary>
    ''' Reads one value from an INI file named relative to the working directory, returning an empty
    ''' string when the key is missing.
    ''' </summary>
    Public Function ReadINIString(ByVal Section As String, ByVal ValName As String, ByVal FileName As String) As String
        Dim sb As New StringBuilder(256)
        Dim ret As Integer = GetPrivateProfileString(Section, ValName, "", sb, sb.Capacity, Environment.CurrentDirectory & "\" & FileName)
        Return Strings.Left(sb.ToString, ret)
    End Function

    ''' <summary>
    ''' Arguments other than "-silent" are appended to the command-line box, each after a space, and
    ''' are later passed on to the game.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Silent = False
        For Each s As String In My.Application.CommandLineArgs

            If s = "-silent" Then
                Silent = True
            Else
                CommandLineText.Text = CommandLineText.Text & " " & s
            End If
        Next

        ' The lists must be loaded before the game starts, because the tick handler only searches
        ' them.
        ReadCityList("Sirens", "Siren", CustomSiren_Cities, CustomSiren_Sirens)
        ReadCityList("ParkedCars", "PCar", CustomPCars_Cities, CustomPCars_PCars)
        ReadCityList("Trains", "Train", CustomTrains_Cities, CustomTrains_Trains)
        ReadWaterLevels()

        ' Only a stored value of exactly 1 checks a box; a missing key reads as 0.
        If GetPrivateProfileInt("Settings", "Sirens", 0, Environment.CurrentDirectory & "\MM2Hack.ini") = 1 Then SirenBox.Checked = True
        If GetPrivateProfileInt("Settings", "KPH", 0, Environment.CurrentDirectory & "\MM2Hack.ini") = 1 Then KphBox.Checked = True
        If GetPrivateProfileInt("Settings", "ParkedCars", 0, Environment.CurrentDirectory & "\MM2Hack.ini") = 1 Then PCarsBox.Checked = True
        If GetPrivateProfileInt("Settings", "Water", 0, Environment.CurrentDirectory & "\MM2Hack.ini") = 1 Then WaterBox.Checked = True
        If GetPrivateProfileInt("Settings", "Trains", 0, Environment.CurrentDirectory & "\MM2Hack.ini") = 1 Then TrainBox.Checked = True

        If Silent Then Me.Visible = False

    End Sub

    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Silent Then
            Me.Visible = False
            StartMM2()
        End If
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 turns a checked box into 1 and an unchecked one into 0, matching the "= 1"
    ''' tests in the constructor.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FormClosed

        WritePrivateProfileString("Settings", "Sirens", Convert.ToInt32(SirenBox.Checked).ToString(), Environment.CurrentDirectory & "\MM2Hack.ini")
        WritePrivateProfileString("Settings", "KPH", Convert.ToInt32(KphBox.Checked).ToString(), Environment.CurrentDirectory & "\MM2Hack.ini")
        WritePrivateProfileString("Settings", "ParkedCars", Convert.ToInt32(PCarsBox.Checked).ToString(), Environment.CurrentDirectory & "\MM2Hack.ini")
        WritePrivateProfileString("Settings", "Water", Convert.ToInt32(WaterBox.Checked).ToString(), Environment.CurrentDirectory & "\MM2Hack.ini")
        WritePrivateProfileString("Settings", "Trains", Convert.ToInt32(TrainBox.Checked).ToString(), Environment.CurrentDirectory & "\MM2Hack.ini")

    End Sub

    ''' <summary>
    ''' The address is parsed as hexadecimal, so "1A2B" means 6699, while the value is parsed as
    ''' decimal in the current culture. Any parse or write error is shown in a message box.
    ''' </summary>
    Private Sub WriteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteButton.Click
        Try
            If ByteButton.Checked Then
                WriteMemory(Convert.ToInt32(WPropText.Text, 16), Convert.ToByte(WValText.Text), False)
            ElseIf Int32Button.Checked Then
                WriteMemory(Convert.ToInt32(WPropText.Text, 16), Convert.ToInt32(WValText.Text), False)
            ElseIf FloatButton.Checked Then
                WriteMemory(Convert.ToInt32(WPropText.Text, 16), Convert.ToSingle(WValText.Text), False)
            ElseIf StringButton.Checked Then
                WriteMemory(Convert.ToInt32(WPropText.Text, 16), WValText.Text, False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ReadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadButton.Click
        Try
            If ByteButton.Checked Then
                Dim val As Byte = ReadMemory(Of Byte)(Convert.ToInt32(WPropText.Text, 16), 1, False)
                WValText.Text = Convert.ToString(val)
            ElseIf Int32Button.Checked Then
                Dim val As Int32 = ReadMemory(Of Int32)(Convert.ToInt32(WPropText.Text, 16), 4, False)
                WValText.Text = Convert.ToString(val)
            ElseIf FloatButton.Checked Then
                Dim val As Single = ReadMemory(Of Single)(Convert.ToInt32(WPropText.Text, 16), 4, False)
                WValText.Text = Convert.ToString(val)
            ElseIf StringButton.Checked Then
                ' Strings are always read as 32 bytes, whatever their real length.
                Dim val As String = ReadMemory(Of String)(Convert.ToInt32(WPropText.Text, 16), 32, False)
                WValText.Text = val
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the launcher once the game process has exited. Otherwise it applies each feature
    ''' enabled at launch, so changing a checkbox later has no effect until the next start.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Elapsed

        If MM2.HasExited Then
            Application.Exit()
        Else
            Try
            If KPH Then
                ' Each step below reads a pointer and adds an offset, so every read depends on the
                ' value found by the one before it.
                Dim playerspeed As Integer = ReadMemory(Of Integer)(6163776, 4, False) + &HE64
                Dim ptr1 As Integer = ReadMemory(Of Integer)(6641552, 4, False) + &HCC
                Dim ptr2 As Integer = ReadMemory(Of Integer)(ptr1, 4, False) + &H50
                Dim ptr3 As Integer = ReadMemory(Of Integer)(ptr2, 4, False) + &H24C
                Dim speed As Single = ReadMemory(Of Single)(ptr3, 4, False)

                ' When this byte is 0 the speed is multiplied by 1.61, turning 60 mph into 96.6;
                ' otherwise the raw value is written back.
                Dim ingame As Byte = ReadMemory(Of Byte)(7018879, 1, False)
                If ingame = 0 Then
                    WriteMemory(playerspeed, speed * 1.61F, False)
                Else
                    WriteMemory(playerspeed, speed, False)
                End If
            End If

            Dim ingame_checker As Byte = ReadMemory(Of Byte)(6837439, 1, False)
            If ingame_checker = 0 Then
                ' The name is read as 32 bytes and cut at the first NUL character.
                curcity = ReadMemory(Of String)(7018108, 32, False).Split(Chr(0))(0)
                ' There is no fallback value here, so a city with no entry keeps whatever siren
                ' value was last written. If a city appears twice, each match is written in turn
                ' and the last one stays.
                If CustomSiren Then
                    For i As Integer = 0 To CustomSiren_Cities.Count - 1
                        If curcity = CustomSiren_Cities.Item(i) Then
                            WriteMemory(7012160, CustomSiren_Sirens.Item(i), False)
                        End If
                    Next
                End If
                If CustomParkedCars Then
                    Dim setself As Boolean = False
                    For i As Integer = 0 To CustomPCars_Cities.Count - 1
                        If curcity = CustomPCars_Cities.Item(i) Then
                            WriteMemory(6144160, CustomPCars_PCars.Item(i), False)
                            setself = True
                        End If
                    Next
                    ' When no entry matches the current city, the default pattern string is
                    ' written back, so a value from the previous city does not carry over.
                    If setself = False Then
                        WriteMemory(6144160, "giz_pcar%02d_l", False)
                    End If
                End If
                If TrainSound Then
                    Dim setself As Boolean = False
                    For i As Integer = 0 To CustomTrains_Cities.Count - 1
                        If curcity = CustomTrains_Cities.Item(i) Then
                            WriteMemory(6144108, CustomTrains_Trains.Item(i), False)
                            setself = True
                        End If
                    Next
                    If setself = False Then
                        WriteMemory(6144108, "subwaycar", False)
                    End If
                End If
            End If

            If Lights Then
            End If

            'Waterlevels
            Dim in_game As Byte = ReadMemory(Of Byte)(6452972, 1, False)

            ' This uses a different in-game byte from the city check above, so it can run while
            ' curcity still holds a city from earlier.
            If in_game = 1 Then
                If WaterLevels Then
                    For c As Integer = 0 To CustomWater_Cities.Count - 1
                        If curcity = CustomWater_Cities.Item(c) Then

                            Dim player_ptr_1 As Integer = ReadMemory(Of Integer)(6163776, 4, False) + &HE28
                            Dim player_ptr_2 As Integer = ReadMemory(Of Integer)(player_ptr_1, 4, False) + &H48
                            Dim player_ptr_3 As Integer = ReadMemory(Of Integer)(player_ptr_2, 4, False) + &H24
                            ' The x coordinate is negated before testing, so a game x of 40 is
                            ' compared as -40 against the zone bounds.
                            Dim x_pos As Single = -ReadMemory(Of Single)(player_ptr_3, 4, False)
                            Dim y_pos As Single = ReadMemory(Of Single)(player_ptr_3 + 8, 4, False)

                            For z As Integer = 0 To CustomWater_Levels_Zones.Item(c).Count - 1
                                Dim found_zone As Boolean = False
                                Dim x1 As Integer = CustomWater_Levels_Zones.Item(c).Item(z).Item(0)
                                Dim y1 As Integer = CustomWater_Levels_Zones.Item(c).Item(z).Item(1)
                                Dim x2 As Integer = CustomWater_Levels_Zones.Item(c).Item(z).Item(2)
                                Dim y2 As Integer = CustomWater_Levels_Zones.Item(c).Item(z).Item(3)
                                ' The bounds are strict, so a player exactly on a zone edge is
                                ' outside it. Corners must be given with x1 < x2 and y1 < y2, or
                                ' the zone never matches.
                                If (x_pos > x1 And x_pos < x2 And y_pos > y1 And y_pos < y2) Then
                                    found_zone = True
                                End If
                                If found_zone = True Then
                                    WriteMemory(6461836, CustomWater_Levels_Values.Item(c).Item(z), False)
                                    ' The first zone in file order that contains the player wins;
                                    ' if no zone matches, nothing is written and the level stays
                                    ' as it was.
                                    GoTo exit_loop
                                End If
                            Next
                        End If
exit_loop:

                    Next

                End If
            End If

            If CheatChat Then
            End If
            Finally
                ' A tick that failed on a read still starts the next one.
                Timer2.Start()
            End Try

        End If


    End Sub

    Private Sub StartMM2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartMM2Button.Click
        StartMM2()
    End Sub

    ''' <summary>
    ''' The executable is started by a relative name, so it is looked up from the working directory.
    ''' </summary>
    Private Sub StartMM2()
        Dim hwnd As IntPtr
        Dim info As New ProcessStartInfo
        info.FileName = "Midtown2.exe"
        ' " -nolockcheck" is always added after the user's arguments.
        info.Arguments = CommandLineText.Text & " -nolockcheck"
        MM2 = Process.Start(info)
        ' Busy-waits until the game has a main window, so no memory is written before the window
        ' exists.
        Do
            hwnd = MM2.MainWindowHandle
        Loop Until hwnd <> System.IntPtr.Zero

        ' Copies each checkbox into its flag once; the tick handler reads only these flags.
        If KphBox.Checked = True Then
            WriteMemory(4218620, Enumerable.Repeat(Of Byte)(&H90, 6).ToArray, False)
            KPH = True
        End If
        If SirenBox.Checked = True Then
            CustomSiren = True
        End If
        If PCarsBox.Checked = True Then
            CustomParkedCars = True
        End If
        If WaterBox.Checked = True Then
            WaterLevels = True
        End If
        If TrainBox.Checked = True Then
            TrainSound = True
        End If

        ' The timer starts only after the flags are set, so the first tick already sees the chosen
        ' features.
        Timer2.Enabled = True
        Timer2.Start()

    End Sub

End Class
