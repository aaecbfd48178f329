' A tile map editor form. The map is a grid of integer block codes in layer 0 of OSM. The left
' part of the window shows a scrolling view of it in 32-pixel tiles, and a palette panel on the
' right picks the block to paint. MapDesign_Load sets up the bitmaps and the code-16 frame, then
' stays in OS_AppRun, which pumps events and redraws on every pass through GraphicRuns. Mouse
' handlers record the cursor, choose a brush, take an undo snapshot and paint through
' BlockBrushFunction, while key handlers scroll, switch brushes, undo, save and load.
' Functions_Tick advances the animation counters that BlockColumn turns into tile sheet columns,
' and maps are saved and read as comma-separated text with one line per map row.
Imports System.IO

Public Class MapDesign
    Dim OSRun As Boolean = True
    Dim MapSaveIntX As Integer = 1500
    Dim MapSaveIntY As Integer = 30
    ''' <summary>
    ''' Map block codes by column (0 to 1500) and row (0 to 30). In this class only the third index
    ''' 0 is read or written. Code 0 is empty, and 16 is the frame that the brush, the eraser and
    ''' the C key leave alone.
    ''' </summary>
    Dim OSM(MapSaveIntX, MapSaveIntY, 2000) As Integer
    ''' <summary>
    ''' Undo snapshots. The third index is the snapshot slot, and it is indexed by OSUndoSlot.
    ''' </summary>
    Dim OSMUndo(MapSaveIntX, MapSaveIntY, 2000) As Integer
    Dim OSCZX(MapSaveIntX) As Integer
    Dim OSCZY(MapSaveIntY) As Integer
    ''' <summary>
    ''' Top undo slot in OSMUndo. It starts at 1 and MouseDown increments it before writing, so the
    ''' first snapshot goes to slot 2.
    ''' </summary>
    Dim OSUndoSlot As Integer = 1
    ''' <summary>
    ''' OSMX and OSMY are the map column and row drawn at the top-left tile of the view. Both start
    ''' at 5, the corner of the frame that OS_Startup lays down, and no handler in this class
    ''' changes OSMY.
    ''' </summary>
    Dim OSMX As Integer = 5
    Dim OSMY As Integer = 5
    Dim OSMDestinRec As New Rectangle
    Dim OSMSourceRec As New Rectangle
    Dim OSTiles As Bitmap
    Dim OSChar As Bitmap
    Dim OSCharSource As New Rectangle
    Dim OSAnimationSwitch As Integer = 4
    ''' <summary>
    ''' On-screen tile size in pixels. The cursor tile is the mouse position divided by it, and the
    ''' view and palette cells are laid out in multiples of it.
    ''' </summary>
    Dim OSTileSize As Integer = 32
    Dim TotalTicks As Integer
    Dim TotalSec As Integer
    Dim MaxTicks As Integer
    ''' <summary>
    ''' Map columns moved per scroll key press. NumPad7 raises it, and NumPad8 lowers it to no less
    ''' than 1.
    ''' </summary>
    Dim QuickSkip As Integer = 1
    '----------------------------Global Variables*****************************************************
    Dim OSMTrap(MapSaveIntX, MapSaveIntY, 0) As Integer
    Dim OSMTrapIntX As Integer
    Dim OSMTrapIntY1 As Integer
    Dim OSMTrapIntY2 As Integer
    Dim OSMTrapTimer As Integer
    Dim OSMTrapFinalInt As Integer
    Dim OSMAnimTrapFinalInt As Integer
    Dim OSMAnimationTrap As Integer
    ''' <summary>
    ''' Within each 100-tick cycle of Functions_Tick, every tick from this value up holds the trap
    ''' frames at column 0.
    ''' </summary>
    Dim OSMTrapAppeartime As Integer = 60
    Dim OSMTrapUpAnim As Integer
    Dim OSMTrapDownAnim As Integer
    'Special trap blocks
    Dim OSTeleportTrap As Integer
    Dim OSTeleportAnimTrap As Integer
    Dim OSTeleportReceiveTrap As Integer
    Dim OSTeleportReceiveAnimTrap As Integer
    Dim OSBlankTrap As Integer
    Dim OSBlankAnimTrap As Integer
    Dim OSShakeTrap As Integer
    Dim OSShakeAnimtrap As Integer
    'End of special trap blocks
    '----------------------------Global Variables*****************************************************
    Dim CursorLocationX As Integer
    Dim CursorLocationY As Integer

    Public MapTestName As String
    Dim SaveFilePath As String = "Custom Maps"
    Dim SaveMapName As String
    Dim HoldPull As Boolean = False
    Dim HoldClear As Boolean = False
    ''' <summary>
    ''' Code written by the left button. Palette clicks and the letter and number pad keys in
    ''' MapDesign_KeyDown set it.
    ''' </summary>
    Dim BlockBrush As Integer = 1
    ''' <summary>
    ''' 1 paints a single cell, and 2 paints the 3x3 square around the cursor cell.
    ''' </summary>
    Dim BlockBrushCounts As Integer = 1
    Dim BlockCheck As Boolean = False
    ''' <summary>
    ''' Index 0 is 1 while Ctrl is down and index 1 is 1 while Z is down. KeyDown sets them and
    ''' KeyUp clears them, so the undo runs only while both are held.
    ''' </summary>
    Dim CtrlZHeld(1) As Integer
    Dim MapTestBoolean As Boolean = False
    Dim MapTestInt As Integer = 0
    Dim MapTestAlpha() As String = {"a", "b", "c", "d", "e"}
    ''' <summary>
    ''' Absolute folder of saved maps under the startup path. The trailing backslash lets a file
    ''' name be appended directly.
    ''' </summary>
    Dim MapOutputSource As String = Application.StartupPath & "\" & "Custom Maps" & "\"

    Dim MapRightUI As Bitmap
    Dim MapRightIcon As Bitmap
    Dim MapRightIconShow As Bitmap
    Dim MapRightIconShowSource As New Rectangle
    Dim MapRightSourceX As Integer
    Dim MapRightSourceY As Integer
    Dim MapRightIconSource As New Rectangle
    Dim MapRightIconTileInt As Integer
    Dim MapRightIconDestin As New Rectangle
    Dim MapUIIconSize As Integer = 40
    Dim MapUICursorLocX As Integer
    Dim MapUICursorLocY As Integer
    Dim MapAbleDraw As Boolean = True
    Dim test() As Integer = {1, 2, 3, 4, 5, 6}
    ''' <summary>
    ''' Only indices 0 to 9 are filled in MapDesign_Load, and the others stay Nothing.
    ''' </summary>
    Dim DescripStrings(18) As String
    Dim DescripInt As Integer


    ''' <summary>
    ''' Set to 1244 or 1044 by the K and L keys. The palette panel starts 252 pixels to the left of
    ''' it.
    ''' </summary>
    Dim SpecialWidth As Integer = 1244

    ''' <summary>
    ''' Pixel x where the map view ends and the palette panel starts: 1244 - 252 = 992, so the view
    ''' draws tiles 0 to 31. BlockBrushFunction recomputes it from SpecialWidth, so after a K or L
    ''' press the panel moves only once the next mouse click comes.
    ''' </summary>
    Dim SpecialLongWidth As Integer = SpecialWidth - 252


    ''' <summary>
    ''' OSGraphic draws on the window, OSBitmap is the back buffer, and OSBuffer draws into that
    ''' buffer.
    ''' </summary>
    Dim OSGraphic As Graphics
    Dim OSBitmap As Bitmap
    Dim OSBuffer As Graphics


    Private Sub MapDesign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MainSelection.Close()
        MainSelection.Dispose()
        Me.Icon = My.Resources.test1
        Me.Hide()
        Me.Show()
        Me.Focus()
        OSRun = True 'put in game loop on
        ' SaveFilePath is relative, so this folder is created under the process's current
        ' directory.
        System.IO.Directory.CreateDirectory(SaveFilePath)

        DescripStrings(0) = "Basic block"
        DescripStrings(1) = "Slow block"
        DescripStrings(2) = "Lightning block"
        DescripStrings(3) = "Teleport block"
        DescripStrings(4) = "Blank block"
        DescripStrings(5) = "Booster block"
        DescripStrings(6) = "Powerup block"
        DescripStrings(7) = "Spawn block"
        DescripStrings(8) = "Quake block"
        DescripStrings(9) = "Flag block"

        ' Order matters here. GraphicRuns draws with the bitmaps that OS_Settings creates, and
        ' OS_AppRun does not return until OSRun is false, so it has to come last.
        OS_Settings()
        OS_Startup()
        OS_AppRun()
    End Sub

    Sub OS_Settings() 'objects
        OSGraphic = Me.CreateGraphics
        ' The back buffer takes the form's size at this moment. GraphicRuns wraps it in OSBuffer
        ' once and reuses it for every frame.
        OSBitmap = New Bitmap(Me.Width, Me.Height)
        OSTiles = New Bitmap(ImageSource.Tiles.Image)

        OSChar = New Bitmap(ImageSource.Character.Image)
        MapRightUI = New Bitmap(ImageSource.DesignerUI.Image)
        MapRightIcon = New Bitmap(ImageSource.Description.Image)
        MapRightIconShow = New Bitmap(ImageSource.Tiles.Image)
    End Sub

    Sub OS_Startup()
        ' Lays down the frame in code 16. Rows 5 and 16 are filled across columns 5 to 1005, and
        ' columns 5 and 1000 are filled down rows 5 to 15. This encloses rows 6 to 15, the same
        ' rows that the C key clears.
        For X As Integer = 0 To 1000
            OSM(5 + X, 16, 0) = 16
            OSM(5 + X, 5, 0) = 16
        Next

        For Y As Integer = 0 To 10
            OSM(5, 5 + Y, 0) = 16
            OSM(1000, 5 + Y, 0) = 16
        Next
    End Sub

    ''' <summary>
    ''' This loop runs inside MapDesign_Load, so Load does not return until OSRun turns false. DoEvents
    ''' is what lets mouse, key and timer events run in between.
    ''' </summary>
    Sub OS_AppRun()
        While OSRun = True
            Application.DoEvents()
            GraphicRuns()
            FPS()
        End While
    End Sub

    ''' <summary>
    ''' The palette cells in the order mapdesign_MouseDown tests them, six to a row from y 224.
    ''' </summary>
    Private ReadOnly PaletteBlocks() As Integer = {1, 3, 13, 14, 17, 18, 4, 5, 6, 7, 8, 9, 10, 2, 12, 20, 11, 21, 23, 24, 25}

    ''' <summary>
    ''' Draws one frame into OSBitmap and puts it on the window in one step: the visible map, the
    ''' cursor, the codes while BlockCheck is on, and the palette with the chosen block and the
    ''' description of the hovered one.
    ''' </summary>
    Sub GraphicRuns()
        ' The buffer's Graphics is created on the first frame and kept for all later frames.
        If OSBuffer Is Nothing Then
            OSBuffer = Graphics.FromImage(OSBitmap)
        End If
        OSBuffer.Clear(Me.BackColor)
        ' Walks the visible tiles. With SpecialLongWidth 992, i runs from 0 to 31. For example, i
        ' = 2 with OSMX 5 draws map column 7 at pixel x 64. The bounds test skips columns and rows
        ' that fall outside OSM.
        For i As Integer = 0 To SpecialLongWidth \ OSTileSize
            For j As Integer = 0 To Me.Height \ OSTileSize
                If i + OSMX >= 0 And i + OSMX <= MapSaveIntX And j + OSMY <= MapSaveIntY Then
                    Dim Block As Integer = OSM(i + OSMX, j + OSMY, 0)
                    ' Code 0 and any code not below BlockRow.Length are not drawn. BlockColumn
                    ' picks the sheet column, so animated blocks change their picture as
                    ' Functions_Tick advances.
                    If Block > 0 And Block < BlockRow.Length Then
                        OSBuffer.DrawImage(OSTiles, New Rectangle(i * OSTileSize, j * OSTileSize, OSTileSize, OSTileSize), _
                            TileRectangle(BlockColumn(Block), BlockRow(Block)), GraphicsUnit.Pixel)
                        If BlockCheck = True Then
                            OSBuffer.DrawString(Block, Me.Font, Brushes.White, i * OSTileSize, j * OSTileSize)
                        End If
                    End If
                End If
            Next
        Next
        ' The brush covers one cell, or the 3x3 square around it while BlockBrushCounts is 2.
        Dim BrushReach As Integer = BlockBrushCounts - 1
        OSBuffer.DrawRectangle(Pens.Red, (CursorLocationX - BrushReach) * OSTileSize, (CursorLocationY - BrushReach) * OSTileSize, _
            (2 * BrushReach + 1) * OSTileSize, (2 * BrushReach + 1) * OSTileSize)

        ' Draws the palette cells in PaletteBlocks order, six to a row in 40-pixel cells, each
        ' inset by 4 pixels. For example, cell 7 gives 7 Mod 6 = 1 and 7 \ 6 = 1, so it is drawn
        ' at x SpecialLongWidth + 44 and y 268.
        OSBuffer.DrawImage(MapRightUI, SpecialLongWidth, 0)
        For Cell As Integer = 0 To PaletteBlocks.Length - 1
            OSBuffer.DrawImage(OSTiles, New Rectangle(SpecialLongWidth + (Cell Mod 6) * MapUIIconSize + 4, 224 + (Cell \ 6) * MapUIIconSize + 4, OSTileSize, OSTileSize), _
                TileRectangle(BlockColumn(PaletteBlocks(Cell)), BlockRow(PaletteBlocks(Cell))), GraphicsUnit.Pixel)
        Next
        ' The 64x64 preview shows the tile at MapRightSourceX and MapRightSourceY, which are set
        ' both by hovering and by clicking in the palette.
        OSBuffer.DrawImage(MapRightIconShow, New Rectangle(SpecialLongWidth + 100, 16, 64, 64), _
            TileRectangle(MapRightSourceX, MapRightSourceY), GraphicsUnit.Pixel)
        OSBuffer.DrawImage(MapRightIcon, SpecialLongWidth + 6, 120)
        ' Concatenating with "" turns a Nothing entry into an empty string. So DescripInt 10 to
        ' 12, which the last palette row sets on hover, draws no text.
        OSBuffer.DrawString(DescripStrings(DescripInt) & "", Me.Font, Brushes.White, SpecialLongWidth + 12, 130)
        ' The finished frame is copied to the window in a single draw.
        OSGraphic.DrawImage(OSBitmap, 0, 0)
    End Sub

    ''' <summary>
    ''' The tile sheet column of a block: the frame of the animated ones, as Functions_Tick
    ''' counts them, and the palette's picture of the others.
    ''' </summary>
    Private Function BlockColumn(ByVal Block As Integer) As Integer
        ' Example: block 11 with OSShakeAnimtrap 3 gives column 11. Blocks 2 and 3 always give
        ' column 5, whatever the tick.
        Select Case Block
            Case 1
                Return OSMAnimationTrap
            Case 13, 17
                Return OSMTrapUpAnim
            Case 14, 18
                Return OSMTrapDownAnim
            Case 4, 6, 8
                Return OSTeleportAnimTrap
            Case 5, 7, 9
                Return OSTeleportReceiveAnimTrap
            Case 10
                Return OSBlankAnimTrap
            Case 11
                Return 8 + OSShakeAnimtrap
            Case 3, 2
                Return 5
            Case 12, 20
                Return 7
            Case Else
                Return 0
        End Select
    End Function

    Private Sub FPS()
        ' Counts passes of OS_AppRun within one clock second. When TimeOfDay.Second changes,
        ' MaxTicks takes the count that just ended. For example, 240 passes during second 14 leave
        ' MaxTicks at 240 once second 15 begins.
        If TotalSec = TimeOfDay.Second Then
            TotalTicks += 1
        Else
            MaxTicks = TotalTicks
            TotalTicks = 0
            TotalSec = TimeOfDay.Second
        End If
    End Sub

    Private Sub MapDesign_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown 'keycommands
        Select Case e.KeyCode
            Case Keys.A
                ' A and D step by QuickSkip and then clamp to the range 5 to 1100. For example,
                ' OSMX 7 with QuickSkip 4 gives 3, which is raised to 5. Going the other way, 1098
                ' + 4 = 1102 is cut to 1100.
                If OSMX > 5 Then 'pos-1
                    OSMX = OSMX - QuickSkip

                    If OSMX < 5 Then
                        OSMX = 5
                    End If
                End If

            Case Keys.D
                If OSMX < 1100 Then
                    OSMX = OSMX + QuickSkip
                End If

                If OSMX > 1100 Then
                    OSMX = 1100
                End If


            Case Keys.Left
                ' These keys step without clamping to 5 and 1100, so one step can pass those bounds.
                ' For example, OSMX 5 with QuickSkip 3 gives 2. They stop where the 3x3 brush on
                ' the first or the last map column under the cursor (tile 0 or 31) stays on the map.
                If OSMX > 5 - QuickSkip Then
                    OSMX = OSMX - QuickSkip
                End If
                If OSMX < 1 Then
                    OSMX = 1
                End If

            Case Keys.Right
                If OSMX < 1100 + QuickSkip Then
                    OSMX = OSMX + QuickSkip
                End If
                If OSMX > MapSaveIntX - 31 Then
                    OSMX = MapSaveIntX - 31
                End If


            Case Keys.M
                ' InputBox returns an empty string on Cancel or on an empty entry, and then
                ' nothing is saved. MapSaving appends .omp to the typed name.
                Dim InputMapSave As String = InputBox("Type the map name", "Map Save")
                SaveMapName = InputMapSave
                If InputMapSave = "" Then

                Else
                    MapSaving(InputMapSave)
                End If
            Case Keys.O
                OpenMapDialog()
            Case Keys.Q
                BlockBrush = 1
            Case Keys.W
                BlockBrush = 3
            Case Keys.E
                BlockBrush = 12
            Case Keys.R
                BlockBrush = 2
            Case Keys.F
                BlockBrush = 13
            Case Keys.G
                BlockBrush = 14
            Case Keys.H
                BlockBrush = 10
            Case Keys.J
                BlockBrush = 11
            Case Keys.NumPad7
                QuickSkip += 1
            Case Keys.NumPad8
                If QuickSkip > 1 Then
                    QuickSkip -= 1
                End If
            Case Keys.K
                SpecialWidth = 1244
            Case Keys.L
                SpecialWidth = 1044
            Case Keys.C
                ' Clears columns 6 to 1006 and rows 6 to 15 of layer 0, all but the frame's 16s.
                For x As Integer = 0 To 1000
                    For y As Integer = 0 To 9
                        If OSM(x + 6, 6 + y, 0) <> 16 Then
                            OSM(x + 6, 6 + y, 0) = 0
                        End If
                    Next

                Next
            Case Keys.T
                ' The counter gives InstantTest1, InstantTest2 and so on, a name that is never
                ' empty, so the save always runs. MapTestName is set first because MapSaving moves
                ' the file into the Custom Maps folder and then shows MapTest.
                MapTestInt += 1
                Dim InputMapSave As String = "InstantTest" & MapTestInt
                SaveMapName = InputMapSave
                If InputMapSave = "" Then

                Else
                    MapTestBoolean = True
                    MapTestName = MapOutputSource & SaveMapName & ".omp"
                    MapSaving(InputMapSave)
                End If
            Case Keys.Escape
                OSRun = False
                Application.Restart()
                ' Under Mono the DoEvents loop this runs in takes the quit message of Restart, so
                ' the old process would run on unseen: it ends here.
                End
            Case Keys.S
                ' Toggles drawing each block's code over its tile in GraphicRuns.
                BlockCheck = Not (BlockCheck)
            Case Keys.D1

                BlockBrushCounts = 1
            Case Keys.D2
                BlockBrushCounts = 2
            Case Keys.NumPad1
                BlockBrush = 4
            Case Keys.NumPad2
                BlockBrush = 5
            Case Keys.NumPad4
                BlockBrush = 17
            Case Keys.NumPad5
                BlockBrush = 18

        End Select
        If e.KeyCode = Keys.ControlKey Then
            CtrlZHeld(0) = 1
        End If
        If e.KeyCode = Keys.Z Then
            CtrlZHeld(1) = 1
        End If

        ' Ctrl+Z restores the newest snapshot and then steps back one slot. Slot 1 is never
        ' written, so undo stops once OSUndoSlot is back to 1. It restores the same columns 0 to
        ' 1000 and rows 5 to 19 that MouseDown saves.
        If CtrlZHeld(0) = 1 And CtrlZHeld(1) = 1 Then
            ' KeyDown repeats while the keys are held, so holding Ctrl+Z steps back one more slot
            ' on each repeat.
            If OSUndoSlot > 1 Then
                For X As Integer = 0 To 1000
                    For Y As Integer = 0 To 14
                        OSM(X, Y + 5, 0) = OSMUndo(X, Y + 5, OSUndoSlot)
                    Next
                Next
                OSUndoSlot = OSUndoSlot - 1

            End If
        End If
        ' Under Mono a dialog or a test run leaves the keyboard with no window, so the designer
        ' takes it back.
        Me.Focus()

    End Sub

    Private Sub mapdesign_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' Pixel to tile: 100 / 32 = 3.125, which floors to tile 3. Positions over the palette give
        ' columns past 31.
        CursorLocationX = Math.Floor(e.X / OSTileSize)
        CursorLocationY = Math.Floor(e.Y / OSTileSize)
        OSRun = True
        MapUICursorLocX = e.X
        MapUICursorLocY = e.Y

        ' Hovering only changes the preview and the description, never the brush. The 40-pixel
        ' bands mirror the palette rows. The bounds are inclusive, so on a shared edge such as x
        ' SpecialLongWidth + 40 both cells match and the later test wins.
        If MapUICursorLocY >= 224 And MapUICursorLocY <= 264 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                MapRightIconTileInt = 0
                MapRightSourceX = 0
                MapRightSourceY = 2
                DescripInt = 0
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 80 Then
                MapRightIconTileInt = 1
                MapRightSourceX = 5
                MapRightSourceY = 3
                DescripInt = 1
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                MapRightIconTileInt = 2
                MapRightSourceX = 0
                MapRightSourceY = 4
                DescripInt = 2
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                MapRightIconTileInt = 2
                MapRightSourceX = 0
                MapRightSourceY = 5
                DescripInt = 2
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                MapRightIconTileInt = 2
                MapRightSourceX = 0
                MapRightSourceY = 7
                DescripInt = 2
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                MapRightIconTileInt = 2
                MapRightSourceX = 0
                MapRightSourceY = 8
                DescripInt = 2
            End If

        End If

        ' Every cell in this row shows description 3, and the preview alternates between the two
        ' tiles at rows 9 and 10 of the sheet.
        If MapUICursorLocY >= 264 And MapUICursorLocY <= 304 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 9
                DescripInt = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 80 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 10
                DescripInt = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 9
                DescripInt = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 10
                DescripInt = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 9
                DescripInt = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                MapRightIconTileInt = 3
                MapRightSourceX = 1
                MapRightSourceY = 10
                DescripInt = 3
            End If

        End If

        If MapUICursorLocY >= 304 And MapUICursorLocY <= 344 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                MapRightIconTileInt = 4
                MapRightSourceX = 0
                MapRightSourceY = 11
                DescripInt = 4
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 80 Then
                MapRightIconTileInt = 5
                MapRightSourceX = 5
                MapRightSourceY = 12
                DescripInt = 5
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                MapRightIconTileInt = 6
                MapRightSourceX = 1
                MapRightSourceY = 1
                DescripInt = 6
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                MapRightIconTileInt = 7
                MapRightSourceX = 7
                MapRightSourceY = 13
                DescripInt = 7
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                MapRightIconTileInt = 8
                MapRightSourceX = 1
                MapRightSourceY = 13
                DescripInt = 8
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                MapRightIconTileInt = 9
                MapRightSourceX = 0
                MapRightSourceY = 15
                DescripInt = 9
            End If

        End If

        ' DescripInt 10 to 12 has no string set in MapDesign_Load, so these cells show a preview
        ' and no text.
        If MapUICursorLocY >= 344 And MapUICursorLocY <= 384 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                MapRightIconTileInt = 10
                MapRightSourceX = 0
                MapRightSourceY = 17
                DescripInt = 10
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 80 Then
                MapRightIconTileInt = 11
                MapRightSourceX = 0
                MapRightSourceY = 18
                DescripInt = 11
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                MapRightIconTileInt = 12
                MapRightSourceX = 0
                MapRightSourceY = 16
                DescripInt = 12
            End If

        End If
    End Sub

    ''' <summary>
    ''' Turns the cursor tile into a map cell by adding OSMX and OSMY. Example: cursor tile (3, 2)
    ''' with OSMX 5 and OSMY 5 gives cell (8, 7), and the 3x3 brush covers columns 7 to 9 and rows 6
    ''' to 8. The left button writes BlockBrush, the right button writes 0, and code-16 cells are
    ''' kept either way. In this class it is called at the end of mapdesign_MouseDown, so each click
    ''' paints once, and MouseUp clears both flags.
    ''' </summary>
    Sub BlockBrushFunction()
        SpecialLongWidth = SpecialWidth - 252
        If MapAbleDraw = True Then

            If HoldPull = True Then 'pulling blocks

                If BlockBrushCounts = 1 And Not (OSM(CursorLocationX + OSMX, CursorLocationY + OSMY, 0) = 16) Then
                    OSM(CursorLocationX + OSMX, CursorLocationY + OSMY, 0) = BlockBrush
                End If
                If BlockBrushCounts = 2 Then
                    For x As Integer = 0 To 2
                        For y As Integer = 0 To 2
                            If Not (OSM(CursorLocationX + OSMX - 1 + x, CursorLocationY + OSMY - 1 + y, 0) = 16) Then
                                OSM(CursorLocationX + OSMX - 1 + x, CursorLocationY + OSMY - 1 + y, 0) = BlockBrush
                            End If
                        Next
                    Next
                End If

            End If

            If HoldClear = True Then
                If BlockBrushCounts = 1 And Not (OSM(CursorLocationX + OSMX, CursorLocationY + OSMY, 0) = 16) Then
                    OSM(CursorLocationX + OSMX, CursorLocationY + OSMY, 0) = 0
                End If
                If BlockBrushCounts = 2 Then
                    For x As Integer = 0 To 2
                        For y As Integer = 0 To 2
                            If Not (OSM(CursorLocationX + OSMX - 1 + x, CursorLocationY + OSMY - 1 + y, 0) = 16) Then
                                OSM(CursorLocationX + OSMX - 1 + x, CursorLocationY + OSMY - 1 + y, 0) = 0
                            End If
                        Next
                    Next
                End If

            End If

        End If
    End Sub


    Private Sub mapdesign_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' MouseDown reads MapUICursorLocX and MapUICursorLocY as stored by the last MouseMove, not
        ' e.X. 991 is the last pixel of the map view at the default SpecialLongWidth of 992. Any
        ' button in that area takes a snapshot; a middle click leaves HoldPull and HoldClear as
        ' they were.
        If MapUICursorLocX <= 991 Then 'pull/give blocks
            If e.Button = Windows.Forms.MouseButtons.Left Then
                HoldPull = True
                HoldClear = False
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then
                HoldClear = True
                HoldPull = False
            End If

            ' Take an undo snapshot before BlockBrushFunction paints at the end of this handler,
            ' so Ctrl+Z brings back the map as it was before the click. Snapshot slot OSUndoSlot
            ' holds columns 0 to 1000 and rows 5 to 19. Once slot 2000, the last, is reached,
            ' each new snapshot takes that slot again.
            If OSUndoSlot < 2000 Then
                OSUndoSlot = OSUndoSlot + 1
            End If

            For x As Integer = 0 To 1000
                For y As Integer = 0 To 14
                    OSMUndo(x, y + 5, OSUndoSlot) = OSM(x, y + 5, 0)
                Next
            Next

        End If

        ' The save button spans x SpecialLongWidth + 16 to + 36 and y 16 to 39. The open button
        ' sits below it at y 56 to 80.
        If MapUICursorLocX >= SpecialLongWidth + 16 And MapUICursorLocX <= SpecialLongWidth + 16 + 20 Then
            If MapUICursorLocY >= 16 And MapUICursorLocY <= 39 Then
                Dim InputMapSave As String = InputBox("Type the map name", "Map Save")
                SaveMapName = InputMapSave
                If InputMapSave = "" Then

                Else
                    MapSaving(InputMapSave)
                End If
            End If
            If MapUICursorLocY >= 56 And MapUICursorLocY <= 80 Then
                OpenMapDialog()
            End If

        End If

        ' The test-run button does the same as the T key.
        If MapUICursorLocX >= SpecialLongWidth + 180 And MapUICursorLocX <= SpecialLongWidth + 180 + 30 Then

            If MapUICursorLocY >= 56 And MapUICursorLocY <= 88 Then
                MapTestInt += 1
                Dim InputMapSave As String = "InstantTest" & MapTestInt
                SaveMapName = InputMapSave
                If InputMapSave = "" Then

                Else
                    MapTestBoolean = True
                    MapTestName = MapOutputSource & SaveMapName & ".omp"
                    MapSaving(InputMapSave)
                End If
            End If

        End If

        ' Each 40-pixel cell sets the brush that PaletteBlocks lists for it, together with the
        ' preview tile. The bounds are inclusive here too, so on a shared edge the later cell
        ' wins.
        If MapUICursorLocY >= 224 And MapUICursorLocY <= 264 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                BlockBrush = 1
                MapRightSourceX = 0
                MapRightSourceY = 2
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 40 + 40 Then
                BlockBrush = 3
                MapRightSourceX = 5
                MapRightSourceY = 3
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                BlockBrush = 13
                MapRightSourceX = 0
                MapRightSourceY = 4
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                BlockBrush = 14
                MapRightSourceX = 0
                MapRightSourceY = 5
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                BlockBrush = 17
                MapRightSourceX = 0
                MapRightSourceY = 7
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                BlockBrush = 18
                MapRightSourceX = 0
                MapRightSourceY = 8
            End If

        End If

        'block brush for different tabs
        If MapUICursorLocY >= 264 And MapUICursorLocY <= 304 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                BlockBrush = 4
                MapRightSourceX = 1
                MapRightSourceY = 9
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 40 + 40 Then
                BlockBrush = 5
                MapRightSourceX = 1
                MapRightSourceY = 10
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                BlockBrush = 6
                MapRightSourceX = 1
                MapRightSourceY = 9
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                BlockBrush = 7
                MapRightSourceX = 1
                MapRightSourceY = 10
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                BlockBrush = 8
                MapRightSourceX = 1
                MapRightSourceY = 9
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                BlockBrush = 9
                MapRightSourceX = 1
                MapRightSourceY = 10
            End If

        End If

        'block brush for different tabs
        If MapUICursorLocY >= 304 And MapUICursorLocY <= 344 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                BlockBrush = 10
                MapRightSourceX = 0
                MapRightSourceY = 11
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 40 + 40 Then
                BlockBrush = 2
                MapRightSourceX = 5
                MapRightSourceY = 12
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                BlockBrush = 12
                MapRightSourceX = 7
                MapRightSourceY = 13
            End If

            If MapUICursorLocX >= SpecialLongWidth + 120 And MapUICursorLocX <= SpecialLongWidth + 160 Then
                BlockBrush = 20
                MapRightSourceX = 7
                MapRightSourceY = 13
            End If

            If MapUICursorLocX >= SpecialLongWidth + 160 And MapUICursorLocX <= SpecialLongWidth + 200 Then
                BlockBrush = 11
                MapRightSourceX = 7
                MapRightSourceY = 13
            End If

            If MapUICursorLocX >= SpecialLongWidth + 200 And MapUICursorLocX <= SpecialLongWidth + 240 Then
                BlockBrush = 21
                MapRightSourceX = 0
                MapRightSourceY = 15
            End If


        End If

        If MapUICursorLocY >= 344 And MapUICursorLocY <= 384 Then
            If MapUICursorLocX >= SpecialLongWidth + 0 And MapUICursorLocX <= SpecialLongWidth + 40 Then
                BlockBrush = 23
                MapRightSourceX = 0
                MapRightSourceY = 17
            End If

            If MapUICursorLocX >= SpecialLongWidth + 40 And MapUICursorLocX <= SpecialLongWidth + 40 + 40 Then
                BlockBrush = 24
                MapRightSourceX = 0
                MapRightSourceY = 18
            End If

            If MapUICursorLocX >= SpecialLongWidth + 80 And MapUICursorLocX <= SpecialLongWidth + 120 Then
                BlockBrush = 25
                MapRightSourceX = 0
                MapRightSourceY = 16
            End If

        End If
        ' Painting comes after the flags are set and the snapshot is taken, so undo restores the
        ' map as it was before this click.
        BlockBrushFunction()
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Writes 31 lines, one per row y from 0 to 30. Each line holds 1501 codes, each followed by a
    ''' comma, for example "0,0,0,0,0,16,...,16,". The file is the given name plus .omp, relative to
    ''' the current directory.
    ''' </summary>
    Sub MapSaving(ByVal MapSaveName As String)
        Try

            Dim writer As StreamWriter
            writer = New StreamWriter(MapSaveName & ".omp")


            Dim SaveMapOutput As String
            SaveMapOutput = ""

            Dim IntX As Integer
            Dim IntY As Integer
            IntX = 0
            IntY = 0
            ' GetFiles runs after the StreamWriter has created the file. So when the current
            ' directory is the startup folder, the new map is in the list of files to move.
            Dim fileEntries() As String = Directory.GetFiles(Application.StartupPath, "*.omp")
            For IntY = 0 To MapSaveIntY
                For IntX = 0 To MapSaveIntX
                    SaveMapOutput &= OSM(IntX, IntY, 0) & ","
                Next
                writer.WriteLine(SaveMapOutput)
                SaveMapOutput = ""
            Next
            writer.Close()
            writer.Dispose()

            '***************************Add to map list*****************************************************************************
            Dim fileName As String
            Dim datapath As String
            Dim fileEntry As String


            ' Process the list of files found in the directory.
            For Each fileName In fileEntries
                ' Strips the startup path and its separator to leave the bare file name. Every
                ' .omp in the startup folder is then copied into the Custom Maps folder,
                ' overwriting any file of the same name, and the originals are deleted.
                datapath = fileName.Substring(Application.StartupPath.Length + 1)
                Dim DestinationPath As String = Path.Combine(MapOutputSource, datapath)
                File.Copy(Path.Combine(Application.StartupPath, datapath), DestinationPath, True)
            Next fileName
            For Each fileEntry In fileEntries
                File.Delete(fileEntry)
            Next fileEntry

            ' For a test run, the flag is reset so later saves do not open MapTest again.
            If MapTestBoolean = True Then
                MapTestBoolean = False
                Me.Hide()
                MapTest.Show()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the file line by line into rows 0 and up. The map is not cleared first, so cells the
    ''' file does not cover keep their old codes, and the undo slots are left as they were.
    ''' </summary>
    Sub MapLoading(ByVal MapLoadName As String)
        Dim reader As StreamReader = Nothing
        Try
            'uses replace to erase extra bit on every arr
            reader = New StreamReader(MapLoadName)
            Dim LoadOutput As String
            LoadOutput = ""
            Dim IntX As Integer
            Dim IntY As Integer
            IntX = 0
            IntY = 0
            While Not (reader.EndOfStream)
                LoadOutput = reader.ReadLine
                LoadOutput = LoadOutput.Replace(LoadOutput.LastIndexOf(","), "")
                ' Empty fields become 0. The trailing comma of each line yields an extra field at
                ' index 1501, which the IntX test drops, as it drops any field past column 1500.
                For Each number As String In Split(LoadOutput, ",")
                    If number = "" Then
                        number = 0
                    End If
                    If IntX <= MapSaveIntX Then
                        OSM(IntX, IntY, 0) = Int(number)
                    End If
                    IntX += 1
                Next
                IntX = 0
                IntY += 1
            End While
            reader.Close()
            reader.Dispose()
        Catch ex As Exception
            If reader IsNot Nothing Then
                reader.Close()
            End If
            MsgBox("Load Fail")
        End Try

    End Sub

    Sub OpenMapDialog()

        Dim MapLoad As New OpenFileDialog
        ' Only .omp files are listed, starting in the Custom Maps folder under the startup path.
        MapLoad.Filter = "Overspeed Map (*.omp*)|*.omp"
        MapLoad.Title = "Open Map"
        MapLoad.InitialDirectory = Path.Combine(Application.StartupPath, SaveFilePath)
        MapLoad.RestoreDirectory = True
        DialogResult = MapLoad.ShowDialog
        ' Only OK loads a map. Cancel leaves the map as it is.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            MapLoading(MapLoad.FileName)

        ElseIf DialogResult = Windows.Forms.DialogResult.Cancel Then

        End If

    End Sub

    Private Sub mapdesign_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Releasing either button stops both painting and erasing until the next MouseDown.
        HoldPull = False
        HoldClear = False
    End Sub

    Private Sub mapdesign_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ControlKey Then
            CtrlZHeld(0) = 0
        End If
        If e.KeyCode = Keys.Z Then
            CtrlZHeld(1) = 0
        End If
    End Sub


    Private Sub Functions_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Functions.Tick
        ' Counts ticks, and OSMTrapFinalInt cycles from 0 to 99. Example: tick 47 is below 60, so
        ' both UpAnim and DownAnim are 47 Mod 4 + 1 = 4. The expression (47 Mod 20) / 2 gives 3.5,
        ' which rounds half to even to 4 when stored in the Integer.
        OSMTrapTimer += 1
        OSMTrapFinalInt = OSMTrapTimer Mod 100
        '***********************************************************************************************************
        If OSMTrapFinalInt >= OSMTrapAppeartime Then
            OSMAnimationTrap = 0
            OSMTrapUpAnim = 0
            OSMTrapDownAnim = 0
        Else

            OSMTrapUpAnim = OSMTrapTimer Mod 4 + 1
            OSMTrapDownAnim = OSMTrapTimer Mod 4 + 1

            OSMAnimationTrap = (OSMTrapTimer Mod 20) / 2
        End If
        '***********************************************************************************************************
        OSTeleportTrap += 1
        ' The teleport frames run from 0 to 10, and the receive frames from 0 to 12.
        OSTeleportAnimTrap = OSTeleportTrap Mod 11
        OSTeleportReceiveTrap += 1
        OSTeleportReceiveAnimTrap = OSTeleportReceiveTrap Mod 13
        OSBlankTrap += 1
        ' "/" yields a Double, and storing it in an Integer rounds half to even. For the blank
        ' trap, 35 / 3 = 11.67 gives 12, so the frames run from 0 to 12. For the shake trap, 11 /
        ' 2 = 5.5 gives 6, so its frames run from 0 to 6 and BlockColumn returns columns 8 to 14.
        OSBlankAnimTrap = (OSBlankTrap Mod 36) / 3
        OSShakeTrap += 1
        OSShakeAnimtrap = (OSShakeTrap Mod 12) / 2
    End Sub

    Private Sub MapDesign_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Ends the loop in OS_AppRun so MapDesign_Load can return.
        OSRun = False
    End Sub
End Class
