''' <summary>
''' Runs the game form MapTest without its window or loop. NewGame loads a map written by WriteMap
''' and performs the form's setup, Pass steps the loop one timer tick at a time, and StandOn places
''' the runner on a map cell. The tests then call the game's checks directly or let passes run, and
''' read its private fields by reflection through Number and Flag. The two score tests write stage
''' lists into the shared program settings first, and the game shows those lists in StageString and
''' StageDistString after 101 passes. Every test goes through OnUiThread, which disposes the games
''' it created.
''' </summary>
Public Class GameTests

    ''' <summary>
    ''' CDbl accepts whichever numeric type the field holds, so every number can be compared with a
    ''' Double literal such as 96.0.
    ''' </summary>
    Private Function Number(ByVal Game As MapTest, ByVal Name As String) As Double
        Return CDbl(GetField(Game, Name))
    End Function

    Private Function Flag(ByVal Game As MapTest, ByVal Name As String) As Boolean
        Return CBool(GetField(Game, Name))
    End Function

    <Fact>
    Public Sub TheReadyCountdownComesFirst_ThenTheRunnerRunsAndTheKeysSteer()
        OnUiThread(Sub()
                       Dim Game As MapTest = NewGame(WriteMap())
                       Pass(Game, 60)
                       ' After 60 passes the ready countdown is still on (True read as an Integer
                       ' is -1), and the runner has not left x 96, which is (8 − 5) × 32, the
                       ' start marker's column 8 in WriteMap's map.
                       Assert.Equal(-1, CInt(GetField(Game, "ReadyBoolean")))
                       Assert.Equal(96.0, Number(Game, "MainPosX"))
                       ' By pass 110 the run has started, and the runner has moved right.
                       Pass(Game, 50)
                       Assert.True(Flag(Game, "MStart"))
                       Assert.True(Number(Game, "MainPosX") > 96)

                       Dim Y As Double = Number(Game, "MainPosY")
                       ' W held for five passes moves the runner up, so Y falls; S held moves it
                       ' down.
                       Press(Game, Keys.W)
                       Pass(Game, 5)
                       Release(Game, Keys.W)
                       Assert.True(Number(Game, "MainPosY") < Y)
                       Y = Number(Game, "MainPosY")
                       Press(Game, Keys.S)
                       Pass(Game, 15)
                       Assert.True(Number(Game, "MainPosY") > Y)
                       ' Space while S is held starts a boost and sets PlayerBoostAnimUpDown(1).
                       Press(Game, Keys.Space)
                       Pass(Game)
                       Assert.True(Number(Game, "MBooster") > 0)
                       Assert.True(CType(GetField(Game, "PlayerBoostAnimUpDown"), Boolean())(1))
                       Release(Game, Keys.S)

                       ' After one pass, D gives a top speed of 20 and A gives 7.
                       Press(Game, Keys.D)
                       Pass(Game)
                       Assert.Equal(20.0, Number(Game, "MMaxSpeed"))
                       Release(Game, Keys.D)
                       Press(Game, Keys.A)
                       Pass(Game)
                       Assert.Equal(7.0, Number(Game, "MMaxSpeed"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ABasicBlockAheadKills_ThenTheRunnerStartsAgainAtTheStartMarker()
        OnUiThread(Sub()
                       ' A block of code 1 at (16, 10) stands on the runner's row 10, ahead of the
                       ' start at column 8.
                       Dim Game As MapTest = NewGame(WriteMap(16, 10, 1))
                       For Tick As Integer = 1 To 200
                           Pass(Game)
                           If Flag(Game, "PlayerDie") Then Exit For
                       Next
                       Assert.True(Flag(Game, "PlayerDie"))
                       ' The death cell is X / 32, floored, plus 5, which gives column 15, the one
                       ' just before the block.
                       Assert.Equal(15.0, Math.Floor(Number(Game, "MainPosX") / 32) + 5)
                       For Tick As Integer = 1 To 200
                           Pass(Game)
                           If Not Flag(Game, "PlayerDie") Then Exit For
                       Next
                       ' Once PlayerDie clears, the runner is back near the start, left of x 128
                       ' (column 9), on row 10, where Y is (10 − 5) × 32 = 160.
                       Assert.False(Flag(Game, "PlayerDie"))
                       Assert.True(Number(Game, "MainPosX") < 4 * 32)
                       Assert.Equal(5 * 32.0, Number(Game, "MainPosY"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub SlowBoosterBlankAndQuakeBlocksActUnderTheRunner()
        OnUiThread(Sub()
                       Dim Game As MapTest = NewGame(WriteMap(20, 8, 3, 21, 8, 2, 22, 8, 10, 23, 8, 11))
                       Pass(Game)
                       ' Each block is tested by StandOn and one TrapsCheck: code 3 gives
                       ' MSlowSpeed 6, code 2 gives OSBooster 15, code 10 sets BlankBoolean, and
                       ' code 11 sets OSMShakeBoolean.
                       StandOn(Game, 20, 8)
                       Game.TrapsCheck()
                       Assert.Equal(6.0, Number(Game, "MSlowSpeed"))
                       StandOn(Game, 21, 8)
                       Game.TrapsCheck()
                       Assert.Equal(15.0, Number(Game, "OSBooster"))
                       StandOn(Game, 22, 8)
                       Game.TrapsCheck()
                       Assert.True(Flag(Game, "BlankBoolean"))
                       StandOn(Game, 23, 8)
                       Game.TrapsCheck()
                       Assert.True(Flag(Game, "OSMShakeBoolean"))
                       ' The empty cell (24, 8) turns all four effects off again.
                       StandOn(Game, 24, 8)
                       Game.TrapsCheck()
                       Assert.Equal(0.0, Number(Game, "MSlowSpeed"))
                       Assert.Equal(0.0, Number(Game, "OSBooster"))
                       Assert.False(Flag(Game, "BlankBoolean"))
                       Assert.False(Flag(Game, "OSMShakeBoolean"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TeleportsSendTheRunnerToTheirExits_UnlessTheCheatIsOn()
        OnUiThread(Sub()
                       ' The entry and exit pairs are 4 at (20, 8) to 5 at (40, 12), 6 to 7 at
                       ' (70, 13), and 8 to 9 at (90, 14).
                       Dim Game As MapTest = NewGame(WriteMap(20, 8, 4, 40, 12, 5, 50, 8, 6, 70, 13, 7, 80, 8, 8, 90, 14, 9))
                       Pass(Game)
                       ' Each row holds the cell stood on and the exit expected; the runner stands
                       ' one column before the first and third entries and on the second. For the
                       ' first, exit (40, 12) gives x (40 − 5) × 32 = 1120 and y 224.
                       For Each Pair In {({19, 8, 40, 12}), ({50, 8, 70, 13}), ({79, 8, 90, 14})}
                           StandOn(Game, Pair(0), Pair(1))
                           Game.TeleportCheck()
                           Assert.Equal((Pair(2) - 5) * 32.0, Number(Game, "MainPosX"))
                           Assert.Equal((Pair(3) - 5) * 32.0, Number(Game, "MainPosY"))
                       Next

                       ' The cheat is typed as C, 7, 0, C, with passes between. It must stay off
                       ' until the closing C, and then UBSpeed is 25.
                       Press(Game, Keys.C)
                       Pass(Game, 25)
                       Press(Game, Keys.D7)
                       Press(Game, Keys.D0)
                       Pass(Game)
                       Assert.False(Flag(Game, "CheatActiveBoolean"))
                       Press(Game, Keys.C)
                       Pass(Game)
                       Assert.True(Flag(Game, "CheatActiveBoolean"))
                       Assert.Equal(25.0, Number(Game, "UBSpeed"))
                       StandOn(Game, 19, 8)
                       Game.TeleportCheck()
                       ' With the cheat on, the runner stays at column 19 before the first entry,
                       ' at x (19 − 5) × 32 = 448.
                       Assert.Equal(14 * 32.0, Number(Game, "MainPosX"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub PowerUpBlocksGiveTheirPowers()
        OnUiThread(Sub()
                       ' The general powerup, code 12, sits beside the three fixed ones, codes 25,
                       ' 23 and 24, on row 8.
                       Dim Game As MapTest = NewGame(WriteMap(20, 8, 12, 30, 8, 25, 31, 8, 23, 32, 8, 24))
                       Pass(Game)
                       StandOn(Game, 20, 8)
                       Game.PowerUpCheck()
                       ' Taking code 12 sets PowerUpBoolean and empties the cell.
                       Assert.True(Flag(Game, "PowerUpBoolean"))
                       Assert.Equal(0.0, Cell(Game, 20, 8))
                       ' After 52 PowerUpRun calls and a GraphicsRun pass, one of the three powers
                       ' is on, and the test accepts any of them.
                       For Tick As Integer = 1 To 52
                           Game.PowerUpRun()
                       Next
                       Run(Game, "GraphicsRun")
                       Assert.True(Flag(Game, "UBBoolean") Or Flag(Game, "BDBoolean") Or Flag(Game, "LBBoolean"))

                       ' In a second game, the powers are given directly by PowerUpSpecific.
                       Dim Direct As MapTest = NewGame(WriteMap(30, 8, 25, 31, 8, 23, 32, 8, 24, 33, 8, 24))
                       Pass(Direct)
                       StandOn(Direct, 30, 8)
                       ' Code 25 sets UBBoolean with UBSpeed 15 and is taken off the map.
                       Direct.PowerUpSpecific()
                       Assert.True(Flag(Direct, "UBBoolean"))
                       Assert.Equal(15.0, Number(Direct, "UBSpeed"))
                       Assert.Equal(0.0, Cell(Direct, 30, 8))
                       ' Code 23 sets BDBoolean, and code 24 sets LBBoolean.
                       StandOn(Direct, 31, 8)
                       Direct.PowerUpSpecific()
                       Assert.True(Flag(Direct, "BDBoolean"))
                       StandOn(Direct, 32, 8)
                       Direct.PowerUpSpecific()
                       Assert.True(Flag(Direct, "LBBoolean"))
                       Run(Direct, "GraphicsRun")
                       ' After 100 PowerUpRun calls LB has worn off, and a second code 24 block
                       ' turns it on again after one run.
                       For Tick As Integer = 1 To 100
                           Direct.PowerUpRun()
                       Next
                       Assert.False(Flag(Direct, "LBBoolean"))
                       StandOn(Direct, 33, 8)
                       Direct.PowerUpSpecific()
                       Direct.PowerUpRun()
                       Assert.True(Flag(Direct, "LBBoolean"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub BeamsKillWhileTheyAreOn_AndNotWhileOff()
        OnUiThread(Sub()
                       ' The beam ends are 13 at (20, 6) above 14 at (20, 15), and 17 at (30, 8)
                       ' left of 18 at (40, 8).
                       Dim Game As MapTest = NewGame(WriteMap(20, 6, 13, 20, 15, 14, 30, 8, 17, 40, 8, 18))
                       ' Passes run until the vertical beam fills cell (20, 10) with code 15; the
                       ' horizontal beam is then expected as code 19 at (35, 8).
                       For Tick As Integer = 1 To 300
                           Pass(Game)
                           If Cell(Game, 20, 10) = 15 Then Exit For
                       Next
                       Assert.Equal(15.0, Cell(Game, 20, 10))
                       Assert.Equal(19.0, Cell(Game, 35, 8))
                       ' PlayerDie is cleared by hand, so only the check that follows can set it.
                       ' The runner stands one column left of each beam, and a GraphicsRun pass
                       ' comes before BugCheck.
                       SetField(Game, "PlayerDie", False)
                       StandOn(Game, 19, 10)
                       Run(Game, "GraphicsRun")
                       Game.BugCheck()
                       Assert.True(Flag(Game, "PlayerDie"))
                       SetField(Game, "PlayerDie", False)
                       StandOn(Game, 34, 8)
                       Run(Game, "GraphicsRun")
                       Game.BugCheck()
                       Assert.True(Flag(Game, "PlayerDie"))

                       ' Passes then run until the beam is off and cell (20, 10) is back to 0, and
                       ' the same place no longer kills.
                       For Tick As Integer = 1 To 300
                           Pass(Game)
                           If Cell(Game, 20, 10) = 0 Then Exit For
                       Next
                       SetField(Game, "PlayerDie", False)
                       StandOn(Game, 19, 10)
                       Run(Game, "GraphicsRun")
                       Game.BugCheck()
                       Assert.False(Flag(Game, "PlayerDie"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheFlagWins_TheNameJoinsTheStageLists_AndTheNextRunShowsThem()
        OnUiThread(Sub()
                       ' Settings.Default is shared by every test, so stage 3's lists are reset
                       ' here to one score, 0, with empty time and name lists.
                       Dim Settings As Overspeed.My.MySettings = Overspeed.My.MySettings.Default
                       Settings.Stage3 = "0"
                       Settings.Stage3DT = ""
                       Settings.StageN3 = ""
                       ' The Driver's timer writes Ann into the name box that the win opens.
                       Dim Driver As New Driver With {.Answer = "Ann"}
                       ' The flag, code 21, is at (20, 10), on the runner's row.
                       Dim Game As MapTest = NewGame(WriteMap(20, 10, 21))
                       Game.StagePubInt = 3
                       For Tick As Integer = 1 To 400
                           Pass(Game)
                           If Game.IsDisposed Then Exit For
                       Next
                       ' The game disposes itself after the win, and the designer form is shown.
                       Assert.True(Game.IsDisposed)
                       Assert.True(Overspeed.My.MyProject.Forms.MapDesign.Visible)

                       ' Reload reads back what was stored, through the brackets MySettings adds,
                       ' so the leading vbNewLine of the empty first name survives.
                       Settings.Reload()
                       Assert.Equal(vbNewLine & "Ann", Settings.StageN3)
                       ' Each list gains one line: the score after the 0, and a time entry made of
                       ' two parts separated by a space.
                       Dim Scores() As String = Settings.Stage3.Split({vbNewLine}, StringSplitOptions.None)
                       Assert.Equal("0", Scores(0))
                       Assert.True(CDbl(Scores(1)) > 0)
                       Assert.Equal(2, Settings.Stage3DT.Split({vbNewLine}, StringSplitOptions.None)(1).Split(" "c).Length)

                       Dim NextRun As MapTest = NewGame(WriteMap())
                       NextRun.StagePubInt = 3
                       ' A new game on stage 3 lists Ann first in StageString after 101 passes.
                       Pass(NextRun, 101)
                       Assert.StartsWith("Ann" & vbNewLine, CStr(GetField(NextRun, "StageString")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheTopPlayersAreListedByFallingScore()
        OnUiThread(Sub()
                       Dim Settings As Overspeed.My.MySettings = Overspeed.My.MySettings.Default
                       ' Each list has three entries, the first name and time empty: Low has score
                       ' 5, and High has 9.
                       Settings.Stage4 = "0" & vbNewLine & "5" & vbNewLine & "9"
                       Settings.Stage4DT = vbNewLine & "50 2" & vbNewLine & "90 3"
                       Settings.StageN4 = vbNewLine & "Low" & vbNewLine & "High"
                       Dim Game As MapTest = NewGame(WriteMap())
                       Game.StagePubInt = 4
                       Pass(Game, 101)
                       ' After 101 passes the names start High, then Low, ordered by falling
                       ' score, and the times follow in the same order.
                       Assert.StartsWith("High" & vbNewLine & "Low" & vbNewLine, CStr(GetField(Game, "StageString")))
                       Assert.StartsWith("90 3" & vbNewLine & "50 2" & vbNewLine, CStr(GetField(Game, "StageDistString")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AMapThatCannotBeReadShowsLoadFail()
        OnUiThread(Sub()
                       Dim Driver As New Driver
                       Dim Broken As String = Path.Combine(Path.GetTempPath(), "overspeed-broken.omp")
                       File.WriteAllText(Broken, "0,x,0," & vbNewLine)
                       ' Built directly rather than through NewGame, so only MapLoading runs; it
                       ' is added to Leftovers so it is disposed after the test.
                       Dim Game As New MapTest
                       Leftovers.Add(Game)
                       Game.MapLoading(Broken)
                       ' The Driver collected the text of the load's message, which must contain
                       ' "Load Fail".
                       Assert.Contains("Load Fail", Driver.Messages)
                   End Sub)
    End Sub
End Class
