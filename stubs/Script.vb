' Stand-in for the script host's scripting types: the Script base class that the host creates and
' runs, its timers, key and drawing events, and the textures it loads from the script's assembly.

Namespace GTA
    Public MustInherit Class Script
        Public Property Interval As Integer
        Public Event Tick As EventHandler
        Public Event KeyDown(sender As Object, e As KeyEventArgs)
        Public Event PerFrameDrawing(sender As Object, e As GraphicsEventArgs)
        Private ReadOnly Bindings As New Dictionary(Of Keys, Action)
        Friend Waiting As Boolean
        Friend NextTick As Long

        Protected ReadOnly Property Player As Player
            Get
                Return Host.Player
            End Get
        End Property

        Protected ReadOnly Property Resources As New ScriptResources(Me.GetType().Assembly)

        Protected Sub BindKey(key As Keys, action As Action)
            Bindings(key) = action
        End Sub

        ''' <summary>
        ''' Pauses the calling handler for ms while the host goes on with the other scripts, the
        ''' timers, the frames and the input. Keys don't reach this script meanwhile.
        ''' </summary>
        Protected Sub Wait(ms As Integer)
            Dim done As Long = Host.Clock.ElapsedMilliseconds + ms
            Waiting = True
            Do While Host.Clock.ElapsedMilliseconds < done
                Host.RunOnce()
            Loop
            Waiting = False
        End Sub

        Friend Sub RaiseTick()
            NextTick = Host.Clock.ElapsedMilliseconds + Interval
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Friend Sub Press(key As Keys)
            If Bindings.ContainsKey(key) Then Bindings(key)()
            RaiseEvent KeyDown(Me, New KeyEventArgs(key))
        End Sub

        Friend Sub Draw(e As GraphicsEventArgs)
            RaiseEvent PerFrameDrawing(Me, e)
        End Sub
    End Class

    Public Class Timer
        Friend Shared ReadOnly All As New List(Of Timer)
        Public Property Interval As Integer
        Public Event Tick As EventHandler
        Private Due As Long = -1

        Public Sub New()
            All.Add(Me)
        End Sub

        Public Sub Start()
            Due = Host.Clock.ElapsedMilliseconds + Interval
        End Sub

        Public Sub [Stop]()
            Due = -1
        End Sub

        Friend Sub RunIfDue()
            If Due >= 0 AndAlso Host.Clock.ElapsedMilliseconds >= Due Then
                Due = Host.Clock.ElapsedMilliseconds + Interval
                RaiseEvent Tick(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    Public Class KeyEventArgs
        Inherits EventArgs
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    Public Class GraphicsEventArgs
        Inherits EventArgs
        Public ReadOnly Property Graphics As Graphics

        Public Sub New(graphics As Graphics)
            Me.Graphics = graphics
        End Sub
    End Class

    Public Enum FontScaling
        ScreenUnits
    End Enum

    ''' <summary>
    ''' Draws nothing: it records each sprite as its row (Y and tint) and texture name.
    ''' </summary>
    Public Class Graphics
        Public Property Scaling As FontScaling
        Friend ReadOnly Sprites As New List(Of KeyValuePair(Of String, String))

        Public Sub DrawSprite(texture As Texture, rectangle As RectangleF, tint As Color)
            Sprites.Add(New KeyValuePair(Of String, String)(rectangle.Y & " " & tint.Name, IO.Path.GetFileNameWithoutExtension(texture.Name)))
        End Sub
    End Class

    Public Class Texture
        Friend ReadOnly Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class ScriptResources
        Private ReadOnly Assembly As Assembly

        Friend Sub New(assembly As Assembly)
            Me.Assembly = assembly
        End Sub

        ''' <summary>
        ''' The PNG embedded in the script's assembly under this name. Nothing is drawn, so only its
        ''' presence is checked.
        ''' </summary>
        Public Function GetTexture(name As String) As Texture
            Using stream As IO.Stream = Assembly.GetManifestResourceStream(name)
                If stream Is Nothing Then Throw New IO.FileNotFoundException("No texture " & name & " in " & Assembly.GetName().Name, name)
                Return New Texture(name)
            End Using
        End Function
    End Class
End Namespace
