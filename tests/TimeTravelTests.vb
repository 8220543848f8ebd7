Imports System.Text.RegularExpressions

''' <summary>
''' Each test starts a new host process in its own temporary folder, so nothing carries over between
''' tests.
''' </summary>
Public Class TimeTravelTests
    Inherits HostRun

    ''' <summary>
    ''' F5 on foot spawns the SENTINEL and seats the player, as TrainerTests shows. Add then turns
    ''' the circuits on.
    ''' </summary>
    Const InCarCircuitsOn As String = "F5" & vbLf & "Add"
    ''' <summary>
    ''' This is the red row as Frames returns it: the key Y 0.3 with tint Red, then texture names in
    ''' drawing order, with the colon sprites removed.
    ''' </summary>
    Const DefaultDestination As String = "0.3 Red: nov 0 5 1 9 5 5 puntosu 0 6 0 0"

    <Fact>
    Public Sub LoadRemovesTheMarkerFileOfAnInterruptedRun()
        ' The host runs with Folder as its working directory. Loading alone, with no key pressed,
        ' must delete this leftover file.
        File.WriteAllText(Path.Combine(Folder, "OnTimeTravel.txt"), "")
        Run()
        Assert.False(File.Exists(Path.Combine(Folder, "OnTimeTravel.txt")))
    End Sub

    <Fact>
    Public Sub AddTurnsTheCircuitsOnAndOffInACarOnly()
        ' The output must begin with the spawn line, so the first Add, on foot, printed nothing.
        Dim output As String = Run("Add", InCarCircuitsOn, "Add")
        Assert.StartsWith("SENTINEL created", output)
        Assert.EndsWith("Time circuits on" & vbLf & "Time circuits off" & vbLf, output)
    End Sub

    <Fact>
    Public Sub ColonBlinksEvery500MsWhileTheCircuitsAreOnAndStopsWithThem()
        ' withColon keeps the dp sprites. The colon must show right after switching on and be gone
        ' 700 ms later, and after off and on again it is absent too.
        Dim drawn() As String = Frames(Run(InCarCircuitsOn, "frame", "wait 700", "frame", "Add", "wait 600", "Add", "frame"), withColon:=True)
        Assert.Contains("0.3 Red: nov 0 5 1 9 5 5 puntosu 0 6 dp 0 0", drawn(0))
        Assert.Contains(DefaultDestination, drawn(1))
        Assert.Contains(DefaultDestination, drawn(2))
    End Sub

    <Fact>
    Public Sub SubtractRefuelsOnceInACarAndTheEmptySpriteGoes()
        ' Only one recharge line may appear. The white empty sprite at Y 0.27 is drawn before it
        ' and gone after.
        Dim output As String = Run("Subtract", InCarCircuitsOn, "frame", "Subtract", "Subtract", "frame")
        Assert.Single(Regex.Matches(output, "Mr. Fusion recharged"))
        Assert.Contains("0.27 White: empty", Frames(output)(0))
        Assert.DoesNotContain("empty", Frames(output)(1))
    End Sub

    <Fact>
    Public Sub MultiplySelectsCutsceneModeInACarOnly()
        ' The two presses on foot report Instant; in the car the presses report Cutscene, then
        ' Instant.
        Dim output As String = Run("Multiply", "Multiply", "F5", "Multiply", "Multiply")
        Assert.Equal({"Instant", "Instant", "Cutscene", "Instant"},
                     output.Split(CChar(vbLf)).Where(Function(line) line.EndsWith(" mode selected")).Select(Function(line) line.Split(" "c)(0)))
    End Sub

    <Fact>
    Public Sub KeypadEntersTheDestinationWithTheCircuitsOnInACar()
        ' Twelve digits read month, day, year, hour and minute: 10 21 1985 22 30 gives oct 2 1 1 9
        ' 8 5 puntogiu 1 0 3 0. The digits typed before the car leave the default. The frame right
        ' after Enter has no red row, hence the wait 700.
        Dim drawn() As String = Frames(Run(Keypad("12"), InCarCircuitsOn, "Enter", "frame", Keypad("102119852230"), "Enter", "frame", "wait 700", "frame"))
        Assert.Contains(DefaultDestination, drawn(0))
        Assert.DoesNotContain("Red", drawn(1))
        Assert.Contains("0.3 Red: oct 2 1 1 9 8 5 puntogiu 1 0 3 0", drawn(2))
    End Sub

    <Fact>
    Public Sub DashboardDrawsThreeRowsInACarWithTheCircuitsOn()
        ' No row is drawn until the circuits are on. The green row may show either half of the day
        ' and any time.
        Dim drawn() As String = Frames(Run("frame", "F5", "frame", "Add", "frame"))
        Assert.DoesNotContain("Red", drawn(0) & drawn(1))
        Assert.Contains("0.27 White: empty", drawn(2))
        Assert.Contains(DefaultDestination, drawn(2))
        Assert.Matches("0.33 Green: oct 2 6 1 9 8 5 punto(su|giu)( \d){4}\n", drawn(2))
        Assert.Contains("0.36 Gold: oct 2 6 1 9 8 5 puntosu 0 1 2 0", drawn(2))
    End Sub

    <Fact>
    Public Sub SparksAt80AndMuteBelowPlayWithoutAJump()
        Assert.DoesNotContain("explosion", Run(InCarCircuitsOn, "Subtract", "speed 29.6", "wait 50", "speed 29.5", "wait 50"))
    End Sub

    <Fact>
    Public Sub InstantJumpMakesTheDestinationThePresent()
        ' Eight digits change only the date, so the jump lands on jul 04 1776 at 06:00 and the
        ' former present moves to the gold row.
        Dim output As String = Run(InCarCircuitsOn, "Multiply", Keypad("07041776"), "Enter", "Subtract", "speed 32.6", "wait 50", "frame")
        Assert.Contains("explosion at 100 200 10" & vbLf & "clock 06:00" & vbLf & "CLEAR_AREA 100 200 10 100 1" & vbLf &
                        "RELEASE_WEATHER" & vbLf & "FORCE_WEATHER 1" & vbLf & "wanted level 0" & vbLf, output)
        Assert.DoesNotContain("Visible", output)
        Dim frame As String = Frames(output)(0)
        Assert.Contains("0.27 White: empty", frame)
        Assert.Contains("0.33 Green: jul 0 4 1 7 7 6 puntosu 0 6 0 0", frame)
        Assert.Matches("0.36 Gold: oct 2 6 1 9 8 5 punto(su|giu)( \d){4}\n", frame)
        Assert.Contains("text 0.05 0.93: 06:00", frame)
    End Sub

    <Fact>
    Public Sub CutsceneJumpHidesAndFreezesTheCarFor5SecondsThenRestoresIt()
        Dim output As String = Run(InCarCircuitsOn, "Subtract", "speed 32.6", "wait 1000", "frame", "wait 6000", "frame")
        Dim drawn() As String = Frames(output)
        Assert.Equal("", drawn(0))
        ' Offsets are added without heading: 100 - 0.7 = 99.3, 200 + 2.7 = 202.7 and 10 - 0.6 =
        ' 9.4.
        Assert.Contains("fire at 99.3 202.7 9.4" & vbLf & "fire at 100.7 202.7 9.4" & vbLf, output)
        Assert.Contains("vehicle Visible False" & vbLf, output)
        Assert.Contains("clock 06:00" & vbLf & "CLEAR_AREA 100 200 10 100 1" & vbLf & "RELEASE_WEATHER" & vbLf & "FORCE_WEATHER 1" & vbLf & "wanted level 0" & vbLf &
                        String.Concat(Enumerable.Repeat("explosion at 100 200 10" & vbLf, 3)) &
                        "vehicle CanBeDamaged True" & vbLf & "player FreezePosition False" & vbLf & "player CanBeDraggedOutOfVehicle True" & vbLf &
                        "player Visible True" & vbLf & "vehicle EngineRunning True" & vbLf & "vehicle FreezePosition False" & vbLf &
                        "vehicle Visible True" & vbLf & "vehicle Speed 32.6" & vbLf, output)
        Assert.Contains("0.33 Green: nov 0 5 1 9 5 5 puntosu 0 6 0 0", drawn(1))
        Assert.Contains("text 0.05 0.93: 06:00", drawn(1))
        Assert.False(File.Exists(Path.Combine(Folder, "OnTimeTravel.txt")))
    End Sub

    ''' <summary>
    ''' Four-digit commits go through GetTime and change only the time, with no blink.
    ''' </summary>
    <Fact>
    Public Sub GetTimeGivesATwelveHourFaceWithAOrP()
        ' Hour 00 stays 0 0 with puntosu, 12 gets puntogiu, and 15 and 22 drop by 12 to 0 3 and 1
        ' 0.
        Dim drawn() As String = Frames(Run(InCarCircuitsOn, Keypad("0015"), "Enter", "frame", Keypad("1230"), "Enter", "frame",
                                            Keypad("1545"), "Enter", "frame", Keypad("2205"), "Enter", "frame"))
        Assert.Contains("0.3 Red: nov 0 5 1 9 5 5 puntosu 0 0 1 5", drawn(0))
        Assert.Contains("0.3 Red: nov 0 5 1 9 5 5 puntogiu 1 2 3 0", drawn(1))
        Assert.Contains("0.3 Red: nov 0 5 1 9 5 5 puntogiu 0 3 4 5", drawn(2))
        Assert.Contains("0.3 Red: nov 0 5 1 9 5 5 puntogiu 1 0 0 5", drawn(3))
    End Sub

    <Fact>
    Public Sub PresentRowTakesItsTimeFromTheGameClock()
        ' The second refuel jumps again at the speed still held, so gold keeps 00:05.
        Dim drawn() As String = Frames(Run(InCarCircuitsOn, "Multiply", Keypad("0005"), "Enter", "Subtract", "speed 32.6", "frame",
                                            Keypad("1507"), "Enter", "Subtract", "wait 50", "frame"))
        Assert.Contains("0.33 Green: nov 0 5 1 9 5 5 puntosu 0 0 0 5", drawn(0))
        Assert.Contains("text 0.05 0.93: 00:05", drawn(0))
        Assert.Contains("0.33 Green: nov 0 5 1 9 5 5 puntogiu 0 3 0 7", drawn(1))
        Assert.Contains("0.36 Gold: nov 0 5 1 9 5 5 puntosu 0 0 0 5", drawn(1))
    End Sub

    <Fact>
    Public Sub EntryAppliesUpperBoundsAndDropsOtherCounts()
        ' Month 13 becomes 12, day 32 becomes 31, hour 24 becomes 23 and minute 60 becomes 59. The
        ' three-digit entry changes nothing.
        Dim drawn() As String = Frames(Run(InCarCircuitsOn, Keypad("13322001"), "Enter", "wait 700", "frame", Keypad("2460"), "Enter", "frame",
                                            Keypad("133219992460"), "Enter", "wait 700", "frame", Keypad("123"), "Enter", "frame",
                                            Keypad("0930"), "Enter", "frame"))
        Assert.Contains("0.3 Red: dec 3 1 2 0 0 1 puntosu 0 6 0 0", drawn(0))
        Assert.Contains("0.3 Red: dec 3 1 2 0 0 1 puntogiu 1 1 5 9", drawn(1))
        Assert.Contains("0.3 Red: dec 3 1 1 9 9 9 puntogiu 1 1 5 9", drawn(2))
        Assert.Contains("0.3 Red: dec 3 1 1 9 9 9 puntogiu 1 1 5 9", drawn(3))
        Assert.Contains("0.3 Red: dec 3 1 1 9 9 9 puntosu 0 9 3 0", drawn(4))
    End Sub

    ''' <summary>
    ''' CInt(speed * 2.7): 32.4 gives 87 and 32.6 gives 88. One jump per refuel.
    ''' </summary>
    <Fact>
    Public Sub JumpNeeds88AndFuelAndHappensOncePerRefuel()
        ' The first 32.6 comes before any fuel, so no jump. Each refuel then gives one explosion,
        ' the second at the unchanged speed.
        Dim output As String = Run(InCarCircuitsOn, "Multiply", "speed 32.6", "speed 32.4", "Subtract", "speed 32.6", "wait 50", "Subtract")
        Assert.Equal({"vehicle Speed 32.6", "vehicle Speed 32.4", "Mr. Fusion recharged", "vehicle Speed 32.6", "explosion at 100 200 10",
                      "Mr. Fusion recharged", "explosion at 100 200 10"},
                     output.Split(CChar(vbLf)).Where(Function(line) line.StartsWith("vehicle Speed") OrElse line.StartsWith("explosion") OrElse line.StartsWith("Mr.")))
    End Sub
End Class
