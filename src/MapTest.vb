''' <summary>
''' Runs one side-scrolling stage on a Windows form. A comma-separated map of block codes is read
''' into OSM, the player moves right on their own while W and S steer up and down, and touching
''' certain codes kills, slows, speeds up, shakes, teleports or grants a timed power-up. Two drivers
''' share every field: OS_GraphicRun loops with DoEvents, drawing a frame and rerunning the
''' collision checks on each pass, while the Functions timer's Tick advances speed, position,
''' power-ups, animation counters, the ready countdown and the win. Layer 0 of OSM is the live map
''' that traps and power-ups rewrite, layer 1 is the per-frame copy the checks read, and layer 2
''' keeps the start marker. On a win the score, distance and a typed name are appended to the
''' stage's lists in My.Settings, and the ready countdown of a later run ranks those lists into the
''' top players drawn on screen.
''' </summary>
Public Class MapTest
    Dim OSGraphic As Graphics
    Dim OSBitmap As Bitmap
    Dim OSBuffer As Graphics
    Dim OSRun As Boolean
    Dim MapSaveIntX As Integer = 1500
    Dim MapSaveIntY As Integer = 30
    ''' <summary>
    ''' Indexed (column, row, layer) from 0 to 1500, 0 to 30 and 0 to 10. Layer 0 holds the map as
    ''' loaded and as beams and power-ups rewrite it, layer 1 is copied from layer 0 at the start of
    ''' each GraphicsRun, and layer 2 receives the start marker. The player's cell is column
    ''' Floor(MainPosX / 32) + 5 and row MainPosY / 32 + 5. The row is a Double used as an index, so
    ''' it is rounded, with halves going to the even row.
    ''' </summary>
    Dim OSM(MapSaveIntX, MapSaveIntY, 10) As Double 'Blocks MAP X and "Y" SIze

    ''' <summary>
    ''' OSMX is the map column drawn at the left edge, and can hold a fraction after BugCheck
    ''' records a death. OSMY is the first map row drawn, so screen row j shows map row j + 5.
    ''' </summary>
    Dim OSMX As Double = 5
    Dim OSMY As Double = 5
    Dim OSMDestinRec As Rectangle = New Rectangle
    Dim OSMSourceRec As Rectangle = New Rectangle
    Dim OSTiles As Bitmap 'BitMap for each tiles




    Dim OSChar As Bitmap 'Bitmap for character

    Dim OSCharSource As Rectangle = New Rectangle
    Dim OSAnimationSwitch As Integer = 4 'Increase animation speed. Higher the number, the slower it becomes.
    ''' <summary>
    ''' Tile size in pixels for the map, the sprite sheets and every cell lookup. A value of
    ''' MainPosX / OSTileSize is a position counted in tiles.
    ''' </summary>
    Dim OSTileSize As Double = 32

    'Map Data
    Dim TotalTicks As Integer 'Total Ticks 1 sec = 10ms [ Ultra fast ]
    Dim TotalSec As Integer 'Total Seconds 
    Dim MaxTicks As Integer 'Max Ticks
    ''' <summary>
    ''' Pixel offset of the view inside its first column. The Tick subtracts the speed from it, and
    ''' BugCheck moves OSMX on by one column and adds 32 back each time it reaches -32. For example,
    ''' -40 becomes -8, with OSMX one higher.
    ''' </summary>
    Dim MPosX As Integer = 0 'pos for anti Character bug
    ''' <summary>
    ''' Set to 6 while the player stands on code 3. The Tick subtracts it from MMaxInt, so holding
    ''' right (20) on that block caps the speed at 14.
    ''' </summary>
    Dim MSlowSpeed As Double = 0 'Slow Speed [ By INT ]
    Dim MMaxSpeed As Double = 0
    Dim MMaxInt As Integer = 0
    Dim MPosAntiBug As Integer = 0
    Dim MPosY As Integer = 0
    Dim MPosXDie As Integer = 0
    'Main Character Movement Data
    Dim MAntiNeutral(3) As Boolean ' Anti Neutral Push back [ Gravity Lol ]
    ''' <summary>
    ''' Pixel position of the player from the map's left and top edges. Fields are initialized in
    ''' the order they are declared, so this gives 5 * 32 = 160 and (5 + 1) * 32 = 192 until
    ''' OS_Settings moves the player to the start marker.
    ''' </summary>
    Dim MainPosX As Decimal = OSMX * OSTileSize
    Dim MainPosY As Decimal = (OSMY + 1) * OSTileSize
    ''' <summary>
    ''' MainMS is the horizontal speed added per tick. MainYMS is the vertical speed per tick,
    ''' positive downwards, with MainYAccel as its step.
    ''' </summary>
    Dim MainMS As Double
    Dim MainAccel As Double = 0.5
    Dim MainYMS As Double
    Dim MainYAccel As Double = 0.25
    ''' <summary>
    ''' MDir(2) is True while S is held (down) and MDir(3) while W is held (up). KeyDown keeps the
    ''' two apart.
    ''' </summary>
    Dim MDir(4) As Boolean
    Dim MDirB(4) As Boolean
    Dim MJumpMS As Double
    ''' <summary>
    ''' Space sets MBoosterAT. The next Tick turns it into MBooster, which adds to vertical
    ''' acceleration for one tick only.
    ''' </summary>
    Dim MBoosterAT As Boolean = False
    Dim MBooster As Double = 0
    Dim MBoosterFriction As Double = 0
    ''' <summary>
    ''' Horizontal movement runs only while this is True. It is False during the ready countdown,
    ''' after a death until the respawn, and after the finish.
    ''' </summary>
    Dim MStart As Boolean = False
    Dim MainBackup(5) As Double

    'Animation
    Dim OSAnimationInterval As Integer
    Dim PlayerStats(10) As Integer
    Dim PlayerLives As Integer = 3
    Dim PlayerDie As Boolean = False
    Dim PlayerGuaranteeDed As Boolean = False
    Dim PlayerAnim As Integer = 1
    Dim PlayerAnimCount As Integer
    Dim PlayerSphereAnim As Integer
    Dim PlayerSphereCountAnim As Integer
    Dim PlayerSphereYInt As Integer
    Dim PlayerAnimMax As Integer = 6
    Dim PlayerAnimYInt As Integer = 1
    Dim PlayerSizeY As Integer = OSTileSize
    Dim PlayerMaxSizeY As Integer = 0
    Dim PlayerMaxSizeX As Integer = 0
    Dim PlayerSizeYDebug As Integer = 0
    Dim PlayerAnimXInt As Integer
    Dim PlayerSlideDieSpd As Integer = 20
    Dim PlayerBoostAnim As Integer
    Dim PlayerBoostAnimCount As Integer
    ''' <summary>
    ''' Index 0 is the upward boost animation and index 1 the downward one. Space chooses between
    ''' them from the held direction, and AnimationRun clears both when the animation ends.
    ''' </summary>
    Dim PlayerBoostAnimUpDown(2) As Boolean
    Dim PlayerBoostAnimIntY As Integer
    Dim PlayerBoostLocY As Integer
    'Trap/Blocks Data
    Dim BlankBoolean As Boolean = False
    Dim OSMTrap(MapSaveIntX, MapSaveIntY, 0) As Integer 'Traps data
    Dim OSMTrapTimer As Integer
    Dim OSMTrapFinalInt As Integer
    Dim OSMAnimTrapFinalInt As Integer
    Dim OSMAnimationTrap As Integer
    ''' <summary>
    ''' A beam trap is on during the first 20 ticks of each 100-tick cycle of OSMTrapTimer.
    ''' </summary>
    Dim OSMTrapAppeartime As Integer = 20 'Trap Interval Max
    Dim OSMTrapUpAnim As Integer
    Dim OSMTrapDownAnim As Integer
    Dim OSMTrapLeftAnim As Integer
    Dim OSMTrapRightAnim As Integer
    Dim OSMTrapColorInt As Integer = 0

    'Trap Backup INT
    Dim OSMTrapBackUp(MapSaveIntX, MapSaveIntY, 0) As Integer
    Dim OSMTrapBackUpY(MapSaveIntX, MapSaveIntY, 0) As Integer
    ''' <summary>
    ''' Count how many cells the vertical (0) and horizontal (1) beam passes have backed up. Beams
    ''' start to switch only after a counter passes 500.
    ''' </summary>
    Dim OSMTrapBackUpInt() As Integer = {0, 0}

    ''' <summary>
    ''' While the player stands on code 11, the map is drawn shifted by OSMShakeIntX and
    ''' OSMShakeIntY pixels, with fresh random values on every pass.
    ''' </summary>
    Dim OSMShakeBoolean As Boolean
    Dim OSMShakeIntX As Integer
    Dim OSMShakeIntY As Integer
    Dim OSMShakeRandomIntX As Integer
    Dim OSMShakeRandomIntY As Integer

    ''' <summary>
    ''' After OS_LoadStuff, OSTrapIntY holds the codes BugCheck kills on and OSTrapInt holds the
    ''' codes MCancelMove blocks on.
    ''' </summary>
    Dim OSTrapIntY(10) As Integer


    Dim OSTrapInt(10) As Integer
    Dim OSTrapMaxInt As Integer

    Dim OSBoosterBlock As Integer
    Dim OSBoosterAnimBlock As Integer
    ''' <summary>
    ''' Set to 15 on code 2 and to 0 elsewhere. It is added to both the speed cap and the
    ''' acceleration in the Tick, and it feeds the speed-up effect test.
    ''' </summary>
    Dim OSBooster As Integer = 15
    Dim FlagInt As Integer
    Dim FlagAnimInt As Integer

    Dim BoundBlocks As Integer
    Dim BoundAnimCount As Integer
    Dim BasicBlocks As Integer
    Dim BasicAnimCount As Integer
    'Slow Block
    Dim SlowBlock As Integer
    Dim SlowAnimCount As Integer
    'PowerUP Block
    Dim PowerBlock As Integer
    Dim PowerAnimBlock As Integer

    Dim OSBlankTrap As Integer
    Dim OSBlankAnimTrap As Integer
    'Teleport
    Dim OSTeleportTrap As Integer
    Dim OSTeleportAnimTrap As Integer
    Dim OSTeleportReceiveTrap As Integer
    Dim OSTeleportReceiveAnimTrap As Integer
    Dim OSShakeTrap As Integer
    Dim OSShakeAnimtrap As Integer

    'Power UP
    Dim PowerUpBoolean As Boolean = False

    Dim PowerUpCountInt As Integer
    Dim PowerUpHiddenInt As Integer
    Dim PowerUpRNGFinalInt As Integer
    Dim PowerUpAnimationWidth As Integer 'Initialize when start game
    Dim PowerUpIcons As Bitmap = New Bitmap(ImageSource.Tiles.Image)
    Dim PowerUpMainIcon As Bitmap
    Dim PowerUpDuration As Integer
    Dim PowerUpTrigger(4) As Boolean
    Dim PowerUpChosen As Boolean 'When power up choose done.
    Dim PowerUpSelected As Boolean = False 'When player {< or > }
    'Power Up 1

    Dim UBDuration As Integer
    Dim UBSpeed As Integer
    Dim UBBoolean As Boolean
    'Power UP 2

    Dim BDDuration As Integer
    Dim BDBoolean As Boolean = False
    Dim BDBitmap As Bitmap = New Bitmap(ImageSource.Tiles.Image)
    Dim BDDistance As Integer
    Dim BDLocX As Double
    Dim BDLocY As Double
    Dim BDSpecificBlocks(10) As Integer
    Dim BDMaxIntBlock As Integer
    Dim BDAnim As Integer
    Dim BDAnimRun As Integer
    'Power UP 3

    Dim LBBoolean As Boolean = False 'Laser Beam, its a laser unleash a beam of chaos and destruction. guess the name.
    Dim LBBitmap As Bitmap = New Bitmap(ImageSource.Tiles.Image)
    Dim LBDuration As Integer = 0
    Dim LBAnim As Integer
    Dim LBAnimRun As Integer
    Public NonStage As Boolean 'False = Stage and True = NonStage
    Public MainPlaySource As String
    ''' <summary>
    ''' Picks both the stage file number and the settings slot (1 to 20) that scores are read from
    ''' and saved to.
    ''' </summary>
    Public StagePubInt As Integer

    Dim StageDistString As String
    ''' <summary>
    ''' Written by SplitEntries: the number of separators found, minus one.
    ''' </summary>
    Dim LastSeparator As Integer = 0
    Dim StageString As String
    Dim StageInt As Integer = 1
    ''' <summary>
    ''' Per-stage lists at indexes 1 to 20 hold scores, "distance time" text and names. Each list is
    ''' a vbNewLine-joined string, and the nth entry of each list belongs to the same run.
    ''' </summary>
    Dim StageIntCheck(20) As String
    Dim StageIntData(20) As String
    Dim StageIntNameCheck(20) As String
    ''' <summary>
    ''' Counts ticks from load up to 71. The ready sound starts at 20 and the countdown at 30.
    ''' </summary>
    Dim StartTime As Integer
    Dim BoostSoundInt As Integer = 0
    ''' <summary>
    ''' Holds -1 (the Integer value VB gives True) from tick 30 until the countdown ends, and 0
    ''' otherwise.
    ''' </summary>
    Dim ReadyBoolean As Integer
    Dim ReadyInt As Integer
    Dim ReadyAnimInt As Integer
    Dim ReadyBitmap As Bitmap
    Dim SpeedUpEff As Integer
    Dim SpeedUpAnimEff As Integer
    Dim SpeedUpBitmap As Bitmap
    Dim OSTrapMaxIntY As Integer
    Dim OSDistanceBoolean As Boolean = False
    ''' <summary>
    ''' OSDistanceCount is the distance in tiles, OSDistanceTime counts ticks, and
    ''' OSDistanceFinalTime is that tick count divided by 26.5. The two RemoveStr fields limit how
    ''' many characters of each value are saved.
    ''' </summary>
    Dim OSDistanceCount As Double 'count100
    Dim OSDistanceTime As Double 'count10`0
    Dim OSDistanceFinalTime As Double '1000+
    Dim OSDistanceRemoveStr As Integer
    Dim OSDistanceFinalRemoveStr As Integer
    Dim OSTest As Double
    Dim OSTest2 As Double
    'Win
    Dim GameVictory As Boolean = False
    Dim GameWinXInt As Integer = 0
    Dim GameAnimInt As Integer = 0
    Dim GameFinalBonus As Double = 0
    Dim AnimateBoolean As Boolean = False
    'Sounds
    Dim SFXClear(100) As Integer ' For resetting soundeffect
    Dim SFXInt(100) As Integer ' Sound effect boolean
    'Cheat Codes System.
    Dim CheatBoolean(10) As Boolean
    Dim CheatInt(10) As Integer
    Dim CheatTimer As Integer
    Dim CheatActiveBoolean As Boolean = False
    ' Declare API 
    Private Declare Function mciSendString Lib "winmm.dll" Alias _
            "mciSendStringA" (ByVal lpstrCommand As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpstrReturnString As String, ByVal uReturnLength _
            As Integer, ByVal hwndCallback As IntPtr) As Integer

    ' Variables for sound 
    Dim filePath As String, retVal As Long
    Dim song_path As String

    Private Sub MapTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When NonStage is False, the map named by the map editor is loaded. Otherwise
        ' Stage\Stage<n>.omp next to the executable is loaded, for example Stage\Stage3.omp for
        ' StagePubInt 3, and the stage menu form is closed.
        If NonStage = False Then
            MapLoading(MapDesign.MapTestName)
        Else
            MapLoading(Application.StartupPath & "\Stage\Stage" & StagePubInt & ".omp")
            MainSelection.Close()
            MainSelection.Dispose()
        End If

        ' The map must already be in OSM here, because OS_Settings scans layer 0 for the start
        ' marker.
        OS_LoadStuff()
        OSRun = True 'Game Start  
        Me.Icon = My.Resources.test1
        ' Load runs before the form is first shown, and OS_GraphicRun does not return while OSRun
        ' is True. The form is therefore shown and focused here, or it would never appear.
        Me.Hide()
        Me.Show()
        Me.Focus()
        OS_Settings()

        ' Base speed cap, also restored by KeyUp. A/Left lowers it to 7 and D/Right raises it to
        ' 20.
        MMaxInt = 10
        StartTime = 0
        PowerUpMainIcon = New Bitmap(ImageSource.Tiles.Image)
        SoundLoads()
        ' The game runs inside this call until Escape or the win sets OSRun to False.
        OS_GraphicRun()
    End Sub
    Public Sub OS_LoadStuff()
        'Trap Intergers   
        OSTrapInt(0) = 1
        OSTrapInt(1) = 13
        OSTrapInt(2) = 14
        OSTrapInt(3) = 16
        OSTrapInt(4) = 17
        OSTrapInt(5) = 18
        OSTrapMaxInt = 5
        ' After the loop below, OSTrapIntY(0 to 7) is 1, 13, 14, 1, 17, 18, 15, 19: the codes
        ' BugCheck kills on. OSTrapInt(0 to 5) is 1, 13, 14, 16, 17, 18: the codes MCancelMove
        ' blocks on.
        OSTrapMaxIntY = 7

        'IntY for checking up or down traps.
        For Count = 0 To OSTrapMaxInt
            OSTrapIntY(Count) = OSTrapInt(Count)
            OSTrapIntY(3) = 1
            OSTrapIntY(6) = 15
            OSTrapIntY(7) = 19
        Next
        ' After the loop below, BDSpecificBlocks(0 to 8) is 1, 13, 14, 15, 17, 18, 19, 10, 11.
        ' These are the codes the orbit and the beam power-ups remove.
        BDMaxIntBlock = 8
        'Specific Blocks for explosion
        For Count = 0 To BDMaxIntBlock
            BDSpecificBlocks(Count) = OSTrapInt(Count)
            BDSpecificBlocks(3) = 15
            BDSpecificBlocks(6) = 19
            BDSpecificBlocks(7) = 10
            BDSpecificBlocks(8) = 11
        Next
        'STAGE CHECK AND LOADING DATA.
        StageIntCheck(1) = My.Settings.Stage1
        StageIntCheck(2) = My.Settings.Stage2
        StageIntCheck(3) = My.Settings.Stage3
        StageIntCheck(4) = My.Settings.Stage4
        StageIntCheck(5) = My.Settings.Stage5
        StageIntCheck(6) = My.Settings.Stage6
        StageIntCheck(7) = My.Settings.Stage7
        StageIntCheck(8) = My.Settings.Stage8
        StageIntCheck(9) = My.Settings.Stage9
        StageIntCheck(10) = My.Settings.Stage10
        StageIntCheck(11) = My.Settings.Stage11
        StageIntCheck(12) = My.Settings.Stage12
        StageIntCheck(13) = My.Settings.Stage13
        StageIntCheck(14) = My.Settings.Stage14
        StageIntCheck(15) = My.Settings.Stage15
        StageIntCheck(16) = My.Settings.Stage16
        StageIntCheck(17) = My.Settings.Stage17
        StageIntCheck(18) = My.Settings.Stage18
        StageIntCheck(19) = My.Settings.Stage19
        StageIntCheck(20) = My.Settings.Stage20
        StageIntData(1) = My.Settings.Stage1DT
        StageIntData(2) = My.Settings.Stage2DT
        StageIntData(3) = My.Settings.Stage3DT
        StageIntData(4) = My.Settings.Stage4DT
        StageIntData(5) = My.Settings.Stage5DT
        StageIntData(6) = My.Settings.Stage6DT
        StageIntData(7) = My.Settings.Stage7DT
        StageIntData(8) = My.Settings.Stage8DT
        StageIntData(9) = My.Settings.Stage9DT
        StageIntData(10) = My.Settings.Stage10DT
        StageIntData(11) = My.Settings.Stage11DT
        StageIntData(12) = My.Settings.Stage12DT
        StageIntData(13) = My.Settings.Stage13DT
        StageIntData(14) = My.Settings.Stage14DT
        StageIntData(15) = My.Settings.Stage15DT
        StageIntData(16) = My.Settings.Stage16DT
        StageIntData(17) = My.Settings.Stage17DT
        StageIntData(18) = My.Settings.Stage18DT
        StageIntData(19) = My.Settings.Stage19DT
        StageIntData(20) = My.Settings.Stage20DT
        StageIntNameCheck(1) = My.Settings.StageN1
        StageIntNameCheck(2) = My.Settings.StageN2
        StageIntNameCheck(3) = My.Settings.StageN3
        StageIntNameCheck(4) = My.Settings.StageN4
        StageIntNameCheck(5) = My.Settings.StageN5
        StageIntNameCheck(6) = My.Settings.StageN6
        StageIntNameCheck(7) = My.Settings.StageN7
        StageIntNameCheck(8) = My.Settings.StageN8
        StageIntNameCheck(9) = My.Settings.StageN9
        StageIntNameCheck(10) = My.Settings.StageN10
        StageIntNameCheck(11) = My.Settings.StageN11
        StageIntNameCheck(12) = My.Settings.StageN12
        StageIntNameCheck(13) = My.Settings.StageN13
        StageIntNameCheck(14) = My.Settings.StageN14
        StageIntNameCheck(15) = My.Settings.StageN15
        StageIntNameCheck(16) = My.Settings.StageN16
        StageIntNameCheck(17) = My.Settings.StageN17
        StageIntNameCheck(18) = My.Settings.StageN18
        StageIntNameCheck(19) = My.Settings.StageN19
        StageIntNameCheck(20) = My.Settings.StageN20

    End Sub
    Private Sub SoundLoads()
        'Sound Loads 
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Fire2.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias PlayerBoost", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Explode_Bod1.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias DieExplode", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_00284.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias Ready", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Fire6.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias RunBoost", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_00404.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias LaserShot", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_00537.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias PowerUpRandom", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\amb_electricarclarge_03.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias TrapLightningEff", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_00860.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias TeleportSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_00424.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias PowerUpSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_00446.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias BeepSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_00309.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias TeleportSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Magic Slowmo Enter 2.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias SlowMoStartSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Magic Slowmo to Nomo 2.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias SlowMoEndSFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\amb_electricarclarge_03.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias ElectricAmb3SFX", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\sfx_hit_face_lg04.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias BlockDes", Nothing, 0,
                               0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\Main.mp3")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias BGMMusic", Nothing, 0,
                               0)
        ' MCI volume runs from 0 to 1000. The music then loops from 0 to 221000 in the device's
        ' time format, which is milliseconds by default for mpegvideo devices.
        mciSendString("setaudio BGMMusic volume to " & 500, "", 0, 0)
        retVal = mciSendString("play BGMMusic from 0 to 221000 repeat", Nothing, 0,
                               0)
        'Char SFX
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_01395.wav")
        retVal = mciSendString("open """ & filePath &
                               """ type mpegvideo alias CharSFX", Nothing, 0,
                               0)
        ' The character sound loops quietly for as long as the form is open, until FormClosing
        ' closes all devices.
        mciSendString("setaudio CharSFX volume to " & 150, "", 0, 0)
        retVal = mciSendString("play CharSFX from 0 to 1900 repeat", Nothing, 0,
                               0)
    End Sub
    Public Sub AnimationRun()
        If PlayerDie = False Then

            PlayerSphereAnim += 1
            ' Uses PlayerAnimMax and PlayerAnim as left by the previous tick. Assigning a Double
            ' to an Integer rounds halves to even, so for the slow band (20, 2) 5 / 2 = 2.5 gives
            ' frame 2 and 19 / 2 = 9.5 gives frame 10.
            PlayerSphereCountAnim = (PlayerSphereAnim Mod PlayerAnimMax) / PlayerAnim  'Increase Speed of Character Animation or Decrease speed. Divided by 4 means slower.
            ' MMaxSpeed can only be 1, 4, 7, 10, 14 or 20 (MMaxInt 7, 10 or 20 minus 0 or 6). The
            ' values 1 and 4 use the slow band, 7 to 14 use frames 0 to 9 on row 0, and 20 uses
            ' frames 8 to 11 on row 1.
            If MMaxSpeed <= 6 Then
                PlayerAnimMax = 20
                PlayerAnim = 2
                PlayerSphereYInt = 0
            End If
            If MMaxSpeed >= 7 And MMaxSpeed <= 14 Then
                PlayerAnimMax = 10
                PlayerAnim = 1
                PlayerSphereYInt = 0
            End If
            If MMaxSpeed >= 15 Then
                PlayerAnimMax = 4
                PlayerAnim = 1
                PlayerSphereYInt = 1
                PlayerSphereCountAnim = PlayerSphereAnim Mod PlayerAnimMax + 8
            End If
            PlayerAnimCount = 1
            If PlayerBoostAnimUpDown(0) = True Then
                PlayerBoostAnimIntY = 3
                PlayerBoostLocY = -10
            End If
            If PlayerBoostAnimUpDown(1) = True Then
                PlayerBoostAnimIntY = 5
                PlayerBoostLocY = -54
            End If
            If PlayerBoostAnimUpDown(0) = True Or PlayerBoostAnimUpDown(1) = True Then
                PlayerBoostAnim += 1
                ' Runs about 10 ticks. At PlayerBoostAnim 9, 9 / 2 = 4.5 rounds to 4, and at 10
                ' the frame is 5, which ends the animation and clears both directions.
                PlayerBoostAnimCount = (PlayerBoostAnim Mod 12) / 2
                If PlayerBoostAnimCount = 5 Then
                    PlayerBoostAnim = 0
                    PlayerBoostAnimUpDown(0) = False
                    PlayerBoostAnimUpDown(1) = False
                End If
            End If
        Else

            ' Death branch: the sprite becomes 64 pixels square and is drawn 32 pixels higher.
            PlayerSizeY = 64
            PlayerMaxSizeX = 64
            PlayerMaxSizeY = 64
            PlayerSizeYDebug = 32
            OSAnimationInterval += 1
            ' The slide speed drops 18, 16, ..., 0, so the view moves on 90 pixels in total while
            ' MPosXDie keeps the sprite on the cell where the player died.
            If PlayerSlideDieSpd > 0 Then
                PlayerSlideDieSpd -= 2
                MPosX -= PlayerSlideDieSpd
                MPosXDie += PlayerSlideDieSpd
            End If
            ' From tick 101 the view and the player are reset on every tick. Then the player is
            ' placed so that the layer-2 start marker is the player's cell, the same placement as
            ' OS_Settings.
            If OSAnimationInterval > 100 Then
                MPosXDie = 0
                PlayerSizeYDebug = 0
                PlayerSizeY = OSTileSize
                PlayerMaxSizeX = 0
                PlayerMaxSizeY = 0
                OSMX = 5
                MainPosX = OSMX * OSTileSize
                MainPosY = 6 * OSTileSize
                MPosX = 0
                For XX = 0 To MapSaveIntX

                    For XY = 0 To MapSaveIntY
                        If OSM(XX, XY, 2) = 20 Then
                            OSMX = XX - 5
                            MainPosX = (XX - 5) * OSTileSize
                            MainPosY = (XY - 5) * OSTileSize
                        End If
                    Next
                Next
                ' At tick 151 running resumes. PlayerSlideDieSpd keeps the 0 it reached, so it is
                ' not slid again here.
                If OSAnimationInterval > 150 Then
                    MStart = True
                    PlayerAnimYInt = 1
                    PlayerAnimXInt = 0
                    PlayerDie = False
                    PlayerGuaranteeDed = True
                    OSAnimationInterval = 0
                End If
            Else

                PlayerAnimYInt = 3
                If PlayerAnimXInt < 10 Then
                    ' Frames 5 to 10 of row 3, from the interval mod 6. Once frame 10 is reached
                    ' the test above holds it there.
                    PlayerAnimXInt = (OSAnimationInterval Mod 6) + 5
                End If

            End If
        End If
        ' The threshold of 20 is met by holding right (20), by code 2 at base speed (10 + 15), or
        ' by a speed power-up. Frames (n mod 5) / 2 round to 0, 0, 1, 2, 2.
        If (MMaxSpeed + UBSpeed + OSBooster) >= 20 Then
            SpeedUpEff += 1
            SpeedUpAnimEff = (SpeedUpEff Mod 5) / 2
        End If

    End Sub
    Public Sub TrapsCheck()

        ' The checks below read layer 1, the copy taken at the last draw, at the player's cell.
        ' Code 3 slows, code 10 hides the map drawing, code 11 shakes and code 2 boosts.
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 3 Then
            MSlowSpeed = 6
        Else
            MSlowSpeed = 0
        End If
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 10 Then
            BlankBoolean = True
        Else
            BlankBoolean = False
        End If
        For countX = 0 To MapSaveIntX
            For countY = 0 To MapSaveIntY

                ' Vertical beam: for each 13, every 14 in the same column marks the end of a span.
                ' The cells strictly between them are switched. A 14 above the 13 gives an empty
                ' span.
                If OSM(countX, countY, 1) = 13 Then
                    For countY2 = 0 To MapSaveIntY
                        If OSM(countX, countY2, 1) = 14 Then
                            For BC4 = countY + 1 To countY2 - 1
                                ' The first 501 cell visits, counted across all spans and both
                                ' callers, copy layer 0 into the backup without switching
                                ' anything. For example, a single 10-cell span finishes this after
                                ' 51 passes.
                                If OSMTrapBackUpInt(0) <= 500 Then
                                    OSMTrapBackUpY(countX, BC4, 0) = OSM(countX, BC4, 0)
                                    OSMTrapBackUpInt(0) += 1
                                Else
                                    ' Outside the 20-tick window the saved value is put back, and
                                    ' a saved 15 or 19 becomes 0 so a beam never restores itself.
                                    ' Inside the window the cell becomes beam code 15.
                                    If OSMTrapFinalInt >= OSMTrapAppeartime Then
                                        OSM(countX, BC4, 0) = OSMTrapBackUpY(countX, BC4, 0)
                                        If OSM(countX, BC4, 0) = 19 Or OSM(countX, BC4, 0) = 15 Then
                                            OSM(countX, BC4, 0) = 0
                                        End If
                                    Else

                                        OSM(countX, BC4, 0) = 15
                                    End If

                                End If
                            Next
                        End If

                    Next

                End If
            Next
        Next
        ' Horizontal beams: a 17 and an 18 in the same row, and the cells strictly between them get
        ' 19 while active.
        For countX = 0 To MapSaveIntX
            For countY = 0 To MapSaveIntY
                If OSM(countX, countY, 1) = 17 Then
                    For countY2 = 0 To MapSaveIntX
                        If OSM(countY2, countY, 1) = 18 Then
                            For BC4 = countX + 1 To countY2 - 1
                                ' Horizontal spans use their own counter and backup array, under
                                ' the same 501-visit rule as the vertical ones.
                                If OSMTrapBackUpInt(1) <= 500 Then

                                    OSMTrapBackUp(BC4, countY, 0) = OSM(BC4, countY, 0)
                                    OSMTrapBackUpInt(1) += 1
                                Else
                                    ' Restores the saved cell outside the window and writes beam
                                    ' code 19 inside it. A saved 15 or 19 is cleared.
                                    If OSMTrapFinalInt >= OSMTrapAppeartime And OSMTrapBackUpInt(1) > 0 Then
                                        OSM(BC4, countY, 0) = OSMTrapBackUp(BC4, countY, 0)
                                        If OSM(BC4, countY, 0) = 19 Or OSM(BC4, countY, 0) = 15 Then
                                            OSM(BC4, countY, 0) = 0
                                        End If
                                    Else
                                        OSM(BC4, countY, 0) = 19
                                    End If

                                End If
                            Next
                        End If
                    Next

                End If
            Next
        Next
      
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 11 Then
            OSMShakeBoolean = True
        Else
            OSMShakeBoolean = False
        End If
        If OSMShakeBoolean = True Then
            ' Rnd() * 20 stored in an Integer rounds to 0 to 20, so each offset is between -5 and
            ' 15 pixels.
            OSMShakeRandomIntX = Rnd() * 20
            OSMShakeRandomIntY = Rnd() * 20
            OSMShakeIntX = OSMShakeRandomIntX - 5
            OSMShakeIntY = OSMShakeRandomIntY - 5
        Else
            OSMShakeIntX = 0
            OSMShakeIntY = 0
        End If

        'Booster Ground
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 2 Then
            ' The speed bonus exists only on the tick the player stands on code 2. Leaving the
            ' block drops it to 0 at once.
            OSBooster = 15
        Else

            OSBooster = 0
        End If

        'Flag 
        For countX = 0 To MapSaveIntX
            For countY = 0 To MapSaveIntY
                ' Each 21 writes finish code 22 into layer 0 in the column to its left, rows 6 to
                ' 15, on every call.
                If OSM(countX, countY, 1) = 21 Then
                    For countY2 = 0 To 9
                        OSM(countX - 1, countY2 + 6, 0) = 22
                    Next
                End If
            Next
        Next
        ' 22
        For count = 0 To 4

            ' Tests the player's cell and columns Floor(MainPosX / 32) + 0 to + 4 on the player's
            ' row. Each matching pass stops running, sets the win and pushes the player on by
            ' MMaxSpeed.
            If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 22 Or _
                  OSM(Math.Floor(MainPosX / OSTileSize) + count, MainPosY / OSTileSize + 5, 1) = 22 Then
                MStart = False
                GameVictory = True
                MainPosX += MMaxSpeed
            End If
        Next
    End Sub

    Public Sub BugCheck()
        ' Moves at most one column per call. The draw loop and the Tick both call this, so the
        ' view catches up quickly.
        If MPosX <= OSTileSize * -1 Then
            OSMX += 1
            MPosX += OSTileSize
        End If
        If UBBoolean = False And PlayerDie = False Then
            For CheckTrap = 0 To OSTrapMaxIntY
                ' Tests the cell to the right of the player against each of the 8 deadly codes. A
                ' match stops the run, plays the explosion and starts the death branch of
                ' AnimationRun.
                If OSM(Math.Floor(MainPosX / OSTileSize) + 6, MainPosY / OSTileSize + 5, 1) = OSTrapIntY(CheckTrap) Then
                    MDir(1) = False
                    MainMS = 0
                    MPosX = 0
                    ' Keeps the view where the player died. For example, MainPosX 330 gives OSMX
                    ' 330 / 32 = 10.3125.
                    OSMX = Int(MainPosX) / OSTileSize
                    retVal = mciSendString("seek DieExplode to start", Nothing, 0, 0)
                    retVal = mciSendString("play DieExplode", Nothing, 0, 0)
                    MStart = False
                    PlayerDie = True
                End If
            Next
        End If

        ' Keeps the player between rows 4 and 16. A row of 4 or less (MainPosY -32 or lower) snaps
        ' to MainPosY 64, and a row of 16 or more (MainPosY 352 or higher) snaps to 320.
        If MainPosY / OSTileSize + 5 <= 4 Then
            MainPosY = 2 * OSTileSize
        End If
        If MainPosY / OSTileSize + 5 >= 16 Then
            MainPosY = 10 * OSTileSize
        End If
    End Sub

    'Middle Movement Block

    Public Function MCancelMove(Direction As Integer) As Boolean
        ' Direction 2 tests the upper row the sprite spans, Ceiling(MainPosY / 32) + 4, and
        ' direction 3 the lower row, Ceiling(MainPosY / 32) + 5, in columns +5 and +6. For
        ' MainPosY 100 these are rows 8 and 9. A blocking code pushes the player 5 pixels away,
        ' stops vertical speed, clears the opposite key flag and returns True, and the Tick then
        ' skips that vertical step.
        If UBBoolean = False Then
            Select Case Direction
                Case 2
                    For XY = 0 To OSTrapMaxInt
                        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, Math.Ceiling(MainPosY / OSTileSize) + 4, 1) = OSTrapInt(XY) Or _
                            (OSM(Math.Floor(MainPosX / OSTileSize) + 5, Math.Ceiling(MainPosY / OSTileSize) + 4, 1) = OSTrapInt(XY) Or
                            OSM(Math.Floor(MainPosX / OSTileSize) + 6, Math.Ceiling(MainPosY / OSTileSize) + 4, 1) = OSTrapInt(XY)) Then

                            MainPosY += 5
                            MainYMS = 0
                            MDir(3) = False
                            MAntiNeutral(3) = False
                            Return True
                        End If
                    Next
                Case 3

                    For XY2 = 0 To OSTrapMaxInt
                        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, Math.Ceiling(MainPosY / OSTileSize) + 5, 1) = OSTrapInt(XY2) Or _
                           (OSM(Math.Floor(MainPosX / OSTileSize) + 5, Math.Ceiling(MainPosY / OSTileSize) + 5, 1) = OSTrapInt(XY2) Or _
                           OSM(Math.Floor(MainPosX / OSTileSize) + 6, Math.Ceiling(MainPosY / OSTileSize) + 5, 1) = OSTrapInt(XY2)) Then
                            MainPosY -= 5
                            MainYMS = 0
                            MDir(2) = False
                            MAntiNeutral(2) = False
                            Return True
                        End If
                    Next

            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Places the player on start marker 20 in layer 0. The last marker found wins, and the marker
    ''' is cleared so it is not drawn; layer 2 keeps it for the respawn in AnimationRun.
    ''' </summary>
    Public Sub OS_Settings()
        ' Graphics for the window itself. Frames go to OSBitmap, sized to the form at this moment,
        ' and are copied here in one call to avoid flicker.
        OSGraphic = Me.CreateGraphics
        OSBitmap = New Bitmap(Width, Height)
        OSTiles = New Bitmap(ImageSource.Tiles.Image)
        OSChar = New Bitmap(ImageSource.Character.Image)
        ReadyBitmap = New Bitmap(ImageSource.Ready.Image)
        SpeedUpBitmap = New Bitmap(ImageSource.SpeedUp.Image)

        For XX = 0 To MapSaveIntX

            For XY = 0 To MapSaveIntY
                ' Scans column by column, so the marker with the highest column (then highest row)
                ' decides the start. The player cell becomes (XX, XY) and the view starts 5
                ' columns to its left.
                If OSM(XX, XY, 0) = 20 Then
                    OSMX = XX - 5
                    MainPosX = (XX - 5) * OSTileSize
                    MainPosY = (XY - 5) * OSTileSize

                    OSM(XX, XY, 0) = 0
                    OSM(XX, XY, 2) = 20
                End If
            Next
        Next
        StartTime = 0
        PlayerSlideDieSpd = 20

    End Sub
    Private Sub OS_GraphicRun()
        ' One pass per DoEvents: input and the timer run inside DoEvents, then a frame is drawn
        ' and the checks rerun. Setting OSRun to False ends the loop after the current pass.
        While OSRun = True
            Application.DoEvents()
            GraphicsRun()
            FPS()
            BugCheck()
            TeleportCheck()
            TrapsCheck()
        End While
    End Sub

    ''' <summary>
    ''' Copies layer 0, which the map and the run change, into layer 1, which every check of the
    ''' run reads. Then draws one frame into OSBitmap and puts it on the window: the map, the
    ''' player at 5 tiles from the left, the effects, the counters, the top players and the win.
    ''' </summary>
    Private Sub GraphicsRun()
        For X = 0 To MapSaveIntX
            For Y = 0 To MapSaveIntY
                ' Everything read from layer 1 this pass sees the map as it was here, even when a
                ' check later rewrites layer 0.
                OSM(X, Y, 1) = OSM(X, Y, 0)
            Next
        Next
        ' Created once and kept, so every frame draws into the same OSBitmap.
        If OSBuffer Is Nothing Then
            OSBuffer = Graphics.FromImage(OSBitmap)
        End If
        OSBuffer.Clear(Me.BackColor)
        If BlankBoolean = False Then
            ' Column OSMX + i stands at i tiles plus MPosX pixels; OSMX may hold a part of a tile.
            Dim FirstColumn As Integer = Math.Floor(OSMX)
            ' Width \ 32 + 1 columns, one more than fits, so a column partly scrolled in on the
            ' right is drawn too.
            For i As Integer = 0 To Width \ OSTileSize + 1
                For j As Integer = 0 To Height \ OSTileSize
                    If FirstColumn + i >= 0 And FirstColumn + i <= MapSaveIntX And j + OSMY <= MapSaveIntY Then
                        Dim Block As Integer = OSM(FirstColumn + i, j + OSMY, 0)
                        If Block > 0 And Block < BlockRow.Length Then
                            ' Worked example: for OSMX 10.3125 and MPosX -5, column 10 (i = 0)
                            ' lands at (10 - 10.3125) * 32 - 5 = -15 pixels, partly off the left
                            ' edge.
                            OSBuffer.DrawImage(OSTiles, New Rectangle((FirstColumn + i - OSMX) * OSTileSize + MPosX + OSMShakeIntX, _
                                j * OSTileSize + OSMShakeIntY, OSTileSize, OSTileSize), TileRectangle(BlockColumn(Block), BlockRow(Block)), GraphicsUnit.Pixel)
                        End If
                    End If
                Next
            Next
        End If

        ' The speed streak covers the 5 tiles left of the player on the player's row, at frame
        ' SpeedUpAnimEff.
        If (MMaxSpeed + UBSpeed + OSBooster) >= 20 Then
            OSBuffer.DrawImage(SpeedUpBitmap, New Rectangle(0, MainPosY, 5 * OSTileSize, OSTileSize), _
                New Rectangle(0, SpeedUpAnimEff * OSTileSize, 5 * OSTileSize, OSTileSize), GraphicsUnit.Pixel)
        End If
        If PlayerDie = True Then
            ' The death sprite is 64 pixels square and keeps to the cell the player died on while
            ' the view slides on.
            OSBuffer.DrawImage(OSChar, New Rectangle(5 * OSTileSize - MPosXDie, MainPosY - PlayerSizeYDebug, PlayerMaxSizeX, PlayerMaxSizeY), _
                New Rectangle(PlayerAnimXInt * 64, PlayerAnimYInt * 64, PlayerMaxSizeX, PlayerMaxSizeY), GraphicsUnit.Pixel)
        Else
            OSBuffer.DrawImage(OSChar, New Rectangle(5 * OSTileSize, MainPosY, OSTileSize, OSTileSize), _
                New Rectangle(PlayerSphereCountAnim * OSTileSize, PlayerSphereYInt * OSTileSize, OSTileSize, OSTileSize), GraphicsUnit.Pixel)
            If PlayerBoostAnimUpDown(0) = True Or PlayerBoostAnimUpDown(1) = True Then
                OSBuffer.DrawImage(OSChar, New Rectangle(5 * OSTileSize, MainPosY + PlayerBoostLocY, OSTileSize, 2 * OSTileSize), _
                    New Rectangle(PlayerBoostAnimCount * OSTileSize, PlayerBoostAnimIntY * OSTileSize, OSTileSize, 2 * OSTileSize), GraphicsUnit.Pixel)
            End If
        End If
        If LBBoolean = True Then
            OSBuffer.DrawImage(LBBitmap, New Rectangle(6 * OSTileSize, MainPosY, Width - 6 * OSTileSize, OSTileSize), _
                TileRectangle(LBAnimRun, 14), GraphicsUnit.Pixel)
        End If
        If ReadyBoolean = -1 Then
            ' Twelve frames of 100 pixels, one under the other.
            OSBuffer.DrawImage(ReadyBitmap, New Rectangle((Width - ReadyBitmap.Width) \ 2, (Height - 100) \ 2, ReadyBitmap.Width, 100), _
                New Rectangle(0, ReadyAnimInt * 100, ReadyBitmap.Width, 100), GraphicsUnit.Pixel)
        End If

        OSBuffer.DrawString("Distance " & Format(OSDistanceCount, "0") & "   Time " & Format(OSDistanceFinalTime, "0.00") & _
            "   Bonus " & Format(GameFinalBonus, "0"), Font, Brushes.White, 6 * OSTileSize, 4)
        If StageString <> "" Then
            OSBuffer.DrawString(StageString, Font, Brushes.White, Width - 260, 40)
            OSBuffer.DrawString(StageDistString, Font, Brushes.White, Width - 140, 40)
        End If
        If GameVictory = True Then
            Static WinFont As New Font(Font.FontFamily, 28, FontStyle.Bold)
            ' GameWinXInt falls by 20 each tick from 0, so the text starts at the right edge. With
            ' Width 800 it stops at (800 - 120) \ 2 = 340, where Math.Max holds it.
            OSBuffer.DrawString("Finish", WinFont, Brushes.White, Math.Max(Width + GameWinXInt, (Width - 120) \ 2), (Height - 40) \ 2)
        End If
        ' PowerUpGraphics then draws straight onto the window, so the power-up panel and the orbit
        ' sprite sit over this frame and are not part of OSBitmap.
        OSGraphic.DrawImage(OSBitmap, 0, 0)
        PowerUpGraphics()
    End Sub

    ''' <summary>
    ''' The tile sheet column of a block: the frame that BlocksAnimation and TeleportTraps count
    ''' for it.
    ''' </summary>
    Private Function BlockColumn(ByVal Block As Integer) As Integer
        Select Case Block
            Case 1
                Return BasicAnimCount
            Case 2
                Return OSBoosterAnimBlock
            Case 3
                Return SlowAnimCount
            Case 12
                Return PowerAnimBlock
            Case 16
                Return BoundAnimCount
            Case 21, 22
                Return FlagAnimInt
            Case 13, 17
                Return OSMTrapUpAnim
            Case 14, 18
                Return OSMTrapDownAnim
            Case 15, 19
                Return OSMAnimationTrap
            Case 4, 6, 8
                Return OSTeleportAnimTrap
            Case 5, 7, 9
                Return OSTeleportReceiveAnimTrap
            Case 10
                Return OSBlankAnimTrap
            Case 11
                ' Code 11 uses columns 8 to 14. Code 20, the start marker, always uses column 7.
                Return 8 + OSShakeAnimtrap
            Case 20
                Return 7
            Case Else
                Return 0
        End Select
    End Function

    Public Sub PowerUpCheck()
        If PowerUpBoolean = False Then
            Dim PowerUpSelectGuide As New Random
            ' Code 12 in the player's cell or the next cell starts the roulette with a result from
            ' 0 to 2 (the upper bound of Next is exclusive). Only the player's own cell is cleared
            ' in layer 0. PowerUpBoolean blocks any new pickup until the power-up hands the panel
            ' back.
            If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 12 Or _
                   OSM(Math.Floor(MainPosX / OSTileSize) + 6, MainPosY / OSTileSize + 5, 1) = 12 Then
                PowerUpRNGFinalInt = PowerUpSelectGuide.Next(0, 3)
                PowerUpCountInt = 0
                PowerUpHiddenInt = 0
                PowerUpBoolean = True
                OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 0) = 0
            End If
        End If
    End Sub
    Public Sub PowerUpRun()
        PowerUpSpecific()

        If PowerUpBoolean = True Then
            If PowerUpSelected = False Then
                ' The highlighted icon cycles 1, 2, 0, 1, ... and the roulette sound plays each
                ' time it wraps. Once a result is selected, the icon stays on it.
                PowerUpCountInt += 1
            Else
                PowerUpCountInt = PowerUpRNGFinalInt

            End If

            If PowerUpCountInt >= 3 And PowerUpSelected = False Then
                PowerUpCountInt = 0
                retVal = mciSendString("seek PowerUpRandom to start", Nothing, 0, 0)
                retVal = mciSendString("play PowerUpRandom", Nothing, 0, 0)
            End If
            PowerUpHiddenInt += 1
            ' From tick 50 the first tick whose icon equals the result selects it, within three
            ' ticks. For result 2, 50 mod 3 = 2 selects at tick 50. For result 0 it is tick 51,
            ' and for result 1 tick 52.
            If PowerUpHiddenInt >= 50 Then

                If PowerUpCountInt = PowerUpRNGFinalInt Then
                    PowerUpSelected = True
                    PowerUpCountInt = PowerUpRNGFinalInt
                    ' The effect is applied again on each tick up to 55, so each duration restarts
                    ' at its full value until then.
                    If PowerUpHiddenInt <= 55 Then
                        Select Case PowerUpRNGFinalInt
                            Case 0
                                UBSpeed = 15
                                UBDuration = 100
                                If UBBoolean = False Then
                                    UBBoolean = True
                                End If

                            Case 1
                                BDDuration = 150
                                If BDBoolean = False Then
                                    BDBoolean = True
                                End If

                            Case 2


                                LBDuration = 0
                                If LBBoolean = False Then
                                    LBBoolean = True
                                End If

                        End Select

                    End If

                End If

            End If

        End If
        If UBBoolean = True Then
            UBDuration -= 1
            ' The panel closes 40 ticks after the last restart (100 down to 60). The speed bonus
            ' lasts the full 100 ticks.
            If UBDuration = 60 Then 'Disappear
                PowerUpBoolean = False
                PowerUpSelected = False
            End If

            If UBDuration <= 0 Then
                UBSpeed = 0
                UBBoolean = False
            End If
        End If

        If BDBoolean = True Then
            BDAnim += 1
            BDAnimRun = (BDAnim Mod 12) / 2

            BDDistance += 25
            BDDuration -= 1
            ' The panel closes after 30 ticks (150 down to 120). The orbit runs until 0.
            If BDDuration = 120 Then
                PowerUpBoolean = False
                PowerUpSelected = False
            End If
            ' The angle grows 25 degrees per tick, a full turn in 14.4 ticks, on a 50-pixel circle
            ' around x 160 (the player's screen column) and y MainPosY + 4.
            BDLocX = Math.Cos(BDDistance * Math.PI / 180) * 50 + 4 * OSTileSize + 32
            BDLocY = Math.Sin(BDDistance * Math.PI / 180) * 50 + MainPosY + 4
            For XX = 0 To 4
                For XY = 0 To 2
                    For XY0 = 0 To BDMaxIntBlock
                        ' Clears a 5 by 3 area of layer 0: columns Floor(MainPosX / 32) + 4 to + 8
                        ' and rows +4 to +6 around the player's position. Any cell holding one of
                        ' the 9 destroyable codes becomes 0 and the block sound plays.
                        If OSM(Math.Floor(MainPosX / OSTileSize) + 4 + XX, MainPosY / OSTileSize + 4 + XY, 0) = BDSpecificBlocks(XY0) Then
                            retVal = mciSendString("play BlockDes", Nothing, 0, 0)
                            OSM(Math.Floor(MainPosX / OSTileSize) + 4 + XX, MainPosY / OSTileSize + 4 + XY, 0) = 0
                        End If
                    Next
                Next
            Next
            If BDDuration <= 0 Then
                BDBoolean = False
            End If
        End If
        If LBBoolean = True Then
            LBDuration += 1
            LBAnim += 1
            ' (LBAnim mod 55) / 5 rounds to frame 10 first at LBAnim 48 (9.6), which ends the beam
            ' after 48 ticks and closes the panel.
            LBAnimRun = (LBAnim Mod 55) / 5
            If LBAnimRun = 10 Then
                LBBoolean = False
                LBDuration = 0
                LBAnim = 0
                PowerUpBoolean = False
                PowerUpSelected = False
            End If


            For XX = 0 To 150

                For XY0 = 0 To BDMaxIntBlock
                    ' For each of the 151 cells from the player's column onward in the player's
                    ' row: the cell is cleared when it holds a destroyable code, or when the
                    ' player's cell or the cell below it holds one.
                    If OSM(Math.Floor(MainPosX / OSTileSize) + XX + 5, MainPosY / OSTileSize + 5, 0) = BDSpecificBlocks(XY0) Or
                     OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 6, 0) = BDSpecificBlocks(XY0) Or
                     OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 0) = BDSpecificBlocks(XY0) Then

                        OSM(Math.Floor(MainPosX / OSTileSize) + XX + 5, MainPosY / OSTileSize + 5, 0) = 0
                    End If
                Next


            Next
        End If
    End Sub
    ''' <summary>
    ''' Codes 25, 23 and 24 give power-ups 0, 1 and 2 directly, without the roulette or the panel.
    ''' Each is removed from layer 0 in the player's cell once taken.
    ''' </summary>
    Public Sub PowerUpSpecific()

        'Power Up Ground
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 25 Then
            retVal = mciSendString("seek PowerUpSFX to start", Nothing, 0, 0)
            retVal = mciSendString("play PowerUpSFX", Nothing, 0, 0)
            UBSpeed = 15
            UBDuration = 100
            If UBBoolean = False Then
                UBBoolean = True
            End If
            OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 0) = 0
        End If

        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 23 Then
            retVal = mciSendString("seek PowerUpSFX to start", Nothing, 0, 0)
            retVal = mciSendString("play PowerUpSFX", Nothing, 0, 0)
            BDDuration = 150
            If BDBoolean = False Then
                BDBoolean = True
            End If
            OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 0) = 0
        End If
        If OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 24 Then
            retVal = mciSendString("seek PowerUpSFX to start", Nothing, 0, 0)
            retVal = mciSendString("play PowerUpSFX", Nothing, 0, 0)
            retVal = mciSendString("seek LaserShot to start", Nothing, 0, 0)
            retVal = mciSendString("play LaserShot", Nothing, 0, 0)
            If LBBoolean = False Then
                LBBoolean = True
                LBDuration = 0
            End If
            OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 0) = 0
        End If
    End Sub
    ''' <summary>
    ''' Frame counters for the senders (0 to 10) and the receivers (0 to 12), used by BlockColumn.
    ''' </summary>
    Public Sub TeleportTraps()
        OSTeleportTrap += 1
        OSTeleportAnimTrap = OSTeleportTrap Mod 11
        OSTeleportReceiveTrap += 1
        OSTeleportReceiveAnimTrap = OSTeleportReceiveTrap Mod 13

    End Sub
    Public Sub TeleportCheck()
        If CheatActiveBoolean = False Then

            ' Senders 4, 6 and 8 pair with receivers 5, 7 and 9. Standing on a sender, or next to
            ' one on the right, moves the player onto the matching receiver in layer 0. When there
            ' are several receivers, the last one scanned wins.
            If OSM(Math.Floor(MainPosX / OSTileSize) + 6, MainPosY / OSTileSize + 5, 1) = 4 Or
                OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 4 Then
                For checkX = 0 To MapSaveIntX
                    For checkY = 0 To MapSaveIntY

                        If OSM(checkX, checkY, 0) = 5 Then
                            retVal = mciSendString("seek TeleportSFX to start", Nothing, 0, 0)
                            retVal = mciSendString("play TeleportSFX", Nothing, 0, 0)
                            ' Places the player's cell exactly on the receiver. For a receiver at
                            ' (200, 12), MainPosX becomes 6240, MainPosY 224 and OSMX 194.
                            OSMX = checkX - 6
                            MainPosX = (checkX - 5) * OSTileSize
                            MainPosY = (checkY - 5) * OSTileSize
                        End If
                    Next
                Next
            End If
            If OSM(Math.Floor(MainPosX / OSTileSize) + 6, MainPosY / OSTileSize + 5, 1) = 6 Or
                OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 6 Then
                For checkX = 0 To MapSaveIntX
                    For checkY = 0 To MapSaveIntY

                        If OSM(checkX, checkY, 0) = 7 Then
                            retVal = mciSendString("seek TeleportSFX to start", Nothing, 0, 0)
                            retVal = mciSendString("play TeleportSFX", Nothing, 0, 0)
                            OSMX = checkX - 6
                            MainPosX = (checkX - 5) * OSTileSize
                            MainPosY = (checkY - 5) * OSTileSize
                        End If
                    Next
                Next
            End If

            If OSM(Math.Floor(MainPosX / OSTileSize) + 6, MainPosY / OSTileSize + 5, 1) = 8 Or
                OSM(Math.Floor(MainPosX / OSTileSize) + 5, MainPosY / OSTileSize + 5, 1) = 8 Then
                For checkX = 0 To MapSaveIntX
                    For checkY = 0 To MapSaveIntY

                        If OSM(checkX, checkY, 0) = 9 Then
                            retVal = mciSendString("seek TeleportSFX to start", Nothing, 0, 0)
                            retVal = mciSendString("play TeleportSFX", Nothing, 0, 0)
                            OSMX = checkX - 6
                            MainPosX = (checkX - 5) * OSTileSize
                            MainPosY = (checkY - 5) * OSTileSize
                        End If
                    Next
                Next
            End If
        End If
    End Sub
    Public Sub PowerUpGraphics()
        If BDBoolean = True And GameVictory = False Then
            OSGraphic.DrawImage(OSChar, New Rectangle(BDLocX, BDLocY, OSTileSize, OSTileSize), New Rectangle(BDAnimRun * OSTileSize, 2 * OSTileSize, OSTileSize, OSTileSize), GraphicsUnit.Pixel)
        End If
        ' The panel covers the left 5 tiles for the full height of the form. It shows the three
        ' icons from sheet rows 16 to 18 at y 32, 64 and 96, with the current one enlarged to 92
        ' pixels.
        If PowerUpBoolean = True Then
            OSGraphic.FillRectangle(Brushes.Black, New Rectangle(0, 0, 5 * OSTileSize, Me.Height))
            OSGraphic.DrawImage(ImageSource.PowerUpImg.Image, New Rectangle(0, 0, 5 * OSTileSize, Me.Height))

            For Count = 0 To 2
                OSGraphic.DrawImage(PowerUpIcons, New Rectangle(2 * OSTileSize, Count * OSTileSize + 32, OSTileSize, OSTileSize), New Rectangle(0 * OSTileSize, (Count + 16) * OSTileSize, OSTileSize, OSTileSize), GraphicsUnit.Pixel)

            Next
            OSGraphic.DrawImage(PowerUpMainIcon, New Rectangle(34, 165, 92, 92), New Rectangle(0 * OSTileSize, (PowerUpCountInt + 16) * OSTileSize, OSTileSize, OSTileSize), GraphicsUnit.Pixel)

            ' Frames the icon at (PowerUpCountInt + 1) * 32, the same y as that icon in the list.
            OSGraphic.DrawRectangle(Pens.Red, New Rectangle(2 * OSTileSize, (PowerUpCountInt + 1) * OSTileSize, OSTileSize, OSTileSize))
        End If


    End Sub
    ''' <summary>
    ''' Counts passes of the draw loop during the current wall-clock second. When the second
    ''' changes, the count moves to MaxTicks and starts again.
    ''' </summary>
    Private Sub FPS()
        If TotalSec = TimeOfDay.Second Then
            TotalTicks += 1

        Else
            MaxTicks = TotalTicks
            TotalTicks = 0
            TotalSec = TimeOfDay.Second

        End If
    End Sub
    ''' <summary>
    ''' The game-logic step. Order matters: the pickup and trap checks set MSlowSpeed, OSBooster and
    ''' the power-up speeds before the speed is computed further down in this same tick.
    ''' </summary>
    Private Sub Functions_Tick(sender As Object, e As EventArgs) Handles Functions.Tick
        DistanceCalc()
        PowerUpCheck()
        TrapsCheck()
        PowerUpRun()
        BugCheck()
        TeleportTraps()
        BlocksAnimation()
        AnimationRun()
        GameWon()
        ' All three flags must be set at once, so C, 7 and 0 must each be pressed within 20 ticks
        ' of the previous press, in any order. From then on each tick keeps power-up 0 at speed 25
        ' and the orbit on, and TeleportCheck does nothing.
        If CheatBoolean(0) = True And CheatBoolean(1) = True And CheatBoolean(2) = True Then
            CheatActiveBoolean = True
        End If
        If CheatActiveBoolean = True Then
            UBDuration = 10
            UBSpeed = 25
            UBBoolean = True

            BDBoolean = True
            BDDuration = 10

        End If
        If CheatTimer > 0 Then
            CheatTimer -= 1
        Else

            For C = 0 To 2
                CheatBoolean(C) = False
            Next
        End If

        If ReadyBoolean = -1 Then
            ReadyInt += 1

            ' While the frame is 8 or less it follows ReadyInt at one frame per three ticks. For
            ' example, ReadyInt 26 gives 8.67, rounded to 9. From 11 on it holds the last of the
            ' twelve frames.
            If ReadyAnimInt >= 11 Then
                ReadyAnimInt = 11


            ElseIf ReadyAnimInt <= 8 Then

                ReadyAnimInt = (ReadyInt Mod 36) / 3
            Else
                ReadyAnimInt = (ReadyInt Mod 360) / 30

            End If

            ' After 70 countdown ticks the run starts and the stage's top players are built once.
            If ReadyInt >= 70 Then

                MStart = True
                ReadyBoolean = 0
                'SCORE
                Dim ScoreOrder() As Integer = RankByScore(SplitEntries(StageIntCheck(StagePubInt)))
                Dim Distances() As String = SplitEntries(StageIntData(StagePubInt))
                Dim Names() As String = SplitEntries(StageIntNameCheck(StagePubInt))
                StageString = ""
                StageDistString = ""
                ' Up to 7 ranked entries are shown. The name list and the distance list are
                ' indexed by the same position as the score list.
                For C = 0 To 6
                    If ScoreOrder(C) <> -1 Then

                        StageString = StageString & Names(ScoreOrder(C)) & vbNewLine
                        StageDistString = StageDistString & Distances(ScoreOrder(C)) & vbNewLine

                    End If
                Next
               
            End If

        End If
        If StartTime <= 70 Then
            StartTime += 1
        End If
        If StartTime = 30 Then
            ReadyBoolean = -1
        End If
        If StartTime = 20 Then
            retVal = mciSendString("seek Ready to start", Nothing, 0, 0)
            retVal = mciSendString("play Ready", Nothing, 0, 0)
        End If

        ' For example: holding left gives 7, and holding right on code 3 gives 20 - 6 = 14.
        MMaxSpeed = MMaxInt - MSlowSpeed
        If MStart = True Then

            ' Speed grows by MainAccel plus the bonuses until it reaches the cap, then is set to
            ' the cap. At base speed that is 0.5 per tick, reaching 10 after 20 ticks. On code 2
            ' the cap is 25 and the step is 15.5, so speed goes 15.5, then 31, then is set back to
            ' 25.
            If MainMS < (MMaxSpeed + UBSpeed + OSBooster) Then
                MainMS += (MainAccel + UBSpeed + OSBooster)
            Else
                MainMS = (MMaxSpeed + UBSpeed + OSBooster)
            End If
            MainPosX += MainMS
            MPosX = MPosX - MainMS
        End If
        ' Downward speed grows by 0.25 per tick up to 5 (plus MBooster on a boost tick). After S
        ' is released it falls by 0.25 per tick while MAntiNeutral(2) is set.
        If MCancelMove(2) = False Then
            If MDir(2) = True Then

                If MainYMS < (5 + MBooster) Then
                    MainYMS += (MainYAccel + MBooster)
                End If
                MainPosY += MainYMS

            Else
                If MainYMS > 0 And MAntiNeutral(2) = True Then
                    MainYMS -= MainYAccel
                    MainPosY += MainYMS
                Else
                    MAntiNeutral(2) = False
                End If

            End If
        End If


        If MCancelMove(3) = False Then
            If MDir(3) = True Then
                If MainYMS > -5 - MBooster Then
                    MainYMS -= (MainYAccel + MBooster)
                End If
                ' MainYMS is negative while moving up, so this adds it to MainPosY, the same as
                ' the downward step.
                MainPosY -= (-MainYMS)

            Else
                If MainYMS < 0 And MAntiNeutral(3) = True Then
                    MainYMS += MainYAccel
                    MainPosY += MainYMS
                Else
                    MAntiNeutral(3) = False
                End If
            End If
        End If

        ' Space leads to one boost tick. This tick sets MBooster, the next tick's vertical step
        ' uses it, and the else branch then resets it. For MMaxSpeed 10 the boost is 5 + 10 / 10 *
        ' 3 = 8.
        If MBoosterAT = True Then
            retVal = mciSendString("seek PlayerBoost to start", Nothing, 0, 0)
            retVal = mciSendString("play PlayerBoost", Nothing, 0, 0)
            MBooster = 5 + (MMaxSpeed / 10 * 3)
            MBoosterAT = False
        Else
            MBooster = 0
        End If
    End Sub

    ''' <summary>
    ''' The distance is how far the player has moved in tiles. The time counts ticks until the win.
    ''' The RemoveStr values chosen here are the character counts GameWon keeps when saving. At
    ''' exactly 100 or 999 neither test matches, so the value from the last tick stays.
    ''' </summary>
    Public Sub DistanceCalc()
        OSDistanceCount = MainPosX / OSTileSize

        If GameVictory = False Then
            OSDistanceTime += 1
        End If
        If OSDistanceCount < 100 Then
            OSDistanceFinalRemoveStr = 5
        End If
        If OSDistanceCount > 100 And OSDistanceCount < 999 Then
            OSDistanceFinalRemoveStr = 6
        End If

        If OSDistanceCount > 999 And OSDistanceCount < 9999 Then
            OSDistanceFinalRemoveStr = 7
        End If
        If OSDistanceTime < 100 Then

            OSDistanceRemoveStr = 4
        End If
        If OSDistanceTime > 100 And OSDistanceTime < 999 Then

            OSDistanceRemoveStr = 5
        End If

        If OSDistanceTime > 999 And OSDistanceTime < 9999 Then

            OSDistanceRemoveStr = 6
        End If
        ' For example, 530 ticks give 20.00 shown as time. A distance of 300 tiles then gives a
        ' bonus of 300 / 20 * (20 + 30) = 750.
        OSDistanceFinalTime = OSDistanceTime / 26.5
        GameFinalBonus = (OSDistanceCount / OSDistanceFinalTime) * (20 + (OSDistanceCount / 10))
    End Sub

    Public Sub GameWon()
        If GameVictory = True Then
            GameAnimInt += 1
            ' Starting from 0 this falls by 20 on every tick. GraphicsRun clamps the text at the
            ' middle of the screen.
            If GameWinXInt <= 900 Then
                GameWinXInt -= 20
            End If
            ' Saves 50 ticks after the finish. InputBox returns an empty string on cancel, so a
            ' run is still saved with an empty name.
            If GameAnimInt = 50 Then
                'Save Data
                Try
                    ' Any error in this block is caught and ignored.
                    ' Entries are split on vbNewLine, so each name takes one line.
                    Dim NameIt As String = InputBox("Type your name", "Top Players")
                    Select Case StagePubInt

                        Case 1
                            ' Appends one entry to each of the three lists, cut to the kept
                            ' characters. For example, distance 250.4375 with 6 characters is
                            ' saved as 250.43. All three lists grow together, so the entries keep
                            ' matching positions.
                            My.Settings.Stage1 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage1DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN1 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 2
                            My.Settings.Stage2 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage2DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN2 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 3
                            My.Settings.Stage3 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage3DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN3 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 4
                            My.Settings.Stage4 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage4DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN4 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 5
                            My.Settings.Stage5 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage5DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN5 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 6
                            My.Settings.Stage6 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage6DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN6 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 7
                            My.Settings.Stage7 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage7DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN7 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 8
                            My.Settings.Stage8 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage8DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN8 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 9
                            My.Settings.Stage9 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage9DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN9 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 10
                            My.Settings.Stage10 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage10DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN10 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 11
                            My.Settings.Stage11 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage11DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN11 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 12
                            My.Settings.Stage12 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage12DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN12 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 13
                            My.Settings.Stage13 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage13DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN13 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 14
                            My.Settings.Stage14 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage14DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN14 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 15
                            My.Settings.Stage15 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage15DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN15 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 16
                            My.Settings.Stage16 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage16DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN16 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 17
                            My.Settings.Stage17 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage17DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN17 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 18
                            My.Settings.Stage18 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage18DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN18 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 19
                            My.Settings.Stage19 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage19DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN19 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                        Case 20
                            My.Settings.Stage20 = StageIntCheck(StagePubInt) & vbNewLine & Mid(GameFinalBonus, 1, OSDistanceFinalRemoveStr)
                            My.Settings.Stage20DT = StageIntData(StagePubInt) & vbNewLine & Mid(OSDistanceCount, 1, OSDistanceFinalRemoveStr) & " " & Mid(OSDistanceFinalTime, 1, OSDistanceRemoveStr)
                            My.Settings.StageN20 = StageIntNameCheck(StagePubInt) & vbNewLine & NameIt
                    End Select
                    ' After saving, the loop stops and control goes back to the map editor for a
                    ' test map, or the application restarts for a stage.
                    My.Settings.Save()
                    If NonStage = False Then
                        OSRun = False
                        Me.Close()
                        MapDesign.Show()
                    Else
                        OSRun = False
                        Me.Close()
                        Application.Restart()
                        ' Under Mono the DoEvents loop this runs in takes the quit message of Restart, so
                        ' the old process would run on unseen: it ends here.
                        End
                    End If
                Catch ex As Exception
                End Try


            End If
        End If
    End Sub
    Public Sub BlocksAnimation()
        BoundBlocks += 1
        ' Assigning a Double to an Integer rounds halves to even, so 11 / 2 = 5.5 gives 6, which
        ' the test resets to 0. Frames 0 to 5 play during the first 11 ticks of every 36, and
        ' frame 0 shows for the other 25.
        BoundAnimCount = (BoundBlocks Mod 36) / 2
        If BoundAnimCount >= 6 Then
            BoundAnimCount = 0
        End If
        BasicBlocks += 1
        BasicAnimCount = (BasicBlocks Mod 20) / 2
        OSBlankTrap += 1
        OSBlankAnimTrap = OSBlankTrap Mod 13

        'Slow Trap Animation
        SlowBlock += 1
        SlowAnimCount = (SlowBlock Mod 26) / 2
        'Power Up UnleasH Animation
        PowerBlock += 1
        PowerAnimBlock = (PowerBlock Mod 16) / 2
        OSBoosterBlock += 1
        OSBoosterAnimBlock = (OSBoosterBlock Mod 26) / 2

        'Up Down Left Right Animation of Trap Up Down.
        OSMTrapTimer += 1
        ' TrapsCheck switches beams on only while this is below 20. Outside that window the beam
        ' frames stay at 0.
        OSMTrapFinalInt = OSMTrapTimer Mod 100
        If OSMTrapFinalInt >= OSMTrapAppeartime Then
            OSMAnimationTrap = 0
            OSMTrapUpAnim = 0
            OSMTrapDownAnim = 0
        Else
            ' Frames 1 to 4 for the beam ends and 0 to 10 for the beam itself, while the window is
            ' open.
            OSMTrapUpAnim = OSMTrapTimer Mod 4 + 1
            OSMTrapDownAnim = OSMTrapTimer Mod 4 + 1
            OSMAnimationTrap = (OSMTrapTimer Mod 20) / 2 'OriginaL
        End If


        'SHAKE TRAP ANIM
        OSShakeTrap += 1
        OSShakeAnimtrap = (OSShakeTrap Mod 12) / 2

        'Flag Animation

        FlagInt += 1
        FlagAnimInt = FlagInt Mod 10

    End Sub
    ''' <summary>
    ''' Releasing A/Left or D/Right brings the speed cap back to 10. Releasing W or S starts the
    ''' gradual stop of vertical speed.
    ''' </summary>
    Private Sub MapTest_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.A, Keys.Left
                MMaxInt = 10
                SFXClear(0) = 0
            Case Keys.D, Keys.Right
                retVal = mciSendString("pause RunBoost", Nothing, 0, 0)
                MMaxInt = 10
                SFXClear(1) = 0
            Case Keys.S
                MDir(2) = False
                MAntiNeutral(2) = True
            Case Keys.W
                MDir(3) = False
                MAntiNeutral(3) = True
            Case Keys.Space
                MDirB(3) = False
        End Select
    End Sub
    Private Sub MapTest_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.A, Keys.Left
                MMaxInt = 7
                SFXClear(0) += 1
                ' Held keys repeat KeyDown, and the counter plays each sound only on the first
                ' event after a release.
                If SFXClear(0) = 1 Then
                    retVal = mciSendString("seek SlowMoStartSFX to start", Nothing, 0, 0)
                    retVal = mciSendString("play SlowMoStartSFX", Nothing, 0, 0)
                End If
            Case Keys.D, Keys.Right
                MMaxInt = 20
                SFXClear(1) += 1
                If SFXClear(1) = 1 Then
                    retVal = mciSendString("seek RunBoost to start", Nothing, 0, 0)
                    retVal = mciSendString("play RunBoost from 0 to 2800 repeat ", Nothing, 0, 0)
                    retVal = mciSendString("seek SlowMoEndSFX to start", Nothing, 0, 0)
                    retVal = mciSendString("play SlowMoEndSFX", Nothing, 0, 0)
                End If

            Case Keys.S
                ' Down and up exclude each other. Clearing MAntiNeutral stops a decay that is
                ' still running, so the new direction takes over at once.
                MDir(2) = True
                MDir(3) = False
                MAntiNeutral(2) = False
            Case Keys.W
                MDir(2) = False
                MDir(3) = True
                MAntiNeutral(3) = False

            ' Boosting is ignored while dead. The animation direction follows the held key, and
            ' with no direction held no animation is chosen.
            Case Keys.Space
                If PlayerDie = False Then
                    MBoosterAT = True
                    If MDir(2) = True Then
                        PlayerBoostAnimUpDown(1) = True
                        PlayerBoostAnimUpDown(0) = False
                    End If
                    If MDir(3) = True Then
                        PlayerBoostAnimUpDown(1) = False
                        PlayerBoostAnimUpDown(0) = True
                    End If
                End If
                BugCheck()
            Case Keys.Escape
                OSRun = False
                Me.Close()
                If NonStage = False Then
                    MapDesign.Show()
                Else
                    Application.Restart()
                    ' Under Mono the DoEvents loop this runs in takes the quit message of Restart, so
                    ' the old process would run on unseen: it ends here.
                    End
                End If
            Case Keys.C
                CheatTimer = 20
                CheatBoolean(0) = True
            Case Keys.D7
                CheatTimer = 20
                CheatBoolean(1) = True
            Case Keys.D0
                CheatTimer = 20
                CheatBoolean(2) = True

        End Select
    End Sub
    Public Sub MapLoading(MapLoadName As String)
        Dim reader As System.IO.StreamReader = Nothing
        Try
            reader = New System.IO.StreamReader(MapLoadName)
            Dim LoadOutput As String = ""
            Dim ysave As Integer = 0
            Dim xsave As Integer = 0
            Do While Not reader.EndOfStream
                LoadOutput = reader.ReadLine()

                LoadOutput = LoadOutput.Replace(LoadOutput.LastIndexOf(","), "")
                ' Each line is one map row, top first, and each field is one column. Empty fields
                ' become 0, and Int drops any fraction downward.
                Dim Fields() As String = Split(LoadOutput, ",")
                For Each i In Fields
                    If i = "" Then

                        i = 0
                    End If
                    ' Fields past column 1500 are ignored. A row past 30 or a field that is not a
                    ' number raises an exception: the message box shows, and the rows read before
                    ' stay in OSM.
                    If xsave <= MapSaveIntX Then
                        OSM(xsave, ysave, 0) = Int(i)
                      
                    End If

                    xsave += 1
                Next
                xsave = 0
                ysave += 1
            Loop
            reader.Close()
            reader.Dispose()
        Catch ex As Exception
            If reader IsNot Nothing Then
                reader.Close()
            End If
            MsgBox("Load Fail")

        End Try
    End Sub

    Private Sub MapTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Releases every MCI device opened by SoundLoads, including the looping music and
        ' character sound.
        retVal = mciSendString("close all", Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Splits a vbNewLine-separated list into entries and leaves the separator count minus one in
    ''' LastSeparator. For "a", "b" and "c" joined by vbNewLine (length 7), the separators are at 2
    ''' and 5 and the result is "a", "b", "c".
    ''' </summary>
    Function SplitEntries(EntryList As String) As String()
        ' Holds the 1-based positions where each vbNewLine (carriage return plus line feed)
        ' starts, up to 1001 of them.
        Dim Separators(1000) As Integer
        Dim Done As Integer
        LastSeparator = 0
        Dim searchstart As Integer = 1
        While Done = 0
            ' InStr returns 0 when nothing is found.
            If InStr(searchstart, EntryList, vbNewLine, CompareMethod.Text) <> 0 Then


                Separators(LastSeparator) = InStr(searchstart, EntryList, vbNewLine, CompareMethod.Text)
                ' The next search starts on the line feed of this separator, so it finds the next
                ' vbNewLine and never this one again.
                searchstart = Separators(LastSeparator) + 1
                LastSeparator += 1


            Else

                Done = 1
                LastSeparator -= 1
            End If
        End While
        ' Separators found plus one entries. Entry k starts two characters after separator k - 1.
        Dim output(LastSeparator + 1) As String
        Select Case LastSeparator
            Case > 1


                output(0) = Microsoft.VisualBasic.Left(EntryList, Separators(0) - 1)
                For countscore = 1 To LastSeparator
                    ' For "a", "b", "c" and "d" joined by vbNewLine (length 10, separators at 2, 5
                    ' and 8), entry 1 is Mid at 4 with length 5 - 2 - 2 = 1, which is "b". The
                    ' last entry is the right-hand 10 - 8 - 1 = 1 character, which is "d".
                    output(countscore) = Mid(EntryList, Separators(countscore - 1) + 2, Separators(countscore) - Separators(countscore - 1) - 2)

                Next
                output(LastSeparator + 1) = Microsoft.VisualBasic.Right(EntryList, Microsoft.VisualBasic.Len(EntryList) - Separators(LastSeparator) - 1)

            Case = 1

                output(0) = Microsoft.VisualBasic.Left(EntryList, Separators(0) - 1)
                output(1) = Mid(EntryList, Separators(0) + 2, Separators(1) - Separators(0) - 2)
                output(2) = Microsoft.VisualBasic.Right(EntryList, Microsoft.VisualBasic.Len(EntryList) - Separators(1) - 1)
            Case = 0

                output(0) = Microsoft.VisualBasic.Left(EntryList, Separators(0) - 1)
                output(1) = Microsoft.VisualBasic.Right(EntryList, Microsoft.VisualBasic.Len(EntryList) - Separators(0) - 1)


            ' With no separator the whole string is the one entry. A Nothing list gives the marker
            ' "E m p t y", which RankByScore tests for.
            Case = -1
                If EntryList <> Nothing Then

                    output(0) = EntryList
                End If
                If EntryList Is Nothing Then
                    output(0) = "E m p t y"
                End If

        End Select

        Return output
    End Function
   
  
    ''' <summary>
    ''' Returns 8 slots holding indexes into Entries in order of falling score, with -1 once the
    ''' entries run out. Scores are read as Double.
    ''' </summary>
    Private Function RankByScore(Entries() As String) As Integer()
        Dim LastRank As Integer

        Dim Ranking(7) As Integer

        Dim Rank As Integer
        LastRank = Ranking.Count() - 1
        Rank = 0
        If Entries(0) <> "E m p t y" Then
            Dim Scores(Entries.Count() - 1) As Double

            For cd = 0 To Entries.Count() - 1
                ' Each entry's text becomes a Double. Sorting and then reversing gives the scores
                ' from highest to lowest.
                Scores(cd) = Entries(cd)
            Next
            Array.Sort(Scores)
            Array.Reverse(Scores)
            ' Fills ranks 0 to 6. Ranking(7) is not written on this path.
            While Rank < LastRank


                If Entries.Count() > Rank Then

                    For Entry = 0 To Scores.Count() - 1
                        ' The comparison reads the entry as a number. An entry whose index already
                        ' appears in Ranking is passed over. For entries "750" and "812.5", rank 0
                        ' takes index 1 and rank 1 holds index 0.
                        If Entries(Entry) = Scores(Rank) AndAlso System.Linq.Enumerable.Contains(Ranking, Entry) = False Then
                            Ranking(Rank) = Entry
                            Exit For
                        End If
                    Next
                Else
                    ' Once the ranks outnumber the entries, every slot from here to 6 becomes -1,
                    ' and setting Rank ends the loop.
                    For countscore = Rank To LastRank - 1
                        Ranking(countscore) = -1
                    Next
                    Rank = LastRank
                End If
                Rank += 1
            End While
        Else
            ' For the empty marker, slots 0 to 5 become -1.
            While Rank <> LastRank - 1


                Ranking(Rank) = -1



                Rank += 1
            End While
        End If


        Return Ranking
    End Function
End Class
