''' <summary>
''' Drives the map designer form through its own event handlers, called by reflection, and checks
''' its map array OSM and private fields after each step. Each test runs its body through OnUiThread
''' and opens the designer with a new Driver. That Driver's timer answers the name dialogs, records
''' the messages it closes and ends the designer's loop. ClickAt and Press stand in for the pointer
''' and keyboard, and Tile turns a screen tile into pixels, so the tests rely on the unscrolled view
''' showing screen tile (i, j) as cell (i + 5, j + 5). The tests delete the maps they save under
''' Custom Maps, and Dispose restores the current folder and removes that folder once it is empty.
''' </summary>
Public Class DesignerTests
    Implements IDisposable

    ''' <summary>
    ''' Captured when xUnit creates the class for a test, before Open changes the current folder, so
    ''' Dispose can put it back.
    ''' </summary>
    Private ReadOnly WorkingFolder As String = Environment.CurrentDirectory

    ''' <summary>
    ''' The designer saves beside the running program, which is the test host here: its folder
    ''' of maps goes once each test has taken its own maps away.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restored first, so the next test and any relative path it uses start from the folder the
        ' run began in.
        Environment.CurrentDirectory = WorkingFolder
        Dim Maps As String = Path.Combine(Application.StartupPath, "Custom Maps")
        ' Only an empty folder is removed: a map that a failed test left behind, or any other
        ' entry, keeps the folder and its contents in place.
        If Directory.Exists(Maps) AndAlso Not Directory.EnumerateFileSystemEntries(Maps).Any() Then
            Directory.Delete(Maps)
        End If
    End Sub

    ''' <summary>
    ''' Opens the designer as the menu does, from the program's folder as the README starts it;
    ''' the driver ends its loop.
    ''' </summary>
    Private Function Open(ByVal Driver As Driver) As MapDesign
        ' Set before Show, so anything the designer resolves against the current folder while it
        ' loads is found in the program's folder.
        Environment.CurrentDirectory = Application.StartupPath
        ' The default instance: after the previous test's forms were disposed, a new designer is
        ' made here, so its fields start fresh for every test.
        Dim Designer As MapDesign = Overspeed.My.MyProject.Forms.MapDesign
        Designer.Show()
        Return Designer
    End Function

    ''' <summary>
    ''' The centre of screen tile (i, j), which shows map cell (i + 5, j + 5) until the map scrolls.
    ''' </summary>
    Private Function Tile(ByVal Column As Integer, ByVal Row As Integer) As Point
        ' Example: Tile(10, 5) is pixel (336, 176), the middle of that 32-pixel tile, which with
        ' no scrolling hits map cell (15, 10), as the assertions below expect.
        Return New Point(Column * 32 + 16, Row * 32 + 16)
    End Function

    ''' <summary>
    ''' The move comes first, with no button, so the designer has the pointer position before the
    ''' press; palette hover is read from moves. One GraphicRuns pass follows, so whatever the
    ''' designer does in a pass with the new pointer state has happened before the test reads the
    ''' map.
    ''' </summary>
    Private Sub ClickAt(ByVal Designer As MapDesign, ByVal Button As MouseButtons, ByVal Where As Point)
        Run(Designer, "mapdesign_MouseMove", Designer, Mouse(MouseButtons.None, Where))
        Run(Designer, "mapdesign_MouseDown", Designer, Mouse(Button, Where))
        Run(Designer, "mapdesign_MouseUp", Designer, Mouse(Button, Where))
        Run(Designer, "GraphicRuns")
    End Sub

    Private Function SavedMap(ByVal Name As String) As String
        ' Builds the path "<program folder>\Custom Maps\<name>.omp", where the designer's saves
        ' are expected to appear.
        Return Path.Combine(Application.StartupPath, "Custom Maps", Name & ".omp")
    End Function

    <Fact>
    Public Sub OpensWithTheFrame_LeftClickPaints_RightClickErases_AndTheFrameStays()
        OnUiThread(Sub()
                       Dim Designer As MapDesign = Open(New Driver)
                       ' A fresh map already carries frame code 16 at three far-apart cells,
                       ' including column 1000, well beyond the first screen.
                       Assert.Equal(16, Cell(Designer, 5, 5))
                       Assert.Equal(16, Cell(Designer, 1000, 10))
                       Assert.Equal(16, Cell(Designer, 1005, 16))
                       ' A left click paints the current brush, which is code 1 at the start.
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Assert.Equal(1, Cell(Designer, 15, 10))
                       ' A right click puts the cell back to 0.
                       ClickAt(Designer, MouseButtons.Right, Tile(10, 5))
                       Assert.Equal(0, Cell(Designer, 15, 10))
                       ' Tile (0, 0) falls on frame cell (5, 5), and painting there must leave the
                       ' 16 in place.
                       ClickAt(Designer, MouseButtons.Left, Tile(0, 0))
                       Assert.Equal(16, Cell(Designer, 5, 5))

                       ' Key 2 widens the brush to 3 by 3 cells centred on the click: tile (12, 5)
                       ' is cell (17, 10), so columns 16 to 18 and rows 9 to 11 all get code 1.
                       Press(Designer, Keys.D2)
                       ClickAt(Designer, MouseButtons.Left, Tile(12, 5))
                       For Column As Integer = 16 To 18
                           For Row As Integer = 9 To 11
                               Assert.Equal(1, Cell(Designer, Column, Row))
                           Next
                       Next
                       ' Key 1 returns to a single cell: cell (25, 10) is painted, and its
                       ' neighbour (26, 10) stays empty.
                       Press(Designer, Keys.D1)
                       ClickAt(Designer, MouseButtons.Left, Tile(20, 5))
                       Assert.Equal(1, Cell(Designer, 25, 10))
                       Assert.Equal(0, Cell(Designer, 26, 10))
                   End Sub)
    End Sub

    <Fact>
    Public Sub BlocksAreChosenByKeyOrPalette_AndHoverNamesThem()
        OnUiThread(Sub()
                       Dim Designer As MapDesign = Open(New Driver)
                       ' W selects code 3 as the brush, which is checked by painting cell (15,
                       ' 10).
                       Press(Designer, Keys.W)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Assert.Equal(3, Cell(Designer, 15, 10))

                       ' Palette points are offset from x 992, as they are throughout these tests;
                       ' this one is (1092, 324).
                       Dim PowerUpCell As New Point(992 + 80 + 20, 304 + 20)
                       Run(Designer, "mapdesign_MouseMove", Designer, Mouse(MouseButtons.None, PowerUpCell))
                       ' Hovering sets DescripInt, an index into DescripStrings, and that entry
                       ' must name the powerup block.
                       Assert.Equal("Powerup block", CType(GetField(Designer, "DescripStrings"), String())(GetField(Designer, "DescripInt")))
                       ' Clicking the same point makes code 12 the brush, and the next click
                       ' paints it at (16, 10).
                       ClickAt(Designer, MouseButtons.Left, PowerUpCell)
                       ClickAt(Designer, MouseButtons.Left, Tile(11, 5))
                       Assert.Equal(12, Cell(Designer, 16, 10))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ScrollKeysMoveTheView_AndTheNumberPadSetsTheStep()
        OnUiThread(Sub()
                       Dim Designer As MapDesign = Open(New Driver)
                       ' OSMX is the scroll: screen column i shows map column i + OSMX, so it
                       ' starts at 5, and one D moves it to 6.
                       Press(Designer, Keys.D)
                       Assert.Equal(6, GetField(Designer, "OSMX"))
                       ' After NumPad7 the next D moves two columns, from 6 to 8.
                       Press(Designer, Keys.NumPad7)
                       Press(Designer, Keys.D)
                       Assert.Equal(8, GetField(Designer, "OSMX"))
                       ' From 8, two steps of 2 would reach 4, but the test expects 5 after both
                       ' presses of A.
                       Press(Designer, Keys.A)
                       Press(Designer, Keys.A)
                       Assert.Equal(5, GetField(Designer, "OSMX"))
                       ' The arrow keys scroll too: right, left, left with the step of 2 go 5, 7,
                       ' 5, 3.
                       Press(Designer, Keys.Right)
                       Press(Designer, Keys.Left)
                       Press(Designer, Keys.Left)
                       Assert.Equal(3, GetField(Designer, "OSMX"))
                       ' After NumPad8, one Right moves a single column, from 3 to 4.
                       Press(Designer, Keys.NumPad8)
                       Press(Designer, Keys.Right)
                       Assert.Equal(4, GetField(Designer, "OSMX"))
                       ' With OSMX at 4, tile (10, 5) paints cell 10 + 4 = 14 of row 10.
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Assert.Equal(1, Cell(Designer, 14, 10))

                       ' After five more NumPad7 presses, a single Left leaves OSMX at 1, so tile
                       ' (0, 5) paints cell (1, 10).
                       For Count As Integer = 1 To 5
                           Press(Designer, Keys.NumPad7)
                       Next
                       Press(Designer, Keys.Left)
                       ClickAt(Designer, MouseButtons.Left, Tile(0, 5))
                       Assert.Equal(1, Cell(Designer, 1, 10))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ClearUndoCodesAndThePalettePlace()
        OnUiThread(Sub()
                       Dim Designer As MapDesign = Open(New Driver)
                       ' Cell (15, 10) is painted 1999 times in all, once by ClickAt and then by
                       ' the loop's down-and-up pairs, before cell (16, 10) gets its one paint.
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       For Click As Integer = 2 To 1999
                           Run(Designer, "mapdesign_MouseDown", Designer, Mouse(MouseButtons.Left, Tile(10, 5)))
                           Run(Designer, "mapdesign_MouseUp", Designer, Mouse(MouseButtons.Left, Tile(10, 5)))
                       Next
                       ClickAt(Designer, MouseButtons.Left, Tile(11, 5))
                       ' Control is pressed before Z, so the designer sees the pair as Ctrl+Z. The
                       ' undo must take back only the last paint and leave (15, 10) as it was.
                       Press(Designer, Keys.ControlKey)
                       Press(Designer, Keys.Z)
                       Run(Designer, "mapdesign_KeyUp", Designer, New KeyEventArgs(Keys.Z))
                       Run(Designer, "mapdesign_KeyUp", Designer, New KeyEventArgs(Keys.ControlKey))
                       Assert.Equal(0, Cell(Designer, 16, 10))
                       Assert.Equal(1, Cell(Designer, 15, 10))
                       ' C clears the painted cells but keeps the frame.
                       Press(Designer, Keys.C)
                       Assert.Equal(0, Cell(Designer, 15, 10))
                       Assert.Equal(16, Cell(Designer, 5, 5))

                       ' S turns BlockCheck on, and after one GraphicRuns pass a second S turns it
                       ' off.
                       Press(Designer, Keys.S)
                       Assert.True(GetField(Designer, "BlockCheck"))
                       Run(Designer, "GraphicRuns")
                       Press(Designer, Keys.S)
                       Assert.False(GetField(Designer, "BlockCheck"))

                       ' After W then L, a click sets SpecialLongWidth to 792, the x that palette
                       ' points are offset from; the other tests assume 992.
                       Press(Designer, Keys.W)
                       Press(Designer, Keys.L)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Assert.Equal(792, GetField(Designer, "SpecialLongWidth"))
                       ' A palette point at x 812 now sets BlockBrush to 1.
                       ClickAt(Designer, MouseButtons.Left, New Point(792 + 20, 224 + 20))
                       Assert.Equal(1, GetField(Designer, "BlockBrush"))
                       ' K followed by a click puts the offset back to 992.
                       Press(Designer, Keys.K)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Assert.Equal(992, GetField(Designer, "SpecialLongWidth"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub SavingWritesTheMapToCustomMaps_AndAnEmptyNameSavesNothing()
        OnUiThread(Sub()
                       ' The Driver's timer types this name into the save dialog and presses OK.
                       Dim Driver As New Driver With {.Answer = "t_save"}
                       Dim Designer As MapDesign = Open(Driver)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       Press(Designer, Keys.M)
                       Dim Lines() As String = File.ReadAllLines(SavedMap("t_save"))
                       Assert.Equal(31, Lines.Length)
                       Assert.Equal("1", Lines(10).Split(","c)(15))
                       Assert.Equal("16", Lines(5).Split(","c)(5))

                       Driver.Answer = "t_button"
                       ' The save button at (1018, 26) in the palette saves under the new answer.
                       ClickAt(Designer, MouseButtons.Left, New Point(992 + 26, 26))
                       Assert.True(File.Exists(SavedMap("t_button")))

                       ' The files in Custom Maps are counted before and after saving with an
                       ' empty name, which must write nothing.
                       Dim Before As Integer = Directory.GetFiles(Path.GetDirectoryName(SavedMap("x"))).Length
                       Driver.Answer = ""
                       Press(Designer, Keys.M)
                       Assert.Equal(Before, Directory.GetFiles(Path.GetDirectoryName(SavedMap("x"))).Length)
                       File.Delete(SavedMap("t_save"))
                       File.Delete(SavedMap("t_button"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub OpeningLoadsASavedMap_AndAFileThatCannotBeReadShowsLoadFail()
        OnUiThread(Sub()
                       Dim Driver As New Driver With {.Answer = "t_open"}
                       Dim Designer As MapDesign = Open(Driver)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       ' The map is saved as t_open and then cleared with C, so the 1 at (15, 10)
                       ' can only come back from the file.
                       Press(Designer, Keys.M)
                       Press(Designer, Keys.C)
                       Designer.MapLoading(SavedMap("t_open"))
                       Assert.Equal(1, Cell(Designer, 15, 10))
                       File.Delete(SavedMap("t_open"))

                       Dim Broken As String = Path.Combine(Path.GetTempPath(), "overspeed-broken.omp")
                       ' The second cell of this map, x, is not a number.
                       File.WriteAllText(Broken, "0,x,0," & vbNewLine)
                       Designer.MapLoading(Broken)
                       ' The Driver closes the message or dialog that the failed load opens and
                       ' records its text.
                       Assert.Contains("Load Fail", Driver.Messages)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TestingPlaysTheMapInTheGame_AndEscapeReturnsToTheDesigner()
        OnUiThread(Sub()
                       Dim Driver As New Driver
                       Dim Designer As MapDesign = Open(Driver)
                       ClickAt(Designer, MouseButtons.Left, Tile(10, 5))
                       ' After T, the game form's own OSM, read as Double, must hold the painted 1
                       ' at (15, 10), and the designer is hidden while the game runs.
                       Press(Designer, Keys.T)
                       Dim Game As MapTest = Overspeed.My.MyProject.Forms.MapTest
                       Assert.False(Game.NonStage)
                       Assert.Equal(1.0, Cell(Game, 15, 10))
                       Assert.False(Designer.Visible)

                       ' Escape ends the game: its form is disposed, and the designer is shown
                       ' again.
                       Press(Game, Keys.Escape)
                       Assert.True(Game.IsDisposed)
                       Assert.True(Designer.Visible)

                       ' The pointer stays on the test button while the game runs, as a player's does:
                       ' the window takes the pointer's move before the click.
                       Cursor.Position = Designer.PointToScreen(New Point(992 + 195, 60))
                       Dim Moved As DateTime = DateTime.Now.AddSeconds(0.3)
                       PumpUntil(Function() DateTime.Now > Moved)
                       ' The test button at (1187, 60) saves InstantTest2 and plays it without
                       ' asking for a map, so "Open Map" is not among the messages the Driver
                       ' closed.
                       ClickAt(Designer, MouseButtons.Left, New Point(992 + 195, 60))
                       Assert.True(File.Exists(SavedMap("InstantTest2")))
                       Assert.DoesNotContain("Open Map", Driver.Messages)
                       ' Both InstantTest maps are deleted, so Dispose can remove the emptied
                       ' folder.
                       File.Delete(SavedMap("InstantTest1"))
                       File.Delete(SavedMap("InstantTest2"))
                   End Sub)
    End Sub
End Class
