''' <summary>
''' Drives the main menu form without a user by calling its private mouse and key handlers through
''' reflection and by reading its private fields. Every test runs on the UI thread and pumps
''' messages until the menu's fade state settles. Start shows the default form instance and waits
''' out the opening fade. Hover and Click send synthetic mouse events at button centres taken from
''' the form's rectangle table, and Choose clicks a button, waits for the state to return to zero
''' and checks the new page. The tests cover the start screen, hover feedback, page navigation, and
''' the buttons that open the game and the designer.
''' </summary>
Public Class MenuTests

    ''' <summary>
    ''' Uses the project's default form instance, so the game and designer forms reached later
    ''' through the same default-instance pattern belong to the same application.
    ''' </summary>
    Private Function Start() As MainSelection
        Dim Menu As MainSelection = Overspeed.My.MyProject.Forms.MainSelection
        Menu.Show()
        ' The start-up fade is over only when its timer has stopped and the state slot is back at
        ' zero; handlers run before that point would meet a half-drawn menu.
        PumpUntil(Function() Not Menu.TimerStart.Enabled AndAlso State(Menu) = 0)
        Return Menu
    End Function

    ''' <summary>
    ''' Reads the first slot of the private Trigger array, which the tests treat as the fade state,
    ''' where zero means idle.
    ''' </summary>
    Private Function State(ByVal Menu As MainSelection) As Integer
        Return CType(GetField(Menu, "Trigger"), Integer())(0)
    End Function

    Private Function Page(ByVal Menu As MainSelection) As Integer
        Return GetField(Menu, "CurrentPage")
    End Function

    ''' <summary>
    ''' Indexed as (page, button), with buttons numbered from 1.
    ''' </summary>
    Private Function Centre(ByVal Menu As MainSelection, ByVal OnPage As Integer, ByVal Button As Integer) As Point
        Dim Bounds As Rectangle = CType(GetField(Menu, "AllButtonRectanlge"), Rectangle(,))(OnPage, Button)
        ' Uses integer halves, so a rectangle at X 100 with Width 51 gives a centre X of 100 + 25
        ' = 125.
        Return New Point(Bounds.X + Bounds.Width \ 2, Bounds.Y + Bounds.Height \ 2)
    End Function

    Private Sub Hover(ByVal Menu As MainSelection, ByVal Where As Point)
        Run(Menu, "MainSelection_MouseMove", Menu, Mouse(MouseButtons.None, Where))
    End Sub

    Private Sub Click(ByVal Menu As MainSelection, ByVal Where As Point)
        ' Moves the pointer onto the target first, as a real pointer would, so the form's hovered
        ' button matches the point being clicked.
        Hover(Menu, Where)
        Run(Menu, "MainSelection_MouseClick", Menu, Mouse(MouseButtons.Left, Where))
    End Sub

    ''' <summary>
    ''' Clicks a button that changes the page and waits for the fades to end.
    ''' </summary>
    Private Sub Choose(ByVal Menu As MainSelection, ByVal OnPage As Integer, ByVal Button As Integer, ByVal NextPage As Integer)
        Click(Menu, Centre(Menu, OnPage, Button))
        ' The page switch happens during the fades, so the page is checked only after the state
        ' has returned to zero.
        PumpUntil(Function() State(Menu) = 0)
        Assert.Equal(NextPage, Page(Menu))
    End Sub

    <Fact>
    Public Sub StartFadesInTheFourMainButtons_AndEscapeEndsTheProgram()
        OnUiThread(Sub()
                       Dim Menu As MainSelection = Start()
                       Assert.True(Menu.Visible)
                       Assert.Equal(0, Page(Menu))
                       ' Page 0 has four buttons, and the loop checks that each bitmap matches the
                       ' size of its hit rectangle.
                       Assert.Equal(4, CType(GetField(Menu, "AllButtonMax"), Integer())(0))
                       Dim Images = CType(GetField(Menu, "AllButtonImage"), Bitmap(,))
                       For Button As Integer = 1 To 4
                           Assert.Equal(CType(GetField(Menu, "AllButtonRectanlge"), Rectangle(,))(0, Button).Size, Images(0, Button).Size)
                           ' Alpha 255 at an inner pixel shows the fade-in has finished and the
                           ' button is fully opaque.
                           Assert.Equal(255, Images(0, Button).GetPixel(2, 2).A)
                       Next
                       Run(Menu, "MainSelection_KeyDown", Menu, New KeyEventArgs(Keys.Escape))
                       Assert.True(Menu.IsDisposed)
                   End Sub)
    End Sub

    <Fact>
    Public Sub HoverHighlightsAButton_LeavingDrawsThePageStill_AndFadesIgnoreIt()
        OnUiThread(Sub()
                       Dim Menu As MainSelection = Start()
                       Hover(Menu, Centre(Menu, 0, 2))
                       Assert.Equal(New Point(0, 2), GetField(Menu, "whichButton"))
                       Assert.True(GetField(Menu, "ButtonTouch"))
                       ' Hovering a button sets state 3; leaving it sets state 4, which then runs
                       ' back to 0.
                       Assert.Equal(3, State(Menu))
                       Hover(Menu, New Point(5, 5))
                       Assert.False(GetField(Menu, "ButtonTouch"))
                       Assert.Equal(4, State(Menu))
                       PumpUntil(Function() State(Menu) = 0)

                       Choose(Menu, 0, 2, 1)
                       ' On page 1, hovering button 5 gives state 6, which settles at 5 rather
                       ' than 0.
                       Hover(Menu, Centre(Menu, 1, 5))
                       Assert.Equal(6, State(Menu))
                       PumpUntil(Function() State(Menu) = 5)

                       Click(Menu, Centre(Menu, 1, 12))
                       ' A page-changing click starts state 1, and the hover that follows must not
                       ' replace the clicked button while that fade runs.
                       Assert.Equal(1, State(Menu))
                       Hover(Menu, Centre(Menu, 1, 3))
                       Assert.Equal(New Point(1, 12), GetField(Menu, "whichButton"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ButtonsLeadThroughThePages_AndAClickBesideThemDoesNothing()
        OnUiThread(Sub()
                       Dim Menu As MainSelection = Start()
                       ' Traces every route: page 0 buttons 2, 1 and 3 lead to pages 1, 4 and 3;
                       ' page 1 button 11 leads to page 2 and button 12 back to 0; page 2 button
                       ' 11 returns to page 1 and button 12 to page 0.
                       Choose(Menu, 0, 2, 1)
                       Choose(Menu, 1, 11, 2)
                       Choose(Menu, 2, 11, 1)
                       Choose(Menu, 1, 12, 0)
                       Choose(Menu, 0, 1, 4)
                       Choose(Menu, 4, 1, 0)
                       Choose(Menu, 0, 3, 3)
                       Choose(Menu, 3, 1, 0)
                       Choose(Menu, 0, 2, 1)
                       Choose(Menu, 1, 11, 2)
                       Choose(Menu, 2, 12, 0)

                       Hover(Menu, New Point(5, 5))
                       PumpUntil(Function() State(Menu) = 0)
                       ' The point (5, 5) lies outside every button, so the click leaves both the
                       ' state and the page at zero.
                       Click(Menu, New Point(5, 5))
                       Assert.Equal(0, State(Menu))
                       Assert.Equal(0, Page(Menu))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AStageButtonOpensTheGameOnItsStage()
        OnUiThread(Sub()
                       Dim Menu As MainSelection = Start()
                       Choose(Menu, 0, 2, 1)
                       Choose(Menu, 1, 11, 2)
                       Dim Driver As New Driver
                       ' The game reads the stage beside the running program, which is the test host here.
                       Dim Stages As String = Path.Combine(Application.StartupPath, "Stage")
                       Directory.CreateDirectory(Stages)
                       File.Copy(Path.Combine(Path.GetDirectoryName(GetType(MapTest).Assembly.Location), "Stage", "Stage13.omp"), Path.Combine(Stages, "Stage13.omp"), True)
                       ' Page 2 button 3 loads stage 13 inside the click handler, so the copied
                       ' folder can be deleted straight afterwards.
                       Click(Menu, Centre(Menu, 2, 3))
                       Directory.Delete(Stages, True)
                       Dim Game As MapTest = Overspeed.My.MyProject.Forms.MapTest
                       Assert.True(Game.NonStage)
                       Assert.Equal(13, Game.StagePubInt)
                       ' A value of 16 at cell (5, 5) shows that the stage data was actually read
                       ' into the game.
                       Assert.Equal(16.0, Cell(Game, 5, 5))
                       Assert.True(Menu.IsDisposed)
                       Assert.Empty(Driver.Messages)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheDesignerButtonOpensTheDesigner()
        OnUiThread(Sub()
                       Dim Menu As MainSelection = Start()
                       Dim Driver As New Driver
                       ' Page 0 button 4 opens the designer directly, with no page fade first.
                       Click(Menu, Centre(Menu, 0, 4))
                       Dim Designer As MapDesign = Overspeed.My.MyProject.Forms.MapDesign
                       Assert.True(Designer.Visible)
                       Assert.Equal(16, Cell(Designer, 5, 5))
                       Assert.True(Menu.IsDisposed)
                   End Sub)
    End Sub
End Class
