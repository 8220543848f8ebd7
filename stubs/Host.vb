' Stand-in for the game's script host program. It loads the script assembly named on the command
' line, creates every class in it that inherits GTA.Script and runs them: ticks, timers, about 30
' frames a second, and the keys and commands read from standard input (see README.md).

Namespace GTA
    Public Module Host
        Friend ReadOnly Clock As Stopwatch = Stopwatch.StartNew()
        Friend ReadOnly Player As New Player()
        Private ReadOnly Scripts As New List(Of Script)
        Private ReadOnly Lines As New BlockingCollection(Of String)
        Private ReadOnly Texts As New Dictionary(Of String, String)
        Private InputPausedUntil As Long
        Private NextFrame As Long
        Private FrameWanted As Boolean

        Public Sub Main(args() As String)
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            For Each type In Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(args(0))).GetTypes()
                If type.IsSubclassOf(GetType(Script)) AndAlso Not type.IsAbstract Then Scripts.Add(CType(Activator.CreateInstance(type), Script))
            Next

            Dim reader As New Thread(Sub()
                                         Dim line As String = Console.ReadLine()
                                         Do Until line Is Nothing
                                             Lines.Add(line)
                                             line = Console.ReadLine()
                                         Loop
                                         Lines.CompleteAdding()
                                     End Sub)
            reader.IsBackground = True
            reader.Start()

            Do Until Lines.IsCompleted AndAlso Not FrameWanted AndAlso Clock.ElapsedMilliseconds >= InputPausedUntil
                RunOnce()
            Loop
            ' Ends the sounds still playing with the run. Under Mono a looped sound that another
            ' Play stopped before it began never ends, and would keep the process alive.
            Environment.Exit(0)
        End Sub

        ''' <summary>
        ''' One pass of the host: takes one line of input, unless a frame asked for is still to be
        ''' printed, then ticks the scripts that are due and not waiting, fires the timers that are
        ''' due and draws a frame every 33 ms.
        ''' </summary>
        Friend Sub RunOnce()
            Dim line As String = Nothing
            If Not FrameWanted AndAlso Clock.ElapsedMilliseconds >= InputPausedUntil AndAlso Lines.TryTake(line) Then Execute(line.Trim())
            For Each script In Scripts
                If Not script.Waiting AndAlso Clock.ElapsedMilliseconds >= script.NextTick Then script.RaiseTick()
            Next
            For Each scriptTimer In Timer.All.ToArray()
                scriptTimer.RunIfDue()
            Next
            If Clock.ElapsedMilliseconds >= NextFrame Then
                NextFrame = Clock.ElapsedMilliseconds + 33
                DrawFrame()
            End If

            Thread.Sleep(1)
        End Sub

        Private Sub Execute(line As String)
            Dim words() As String = line.Split(" "c)
            Dim key As Keys
            If words(0) = "speed" AndAlso Player.Character.isInVehicle() Then
                Player.Character.CurrentVehicle.Speed = CSng(Val(words(1)))
            ElseIf words(0) = "wait" Then
                InputPausedUntil = Clock.ElapsedMilliseconds + CLng(Val(words(1)))
            ElseIf words(0) = "frame" Then
                FrameWanted = True
            ElseIf [Enum].TryParse(words(0), key) Then
                For Each script In Scripts
                    If Not script.Waiting Then script.Press(key)
                Next
            Else
                Console.WriteLine("not understood here: " & line)
            End If
        End Sub

        ''' <summary>
        ''' Raises every script's PerFrameDrawing. When a frame was asked for, prints one line for each
        ''' row of sprites (same Y and tint) with its textures in the order drawn, then the texts.
        ''' </summary>
        Private Sub DrawFrame()
            Dim graphics As New Graphics()
            For Each script In Scripts
                script.Draw(New GraphicsEventArgs(graphics))
            Next

            If FrameWanted Then
                FrameWanted = False
                Console.WriteLine("frame")
                For Each row In graphics.Sprites.GroupBy(Function(sprite) sprite.Key, Function(sprite) sprite.Value)
                    Console.WriteLine("  " & row.Key & ": " & String.Join(" ", row))
                Next
                For Each shown In Texts
                    Console.WriteLine("  text " & shown.Key & ": " & shown.Value)
                Next
            End If
            Texts.Clear()
        End Sub

        ''' <summary>
        ''' DISPLAY_TEXT_WITH_LITERAL_STRING: the text shows at (x, y) in the next frame.
        ''' </summary>
        Friend Sub ShowText(x As Single, y As Single, text As String)
            Texts(x & " " & y) = text
        End Sub
    End Module
End Namespace
