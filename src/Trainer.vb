' Binds F5, F6 and F7 to spawning a car, healing and repairing, and clearing the wanted level.
' Each tick draws the game clock and, while driving, the speed, unless OnTimeTravel.txt exists.
Imports GTA
Imports System.Windows.Forms
Imports GTA.Native
Imports System.IO

Public Class Trainer
    Inherits GTA.Script

    Sub New()
        ' One millisecond makes Tick run as often as possible, so the overlay is redrawn every
        ' frame.
        Interval = 1
        'Control binding.
        BindKey(Keys.F5, AddressOf Me.SpawnCar)
        BindKey(Keys.F6, AddressOf Me.Health)
        BindKey(Keys.F7, AddressOf Me.WantedLevel)
    End Sub

    Private Sub Trainer_Tick(sender As Object, e As EventArgs) Handles Me.Tick
        If Not File.Exists("OnTimeTravel.txt") Then
            [Function].Call("DISPLAY_TEXT_WITH_LITERAL_STRING", 0.05F, 0.93F, "STRING", GetZero(World.CurrentDate.Hour) + ":" + GetZero(World.CurrentDate.Minute))
            If Player.Character.isInVehicle() Then
                ' Speed is multiplied by 2.7 and rounded by CInt, so 10 shows as 27 MPH.
                [Function].Call("DISPLAY_TEXT_WITH_LITERAL_STRING", 0.15F, 0.93F, "STRING", CInt(Player.Character.CurrentVehicle.Speed * 2.7) & " MPH")
            End If
        End If
    End Sub

    Sub SpawnCar()
        'Spawn & warp into a car.
        If Not Player.Character.isInVehicle() Then
            Dim Car As Vehicle = GTA.World.CreateVehicle("SENTINEL", Player.Character.Position)
            Player.Character.WarpIntoVehicle(Car, VehicleSeat.Driver)
            ' Marks the car so the game may remove it later.
            Car.NoLongerNeeded()
        End If

    End Sub


    Sub Health()
        'Heals the player.
        Player.Character.Health = 100


        'Repairs the car, if the player's in a vehicle.
        If Player.Character.isInVehicle() Then
            Player.Character.CurrentVehicle.Repair()
            Player.Character.CurrentVehicle.Wash()
        End If
    End Sub

    Sub WantedLevel()
        'Removes the wanted level.
        Player.WantedLevel = 0
    End Sub

    'For turning e.g. 1:8 -> 01:08.
    Function GetZero(number As String) As String
        ' The string is compared numerically, so 8 becomes "08" while 12 stays "12".
        GetZero = If(number < 10, "0" & number, number)
    End Function
End Class
