''' <summary>
''' Presses the trainer keys through a full host run. F5 on foot spawns and seats the player in a
''' SENTINEL, while F5 in the car only releases it. F6 heals, and in a car also repairs and washes.
''' F7 clears the wanted level, and the HUD shows the clock, plus 28 MPH for speed 10.4.
''' </summary>
Public Class TrainerTests
    Inherits HostRun

    <Fact>
    Public Sub HudShowsTheClockAndTheSpeedInACar()
        Dim drawn() As String = Frames(Run("frame", "F5", "speed 10.4", "frame"))
        Assert.Matches("^  text 0.05 0.93: \d\d:\d\d$", drawn(0))
        Assert.Contains("text 0.15 0.93: 28 MPH", drawn(1))
    End Sub

    <Fact>
    Public Sub F5SpawnsASentinelOnFootOnly()
        Assert.Equal("SENTINEL created at 100 200 10" & vbLf & "player warped into SENTINEL as Driver" & vbLf & "SENTINEL no longer needed by the script" & vbLf,
                     Run("F5", "F5"))
    End Sub

    <Fact>
    Public Sub F6HealsAndInACarRepairsAndWashes()
        Dim output As String = Run("F6", "F5", "F6")
        Assert.StartsWith("player Health 100" & vbLf & "SENTINEL created", output)
        Assert.EndsWith("player Health 100" & vbLf & "vehicle repaired" & vbLf & "vehicle washed" & vbLf, output)
    End Sub

    <Fact>
    Public Sub F7ClearsTheWantedLevel()
        Assert.Equal("wanted level 0" & vbLf, Run("F7"))
    End Sub
End Class
