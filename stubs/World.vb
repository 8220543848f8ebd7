' Stand-in for the game world that the script host lends to the scripts: the player, vehicles, the
' game clock and natives. Nothing is simulated or drawn; each change to the world prints one line.
Namespace GTA
    Public Enum VehicleSeat
        Driver
    End Enum

    Public Enum ExplosionType
        [Default]
    End Enum

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Overrides Function ToString() As String
            Return X & " " & Y & " " & Z
        End Function
    End Structure

    Public Class Player
        Public ReadOnly Property Character As New Ped()

        Public WriteOnly Property WantedLevel As Integer
            Set(value As Integer)
                Console.WriteLine("wanted level " & value)
            End Set
        End Property
    End Class

    Public Class Ped
        ''' <summary>
        ''' The position is fixed at (100, 200, 10) whatever vehicles or warps do. In the game it
        ''' reports where the character really stands.
        ''' </summary>
        Public ReadOnly Property Position As New Vector3(100, 200, 10)
        Public Property CurrentVehicle As Vehicle

        Public Function isInVehicle() As Boolean
            Return CurrentVehicle IsNot Nothing
        End Function

        Public Sub WarpIntoVehicle(vehicle As Vehicle, seat As VehicleSeat)
            CurrentVehicle = vehicle
            Console.WriteLine("player warped into " & vehicle.Model & " as " & seat.ToString())
        End Sub

        Public WriteOnly Property Health As Integer
            Set(value As Integer)
                Console.WriteLine("player Health " & value)
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(value As Boolean)
                Console.WriteLine("player Visible " & value)
            End Set
        End Property

        Public WriteOnly Property FreezePosition As Boolean
            Set(value As Boolean)
                Console.WriteLine("player FreezePosition " & value)
            End Set
        End Property

        Public WriteOnly Property CanBeDraggedOutOfVehicle As Boolean
            Set(value As Boolean)
                Console.WriteLine("player CanBeDraggedOutOfVehicle " & value)
            End Set
        End Property
    End Class

    Public Class Vehicle
        Friend ReadOnly Model As String
        Public ReadOnly Property Position As Vector3
        Private Velocity As Single

        Friend Sub New(model As String, position As Vector3)
            Me.Model = model
            Me.Position = position
        End Sub

        Public Property Speed As Single
            Get
                Return Velocity
            End Get
            Set(value As Single)
                ' This stores and prints the value, but nothing moves. In the game the car takes
                ' this speed.
                Velocity = value
                Console.WriteLine("vehicle Speed " & value)
            End Set
        End Property

        ''' <summary>
        ''' The car always faces north: the offset is added to its position as it is.
        ''' </summary>
        Public Function GetOffsetPosition(offset As Vector3) As Vector3
            Return New Vector3(Position.X + offset.X, Position.Y + offset.Y, Position.Z + offset.Z)
        End Function

        Public WriteOnly Property CanBeDamaged As Boolean
            Set(value As Boolean)
                Console.WriteLine("vehicle CanBeDamaged " & value)
            End Set
        End Property

        Public WriteOnly Property EngineRunning As Boolean
            Set(value As Boolean)
                Console.WriteLine("vehicle EngineRunning " & value)
            End Set
        End Property

        Public WriteOnly Property FreezePosition As Boolean
            Set(value As Boolean)
                Console.WriteLine("vehicle FreezePosition " & value)
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(value As Boolean)
                Console.WriteLine("vehicle Visible " & value)
            End Set
        End Property

        Public Sub Repair()
            Console.WriteLine("vehicle repaired")
        End Sub

        Public Sub Wash()
            Console.WriteLine("vehicle washed")
        End Sub

        Public Sub NoLongerNeeded()
            Console.WriteLine(Model & " no longer needed by the script")
        End Sub
    End Class

    Public NotInheritable Class World
        ''' <summary>
        ''' The game clock starts at the machine's local time and runs in real time; this is how far
        ''' SET_TIME_OF_DAY has moved it.
        ''' </summary>
        Private Shared ClockOffset As TimeSpan

        Public Shared ReadOnly Property CurrentDate As DateTime
            Get
                Return DateTime.Now + ClockOffset
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDayTime As TimeSpan
            Get
                Return CurrentDate.TimeOfDay
            End Get
        End Property

        Friend Shared Sub SetTimeOfDay(hours As Integer, minutes As Integer)
            ClockOffset = CurrentDate.Date.AddHours(hours).AddMinutes(minutes) - DateTime.Now
            Console.WriteLine("clock " & CurrentDate.ToString("HH:mm"))
        End Sub

        Public Shared Function CreateVehicle(model As String, position As Vector3) As Vehicle
            Console.WriteLine(model & " created at " & position.ToString())
            Return New Vehicle(model, position)
        End Function

        ''' <summary>
        ''' Only the position is printed. Type, power, sound, invisibility and camera shake are
        ''' ignored, and nothing explodes, whereas the game creates a real explosion there.
        ''' </summary>
        Public Shared Sub AddExplosion(position As Vector3, type As ExplosionType, power As Single, playSound As Boolean, invisible As Boolean, cameraShake As Single)
            Console.WriteLine("explosion at " & position.ToString())
        End Sub

        Public Shared Sub StartFire(position As Vector3)
            Console.WriteLine("fire at " & position.ToString())
        End Sub
    End Class

    Public NotInheritable Class Game
        Public Shared Sub DisplayText(text As String)
            Console.WriteLine(text)
        End Sub
    End Class
End Namespace

Namespace GTA.Native
    Public NotInheritable Class [Function]
        Public Shared Sub [Call](name As String, ParamArray args() As Object)
            ' Only these two natives are imitated. Any other name is printed with its arguments as
            ' one line and changes nothing, while the game runs the native itself.
            Select Case name
                Case "SET_TIME_OF_DAY"
                    World.SetTimeOfDay(args(0), args(1))
                Case "DISPLAY_TEXT_WITH_LITERAL_STRING"
                    Host.ShowText(args(0), args(1), args(3))
                Case Else
                    Console.WriteLine(String.Join(" ", {name}.Concat(args.Select(Function(arg) CStr(arg)))))
            End Select
        End Sub
    End Class
End Namespace
