' Turns the player's vehicle into a keypad-driven time machine with a three-row date display on
' screen. Key bindings switch the circuits on and off, refuel, and choose the travel mode. Numpad
' digits fill twelve buffers through SetValue, and Enter copies them into Mese, Giorno, Anno, Ora
' and Minuti and encodes them with GetTime into the 13-character DestData string. Every tick
' checks the speed; when the car is fuelled and fast enough, it sets the game clock to Ora and
' Minuti, moves the present into OldData and makes the destination date current. Each frame the
' destination, present (from CurData) and last-departed strings are decoded back into sprites, so
' all three must keep the MMDDYYYYhhmm plus A or P layout.
Imports GTA
Imports GTA.Native
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' The constructor binds keys and creates the timers, and the KeyDown, Tick and PerFrameDrawing
''' handlers below share all their state through the fields.
''' </summary>
Public Class TimeTravel
    Inherits Script


    ''' <summary>
    ''' Flips BlinkColon every 500 ms while the circuits are on, which makes the colon flash in all
    ''' three rows.
    ''' </summary>
    Private WithEvents TimBlink As GTA.Timer
    ''' <summary>
    ''' One-shot 600 ms timer: it is started after a date is confirmed, and its first tick restores
    ''' BlinkDest and stops it, so the destination row vanishes briefly.
    ''' </summary>
    Private WithEvents TimBlink2 As GTA.Timer

    ''' <summary>
    ''' Cleared for the length of the cutscene, so PerFrameDrawing draws nothing while the car is
    ''' hidden.
    ''' </summary>
    Dim Display As Boolean = True

    ''' <summary>
    ''' Set only by OnOff; it gates digit entry, drawing and the speed checks in the tick handler.
    ''' </summary>
    Dim CircuitsOn As Boolean = False
    Dim DestTime As DateTime
    ''' <summary>
    ''' One-based position of the next digit to be typed, from 1 to 12: 1-2 month, 3-4 day, 5-8
    ''' year, 9-10 hour, 11-12 minute. On Enter its value shows how many digits were typed, which
    ''' picks what gets committed.
    ''' </summary>
    Dim Numero As Integer = 1
    ''' <summary>
    ''' Hour (h1, h2) and minute (m1, m2) digit buffers, filled at positions 9 to 12; their defaults
    ''' match Ora and Minuti below.
    ''' </summary>
    Dim h1 As String = "0"
    Dim h2 As String = "6"
    Dim m1 As String = "0"
    Dim m2 As String = "0"
    ''' <summary>
    ''' Buffers for positions 1 to 4. A full or eight-digit entry reads them as month and day, but
    ''' when Enter follows four digits they are read as hour and minute.
    ''' </summary>
    Dim mm1 As String = "0"
    Dim mm2 As String = "0"
    ''' <summary>
    ''' Year digit buffers, filled at positions 5 to 8.
    ''' </summary>
    Dim a1 As String = "1"
    Dim a2 As String = "9"
    Dim a3 As String = "5"
    Dim a4 As String = "5"
    Dim g1 As String = "0"
    Dim g2 As String = "5"
    ''' <summary>
    ''' Confirmed destination fields, set only on Enter; the tick handler reads them when jumping,
    ''' so typed digits that were never confirmed have no effect.
    ''' </summary>
    Dim Mese As String = "11"
    Dim Giorno As String = "05"
    Dim Anno As String = "1955"
    Dim Ora As String = "06"
    Dim Minuti As String = "00"
    ''' <summary>
    ''' Encoded destination: month, day, four-digit year, 12-hour hour and minute, then A or P; the
    ''' drawing code indexes these 13 characters by position.
    ''' </summary>
    Dim DestData As String = "110519550600A"
    ''' <summary>
    ''' Last-departed row in the same layout, overwritten with the present just before each jump.
    ''' </summary>
    Dim OldData As String = "102619850120A"
    ''' <summary>
    ''' Date half of the present row; CurData takes the time half live from the game clock.
    ''' </summary>
    Dim CurMese As String = "10"
    Dim CurGiorno As String = "26"
    Dim CurAnno As String = "1985"

    ''' <summary>
    ''' Fuel flag: Refuel sets it, every jump clears it, and a jump needs it to be set.
    ''' </summary>
    Dim Full As Boolean = False
    ''' <summary>
    ''' Chooses between the cutscene branch and the immediate branch of the jump.
    ''' </summary>
    Dim InstantTravel As Boolean = False
    ''' <summary>
    ''' Edge flag for the sparks sound: the loop starts once on crossing 80 and is muted once on
    ''' dropping below 80 or leaving the car.
    ''' </summary>
    Dim FirstOver80 As Boolean = False

    ''' <summary>
    ''' Digit sprites indexed by numeric value; the constructor loads slots 0 to 9.
    ''' </summary>
    Public Num(10) As Texture
    ''' <summary>
    ''' Month-name sprites, picked by the two-digit month code at the start of each row.
    ''' </summary>
    Public Jan As Texture = Resources.GetTexture("jan.png")
    Public Feb As Texture = Resources.GetTexture("feb.png")
    Public Mar As Texture = Resources.GetTexture("mar.png")
    Public Apr As Texture = Resources.GetTexture("apr.png")
    Public May As Texture = Resources.GetTexture("may.png")
    Public Jun As Texture = Resources.GetTexture("jun.png")
    Public Jul As Texture = Resources.GetTexture("jul.png")
    Public Aug As Texture = Resources.GetTexture("aug.png")
    Public Sep As Texture = Resources.GetTexture("sep.png")
    Public Oct As Texture = Resources.GetTexture("oct.png")
    Public Nov As Texture = Resources.GetTexture("nov.png")
    Public Dec As Texture = Resources.GetTexture("dec.png")
    ''' <summary>
    ''' Going by where each is drawn: DuePunti is the blinking colon, Empty the empty-fuel marker,
    ''' and PuntoSu and PuntoGiu the A and P indicators.
    ''' </summary>
    Public DuePunti As Texture = Resources.GetTexture("dp.png")
    Public Empty As Texture = Resources.GetTexture("empty.png")
    Public PuntoSu As Texture = Resources.GetTexture("puntosu.png")
    Public PuntoGiu As Texture = Resources.GetTexture("puntogiu.png")
    Public PosX As Single
    Public PosY As Single
    Public Delta As Single
    Public W As Single
    Public I As Integer
    ''' <summary>
    ''' Flipped by TimBlink; while it is False the colon is skipped in every row.
    ''' </summary>
    Dim BlinkColon As Boolean = True
    ''' <summary>
    ''' False for the 600 ms after a full or date-only entry, which hides the destination row.
    ''' </summary>
    Dim BlinkDest As Boolean = True
    ''' <summary>
    ''' Set by the first digit typed; until then Enter only resets Numero.
    ''' </summary>
    Dim Change As Boolean = False

    ''' <summary>
    ''' Binds numpad plus to the circuits, minus to refuel and multiply to the mode switch, then
    ''' prepares the timers and digit textures.
    ''' </summary>
    Public Sub New()
        BindKey(Keys.Add, AddressOf OnOff)
        BindKey(Keys.Subtract, AddressOf Refuel)
        BindKey(Keys.Multiply, AddressOf InstCut)

        ' The timers are created but not started; OnOff starts TimBlink and the Enter handler
        ' starts TimBlink2.
        TimBlink = New GTA.Timer
        TimBlink.Interval = 500
        TimBlink2 = New GTA.Timer
        TimBlink2.Interval = 600
        ' A 1 ms tick interval, so the speed is polled as often as the host allows.
        Interval = 1

        ' Each array slot equals its digit, which the drawing code relies on when it turns a
        ' character of a row string into an index.
        Num(0) = Resources.GetTexture("0.png")
        Num(1) = Resources.GetTexture("1.png")
        Num(2) = Resources.GetTexture("2.png")
        Num(3) = Resources.GetTexture("3.png")
        Num(4) = Resources.GetTexture("4.png")
        Num(5) = Resources.GetTexture("5.png")
        Num(6) = Resources.GetTexture("6.png")
        Num(7) = Resources.GetTexture("7.png")
        Num(8) = Resources.GetTexture("8.png")
        Num(9) = Resources.GetTexture("9.png")

        ' Removes a leftover marker; during normal running the file exists only between the start
        ' and end of a cutscene jump.
        If System.IO.File.Exists("OnTimeTravel.txt") = True Then IO.File.Delete("OnTimeTravel.txt")
    End Sub

    ''' <summary>
    ''' Works only inside a vehicle. Turning on resets entry to the first month digit and starts the
    ''' colon blink; turning off stops the blink but keeps the digit buffers and the confirmed date.
    ''' </summary>
    Public Sub OnOff()
        If Player.Character.isInVehicle = True Then
            If CircuitsOn = True Then
                CircuitsOn = False
                TimBlink.Stop()
                My.Computer.Audio.Play(My.Resources.input_off, AudioPlayMode.Background)
                Game.DisplayText("Time circuits off")
            Else
                CircuitsOn = True
                Numero = 1
                TimBlink.Start()
                My.Computer.Audio.Play(My.Resources.input_on, AudioPlayMode.Background)
                Game.DisplayText("Time circuits on")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the car as fuelled only when it is empty and the player is in a vehicle; the next jump
    ''' uses up the fuel.
    ''' </summary>
    Public Sub Refuel()
        If Full = False And Player.Character.isInVehicle = True Then
            Full = True
            Game.DisplayText("Mr. Fusion recharged")
        End If
    End Sub

    ''' <summary>
    ''' In a vehicle with instant mode set, this selects cutscene mode; every other press, in or out
    ''' of a vehicle, selects instant mode.
    ''' </summary>
    Public Sub InstCut()
        If InstantTravel = True And Player.Character.isInVehicle = True Then
            InstantTravel = False
            Game.DisplayText("Cutscene mode selected")
        Else
            InstantTravel = True
            Game.DisplayText("Instant mode selected")
        End If
    End Sub

    ''' <summary>
    ''' Numpad digits play their key sound and go to SetValue; Enter commits according to how many
    ''' digits were typed. Keys are ignored unless the circuits are on and the player is in a
    ''' vehicle.
    ''' </summary>
    Private Sub TimeTravel_KeyDown(ByVal sender As Object, ByVal e As GTA.KeyEventArgs) Handles Me.KeyDown
        If CircuitsOn = True And Player.Character.isInVehicle = True Then
            If e.Key = Keys.NumPad0 Then
                My.Computer.Audio.Play(My.Resources._0, AudioPlayMode.Background)
                SetValue("0")
            ElseIf e.Key = Keys.NumPad1 Then
                My.Computer.Audio.Play(My.Resources._1, AudioPlayMode.Background)
                SetValue("1")
            ElseIf e.Key = Keys.NumPad2 Then
                My.Computer.Audio.Play(My.Resources._2, AudioPlayMode.Background)
                SetValue("2")
            ElseIf e.Key = Keys.NumPad3 Then
                My.Computer.Audio.Play(My.Resources._3, AudioPlayMode.Background)
                SetValue("3")
            ElseIf e.Key = Keys.NumPad4 Then
                My.Computer.Audio.Play(My.Resources._4, AudioPlayMode.Background)
                SetValue("4")
            ElseIf e.Key = Keys.NumPad5 Then
                My.Computer.Audio.Play(My.Resources._5, AudioPlayMode.Background)
                SetValue("5")
            ElseIf e.Key = Keys.NumPad6 Then
                My.Computer.Audio.Play(My.Resources._6, AudioPlayMode.Background)
                SetValue("6")
            ElseIf e.Key = Keys.NumPad7 Then
                My.Computer.Audio.Play(My.Resources._7, AudioPlayMode.Background)
                SetValue("7")
            ElseIf e.Key = Keys.NumPad8 Then
                My.Computer.Audio.Play(My.Resources._8, AudioPlayMode.Background)
                SetValue("8")
            ElseIf e.Key = Keys.NumPad9 Then
                My.Computer.Audio.Play(My.Resources._9, AudioPlayMode.Background)
                SetValue("9")
            ElseIf e.Key = Keys.Enter Then
                If Change = True Then
                    ' Numero after the last digit shows which entry was made: 5 means four digits,
                    ' 1 means twelve (the counter wrapped), 9 means eight. Any other count is
                    ' dropped by the reset below, though the buffers keep the digits.
                    If Numero = 5 Then
                        ' A four-digit entry sets only the time, reading the month and day buffers
                        ' as HHMM; the date stays as it was. Example: typing 2 1 4 5 then Enter
                        ' gives Ora 21 and Minuti 45, which GetTime encodes as 0945P.
                        Ora = mm1 & mm2
                        Minuti = g1 & g2

                        ' Only upper limits are applied: an hour of 99 becomes 23 and 75 minutes
                        ' become 59, which keeps the hour inside the cases GetTime handles.
                        If CInt(Ora) > 23 Then Ora = "23"
                        If CInt(Minuti) > 59 Then Minuti = "59"

                        DestData = Mese & Giorno & Anno & GetTime(Ora, Minuti)
                        Numero = 1

                        My.Computer.Audio.Play(My.Resources.input_enter, AudioPlayMode.Background)
                    ElseIf Numero = 1 Then
                        ' Twelve digits set all five fields from the buffers. Example: 1 0 2 1 1 9
                        ' 8 5 2 1 3 0 gives month 10, day 21, year 1985, 21:30, and DestData
                        ' 102119850930P.
                        Mese = mm1 & mm2
                        Giorno = g1 & g2
                        Anno = a1 & a2 & a3 & a4
                        Ora = h1 & h2
                        Minuti = m1 & m2

                        ' The caps apply independently of each other: the month is capped at 12
                        ' and the day at 31.
                        If CInt(Mese) > 12 Then Mese = "12"
                        If CInt(Giorno) > 31 Then Giorno = "31"
                        If CInt(Ora) > 23 Then Ora = "23"
                        If CInt(Minuti) > 59 Then Minuti = "59"

                        DestData = Mese & Giorno & Anno & GetTime(Ora, Minuti)
                        Numero = 1

                        ' Blanks the destination row until TimBlink2 fires 600 ms later, as a
                        ' confirmation.
                        BlinkDest = False
                        My.Computer.Audio.Play(My.Resources.input_enter, AudioPlayMode.Background)
                        TimBlink2.Start()
                    ElseIf Numero = 9 Then
                        ' Eight digits set the date only; Ora and Minuti keep their last confirmed
                        ' values, and GetTime re-encodes them into the new string.
                        Mese = mm1 & mm2
                        Giorno = g1 & g2
                        Anno = a1 & a2 & a3 & a4

                        If CInt(Mese) > 12 Then Mese = "12"
                        If CInt(Giorno) > 31 Then Giorno = "31"

                        DestData = Mese & Giorno & Anno & GetTime(Ora, Minuti)
                        Numero = 1

                        BlinkDest = False
                        My.Computer.Audio.Play(My.Resources.input_enter, AudioPlayMode.Background)
                        TimBlink2.Start()
                    End If
                End If
                ' Enter always sends entry back to the first month digit, even when nothing was
                ' committed.
                Numero = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores one digit in the buffer for the current position and advances; after position 12 it
    ''' wraps to 1, so a thirteenth digit overwrites the month tens.
    ''' </summary>
    Public Sub SetValue(ByVal num As String)
        ' Numero is an Integer, matched against string cases through VB's implicit conversion.
        Select Case Numero
            Case "1"
                mm1 = num
            Case "2"
                mm2 = num
            Case "3"
                g1 = num
            Case "4"
                g2 = num
            Case "5"
                a1 = num
            Case "6"
                a2 = num
            Case "7"
                a3 = num
            Case "8"
                a4 = num
            Case "9"
                h1 = num
            Case "10"
                h2 = num
            Case "11"
                m1 = num
            Case "12"
                m2 = num
        End Select

        Numero = Numero + 1
        Change = True

        If Numero = 13 Then Numero = 1
    End Sub

    ''' <summary>
    ''' Turns a two-digit 24-hour hour and a minute string into a four-digit 12-hour form plus A or
    ''' P. Hour 00 stays 00 rather than 12, and hour 12 gets P.
    ''' </summary>
    Public Function GetTime(ByVal h As String, ByVal m As String) As String
        Select Case h
            Case "00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11"
                Return h & m & "A"
            Case "12"
                Return h & m & "P"
            ' Subtraction binds tighter than &, so 15 gives "0" & 3, that is 03. Example: 15 and
            ' 45 give 0345P. Hours 22 and 23 below need no leading zero.
            Case "13", "14", "15", "16", "17", "18", "19", "20", "21"
                Return "0" & CInt(h) - 12 & m & "P"
            Case "22", "23"
                Return CInt(h) - 12 & m & "P"
            ' Ora always arrives as two digits from 00 to 23, because the Enter handler caps it;
            ' any other string returns empty.
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Draws three rows: destination in red, present in green, last departed in gold. Each row
    ''' decodes its 13-character string by position: a month sprite from characters 0-1, then day
    ''' 2-3, year 4-7, the A/P mark from 12, hour 8-9, a blinking colon, and minute 10-11.
    ''' </summary>
    Private Sub TimeTravel_PerFrameDrawing(ByVal sender As Object, ByVal e As GTA.GraphicsEventArgs) Handles Me.PerFrameDrawing
        If CircuitsOn = True And Player.Character.isInVehicle = True And Display = True Then
            ' Positions and sizes below are fractions of the screen.
            e.Graphics.Scaling = FontScaling.ScreenUnits

            ' Shows the empty-fuel marker above the rows while the car is not fuelled.
            If Full = False Then
                PosX = 0.717
                PosY = 0.27
                e.Graphics.DrawSprite(Empty, New RectangleF(PosX, PosY, 0.044, 0.022), Color.White)
            End If

            ''destination
            If BlinkDest = True Then
                ' Resets the row cursor; every row uses the same start X, step and width, so their
                ' glyphs line up in columns.
                PosX = 0.717
                PosY = 0.3
                Delta = 0.011
                W = 0.01
                I = 0

                ' A code outside 01 to 12 matches no case and leaves the month slot blank.
                Select Case DestData.Substring(I, 2)
                    Case "01"
                        e.Graphics.DrawSprite(Jan, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "02"
                        e.Graphics.DrawSprite(Feb, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "03"
                        e.Graphics.DrawSprite(Mar, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "04"
                        e.Graphics.DrawSprite(Apr, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "05"
                        e.Graphics.DrawSprite(May, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "06"
                        e.Graphics.DrawSprite(Jun, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "07"
                        e.Graphics.DrawSprite(Jul, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "08"
                        e.Graphics.DrawSprite(Aug, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "09"
                        e.Graphics.DrawSprite(Sep, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "10"
                        e.Graphics.DrawSprite(Oct, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "11"
                        e.Graphics.DrawSprite(Nov, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                    Case "12"
                        e.Graphics.DrawSprite(Dec, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Red)
                End Select

                ' The month sprite is 0.033 wide and is followed by a Delta gap; starting from
                ' 0.717, the day tens land at 0.761 and the units at 0.772.
                PosX = PosX + 0.033
                PosX = PosX + Delta

                I = I + 2
                ' The character becomes a one-character string, which VB converts to the array
                ' index, so "7" draws Num(7).
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta
                ' The extra step leaves a gap between day and year; the year digits land at 0.794
                ' through 0.827.
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                ' Half an extra step comes before the A/P mark, which sits at 0.8435.
                PosX = PosX + Delta + Delta / 2

                ' Jumps from the last year digit at index 7 to the A/P flag at index 12, which is
                ' drawn before the hour even though it is stored last.
                I = I + 5
                Select Case DestData(I).ToString
                    Case "A"
                        e.Graphics.DrawSprite(PuntoSu, New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                    Case "P"
                        e.Graphics.DrawSprite(PuntoGiu, New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                End Select
                PosX = PosX + Delta

                ' Goes back from 12 to 8 for the hour tens; the hour sits at 0.8545 and 0.8655,
                ' the colon at 0.8765, and the minutes at 0.8875 and 0.8985.
                I = I - 4
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                ' The colon slot is stepped past even when the colon is blinked off, so the
                ' minutes never shift.
                If BlinkColon = True Then e.Graphics.DrawSprite(DuePunti, New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
                PosX = PosX + Delta

                I = I + 1
                e.Graphics.DrawSprite(Num(DestData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Red)
            End If

            ''present
            PosX = 0.717
            ' Same layout one row lower; this row is always drawn, since BlinkDest affects only
            ' the destination row.
            PosY = 0.33
            Delta = 0.011
            W = 0.01
            I = 0

            ' CurData is rebuilt from the game clock at every access in this row, so the present
            ' time shown follows the world clock frame by frame.
            Select Case CurData.Substring(I, 2)
                Case "01"
                    e.Graphics.DrawSprite(Jan, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "02"
                    e.Graphics.DrawSprite(Feb, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "03"
                    e.Graphics.DrawSprite(Mar, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "04"
                    e.Graphics.DrawSprite(Apr, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "05"
                    e.Graphics.DrawSprite(May, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "06"
                    e.Graphics.DrawSprite(Jun, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "07"
                    e.Graphics.DrawSprite(Jul, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "08"
                    e.Graphics.DrawSprite(Aug, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "09"
                    e.Graphics.DrawSprite(Sep, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "10"
                    e.Graphics.DrawSprite(Oct, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "11"
                    e.Graphics.DrawSprite(Nov, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
                Case "12"
                    e.Graphics.DrawSprite(Dec, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Green)
            End Select

            PosX = PosX + 0.033
            PosX = PosX + Delta

            I = I + 2
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta + Delta / 2

            I = I + 5
            Select Case CurData()(I).ToString
                Case "A"
                    e.Graphics.DrawSprite(PuntoSu, New RectangleF(PosX, PosY, W, 0.022), Color.Green)
                Case "P"
                    e.Graphics.DrawSprite(PuntoGiu, New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            End Select
            PosX = PosX + Delta

            I = I - 4
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            If BlinkColon = True Then e.Graphics.DrawSprite(DuePunti, New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(CurData()(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Green)

            ''last departed
            PosX = 0.717
            ' The third row shows OldData, the present as it was captured just before the last
            ' jump.
            PosY = 0.36
            Delta = 0.011
            W = 0.01
            I = 0

            Select Case OldData.Substring(I, 2)
                Case "01"
                    e.Graphics.DrawSprite(Jan, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "02"
                    e.Graphics.DrawSprite(Feb, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "03"
                    e.Graphics.DrawSprite(Mar, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "04"
                    e.Graphics.DrawSprite(Apr, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "05"
                    e.Graphics.DrawSprite(May, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "06"
                    e.Graphics.DrawSprite(Jun, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "07"
                    e.Graphics.DrawSprite(Jul, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "08"
                    e.Graphics.DrawSprite(Aug, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "09"
                    e.Graphics.DrawSprite(Sep, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "10"
                    e.Graphics.DrawSprite(Oct, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "11"
                    e.Graphics.DrawSprite(Nov, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
                Case "12"
                    e.Graphics.DrawSprite(Dec, New RectangleF(PosX, PosY, 0.033, 0.022), Color.Gold)
            End Select

            PosX = PosX + 0.033
            PosX = PosX + Delta

            I = I + 2
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta + Delta / 2

            I = I + 5
            Select Case OldData(I).ToString
                Case "A"
                    e.Graphics.DrawSprite(PuntoSu, New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
                Case "P"
                    e.Graphics.DrawSprite(PuntoGiu, New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            End Select
            PosX = PosX + Delta

            I = I - 4
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            If BlinkColon = True Then e.Graphics.DrawSprite(DuePunti, New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
            PosX = PosX + Delta

            I = I + 1
            e.Graphics.DrawSprite(Num(OldData(I).ToString), New RectangleF(PosX, PosY, W, 0.022), Color.Gold)
        End If
    End Sub

    ''' <summary>
    ''' While the circuits are on in a vehicle, handles the sparks sound at 80 and the jump at 88;
    ''' both thresholds apply to the vehicle speed scaled by 2.7 and rounded with CInt.
    ''' </summary>
    Private Sub TimeTravel_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Tick
        If Player.Character.isInVehicle = True And CircuitsOn = True Then
            ' Example: a speed of 30 scales to 81 and starts the looped sparks once; FirstOver80
            ' stops the loop from restarting every tick.
            If CInt(Player.Character.CurrentVehicle.Speed * 2.7) >= 80 And FirstOver80 = False Then
                FirstOver80 = True
                My.Computer.Audio.Play(My.Resources.sparks, AudioPlayMode.BackgroundLoop)
            End If

            ' Playing the mute sound replaces the sparks loop, since My.Computer.Audio plays one
            ' sound at a time.
            If CInt(Player.Character.CurrentVehicle.Speed * 2.7) < 80 And FirstOver80 = True Then
                FirstOver80 = False
                My.Computer.Audio.Play(My.Resources.mute, AudioPlayMode.Background)
            End If

            ' Example: a speed of 32.6 scales to 88.02, which CInt rounds to 88, so a fuelled car
            ' jumps. Without fuel the car can pass 88 with only the sparks.
            If CInt(Player.Character.CurrentVehicle.Speed * 2.7) >= 88 And Full = True Then

                If InstantTravel = False Then
                    ' The marker file is present for the length of the cutscene and is deleted
                    ' after re-entry.
                    Dim file As FileStream = System.IO.File.Create("OnTimeTravel.txt")
                    file.Close()

                    Numero = 1
                    My.Computer.Audio.Play(My.Resources.time_travel_cutscene, AudioPlayMode.Background)
                    World.AddExplosion(Player.Character.CurrentVehicle.Position, ExplosionType.Default, 0, False, False, 0)

                    Dim I As Single = 2.7

                    ' Runs from 2.7 in steps of 0.5 until past 20: 35 passes with fires at 2.7
                    ' through 19.7, two per pass at X of plus and minus 0.7.
                    Do
                        World.StartFire(Player.Character.CurrentVehicle.GetOffsetPosition(New Vector3(-0.7, I, -0.6)))
                        World.StartFire(Player.Character.CurrentVehicle.GetOffsetPosition(New Vector3(0.7, I, -0.6)))
                        I = I + 0.5
                    Loop Until I > 20

                    ' Hides the display while the car and player are invisible.
                    Display = False

                    ' OldData must be taken before CurMese, CurGiorno and CurAnno change, because
                    ' CurData reads them; in the other order the destination would be recorded as
                    ' last departed.
                    OldData = CurData()
                    CurMese = Mese
                    CurGiorno = Giorno
                    CurAnno = Anno

                    ' The speed is saved so the car moves on at the same speed after re-entry.
                    Dim PrecSpeed As Single = Player.Character.CurrentVehicle.Speed
                    Player.Character.CurrentVehicle.CanBeDamaged = False
                    Player.Character.FreezePosition = True
                    Player.Character.CanBeDraggedOutOfVehicle = False
                    Player.Character.Visible = False
                    Player.Character.CurrentVehicle.EngineRunning = False
                    Player.Character.CurrentVehicle.FreezePosition = True
                    Player.Character.CurrentVehicle.Visible = False

                    ' Wait holds this handler for five seconds while the car is hidden, frozen and
                    ' cannot be damaged.
                    Wait(5000)

                    ' Only the time of day goes to the game; the date exists only in the display
                    ' fields.
                    Native.Function.Call("SET_TIME_OF_DAY", CInt(Ora), CInt(Minuti))
                    Native.Function.Call("CLEAR_AREA", Player.Character.CurrentVehicle.Position.X, Player.Character.CurrentVehicle.Position.Y, Player.Character.CurrentVehicle.Position.Z, 100.0F, 1)
                    Native.Function.Call("RELEASE_WEATHER")
                    Native.Function.Call("FORCE_WEATHER", 1)
                    Player.WantedLevel = 0
                    ' Clearing the fuel here is what stops the restored speed, still 88 or more,
                    ' from causing a second jump at once.
                    Full = False

                    My.Computer.Audio.Play(My.Resources.reentry, AudioPlayMode.Background)

                    World.AddExplosion(Player.Character.CurrentVehicle.Position, ExplosionType.Default, 0, False, False, 0)
                    Wait(500)
                    World.AddExplosion(Player.Character.CurrentVehicle.Position, ExplosionType.Default, 0, False, False, 0)
                    Wait(500)
                    World.AddExplosion(Player.Character.CurrentVehicle.Position, ExplosionType.Default, 0, False, False, 0)
                    ' The marker is removed after the re-entry explosions and before control
                    ' returns to the player.
                    System.IO.File.Delete("OnTimeTravel.txt")

                    Player.Character.CurrentVehicle.CanBeDamaged = True
                    Player.Character.FreezePosition = False
                    Player.Character.CanBeDraggedOutOfVehicle = True
                    Player.Character.Visible = True
                    Player.Character.CurrentVehicle.EngineRunning = True
                    Player.Character.CurrentVehicle.FreezePosition = False
                    Player.Character.CurrentVehicle.Visible = True
                    ' Restores the saved speed once the vehicle is unfrozen.
                    Player.Character.CurrentVehicle.Speed = PrecSpeed

                    Display = True
                    Wait(2300)
                    ' Reset after the pause, so the next tick restarts the sparks if the car is
                    ' still at 80 or more.
                    FirstOver80 = False
                Else
                    ' Instant mode makes the same state changes as the cutscene, in the same
                    ' order, without hiding, freezing or waiting.
                    Numero = 1
                    My.Computer.Audio.Play(My.Resources.time_travel, AudioPlayMode.Background)
                    World.AddExplosion(Player.Character.CurrentVehicle.Position, ExplosionType.Default, 0, False, False, 0)
                    OldData = CurData()
                    CurMese = Mese
                    CurGiorno = Giorno
                    CurAnno = Anno

                    Native.Function.Call("SET_TIME_OF_DAY", CInt(Ora), CInt(Minuti))
                    Native.Function.Call("CLEAR_AREA", Player.Character.CurrentVehicle.Position.X, Player.Character.CurrentVehicle.Position.Y, Player.Character.CurrentVehicle.Position.Z, 100.0F, 1)
                    Native.Function.Call("RELEASE_WEATHER")
                    Native.Function.Call("FORCE_WEATHER", 1)
                    Player.WantedLevel = 0
                    Full = False
                End If
            End If
        ElseIf Player.Character.isInVehicle = False And FirstOver80 = True Then
            ' Leaving the car while the sparks loop plays silences it, as falling below 80 does.
            FirstOver80 = False
            My.Computer.Audio.Play(My.Resources.mute, AudioPlayMode.Background)
        End If
    End Sub

    ''' <summary>
    ''' Builds the present-row string from CurMese, CurGiorno, CurAnno and the game clock, in the
    ''' same 12-hour format as GetTime. Example: 14:05 with the default date gives 102619850205P,
    ''' and midnight ends in 0000A.
    ''' </summary>
    Public Function CurData() As String
        Dim data As String = ""
        Dim time As String

        ' Minutes below 10 get a leading zero, so the string keeps its fixed length that the
        ' drawing indexes rely on.
        Select Case CStr(World.CurrentDayTime.Minutes)
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                time = "0" & CStr(World.CurrentDayTime.Minutes)
            Case Else
                time = CStr(World.CurrentDayTime.Minutes)
        End Select

        Select Case CStr(World.CurrentDayTime.Hours)
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                time = "0" & CStr(World.CurrentDayTime.Hours) & time & "A"
            Case "10", "11"
                time = CStr(World.CurrentDayTime.Hours) & time & "A"
            Case "12"
                time = CStr(World.CurrentDayTime.Hours) & time & "P"
            ' Hours 22 and 23 become 10 and 11; the Else case covers 13 to 21, padding the single
            ' digit left after subtracting 12.
            Case "22", "23"
                time = CStr(World.CurrentDayTime.Hours - 12) & time & "P"
            Case Else
                time = "0" & CStr(World.CurrentDayTime.Hours - 12) & time & "P"
        End Select

        data = CurMese & CurGiorno & CurAnno & time

        Return data
    End Function

    ''' <summary>
    ''' Alternates the colon every 500 ms; when OnOff stops the timer, the colon keeps whichever
    ''' state it last had.
    ''' </summary>
    Private Sub TimBlink_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimBlink.Tick
        If BlinkColon = True Then
            BlinkColon = False
        Else
            BlinkColon = True
        End If
    End Sub

    ''' <summary>
    ''' Ends the 600 ms blank of the destination row; stopping here makes the timer fire once per
    ''' confirmation.
    ''' </summary>
    Private Sub TimBlink2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimBlink2.Tick
        BlinkDest = True
        TimBlink2.Stop()
    End Sub
End Class
