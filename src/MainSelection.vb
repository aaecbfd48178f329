' Drives a menu form whose pages are sets of image buttons cut from larger pictures, with hover
' highlights and animated page changes. A one-time start tick lays out each page's button
' rectangles, images and hit regions. After that, the mouse handlers find the button under the
' pointer and either start a highlight or act on a click through ButtonGoes. Fade stores a state
' number in Trigger(0) and resets the frame counter in Countnumber(0). Each MainTimer tick then
' redraws the current page for that state into a back buffer, and DrawFinish copies the buffer to
' the form. Clicks play sounds opened under MCI aliases at load, switch pages through a fade-out
' that hands off to a fade-in, or show other forms.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class MainSelection
    Public StagePubInt As Integer

#Region "Sound and Resources"
    Private DataTest As Integer
    ''' <summary>
    ''' When Test is True, the start tick skips building the layout and only shows the form.
    ''' </summary>
    Dim Test As Boolean = False
    ''' <summary>
    ''' ANSI MCI entry point; every call here passes a command string with no return buffer and
    ''' keeps the result only in retVal.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" ( _
        ByVal lpstrCommand As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpstrReturnString As String, _
        ByVal uReturnLength As Integer, _
        ByVal hwndCallback As IntPtr) As Integer

    Private Declare Function PtInRegion Lib "gdi32" ( _
        ByVal hRgn As IntPtr, ByVal x As Integer, ByVal y As Integer) _
        As Integer

#End Region

    Dim filePath As String
    Dim retVal As Long
    ''' <summary>
    ''' Tick counter that MainTimertick keeps between 1 and 100000.
    ''' </summary>
    Dim timercount As Integer
    Dim MouseX As Integer
    Dim MouseY As Integer
    ''' <summary>
    ''' Element 0 is the animation state read by MainTimertick: 0 idle, 1 fade-out, 2 fade-in, 3
    ''' pulse, 4 still redraw, 5 colour cycle, 6 red flash. Only Fade assigns it.
    ''' </summary>
    Dim Trigger(50) As Integer
    ''' <summary>
    ''' Element 0 counts frames of the current state. Fade resets it to 0, and each state raises it
    ''' by one per tick, except state 4, which also uses it as its loop index.
    ''' </summary>
    Dim Countnumber(50) As Integer

    Private tempImage As Image
    ''' <summary>
    ''' Target page of a fade-out, read only when state 1 ends.
    ''' </summary>
    Private NextPage As Integer
    Private polygonPoint() As Point = New Point() {New Point(32, 19), New Point(188, 19), New Point(166, 65), New Point(10, 65)}
    Private AnotherPolygonPoint() As Point = New Point() {New Point(0, 0), New Point(70, -10), New Point(50, 30), New Point(-5, 20)}
    ''' <summary>
    ''' Union of the current page's button outlines, tested before the per-button regions so most
    ''' points outside any button are rejected with one test.
    ''' </summary>
    Private ButtonRegion As Region
    ''' <summary>
    ''' True while the pointer is over a button; a click acts only then.
    ''' </summary>
    Private ButtonTouch As Boolean = False
    ''' <summary>
    ''' X is the page and Y the button number of the hovered button. Buttons are numbered from 1, so
    ''' the empty Point (0, 0) means no button.
    ''' </summary>
    Private whichButton As Point
    ''' <summary>
    ''' Indexed by page, then button; slot 0 of each page never holds a button. Each image has its
    ''' rectangle's size, because GetImage sizes it from that rectangle.
    ''' </summary>
    Private AllButtonImage(10, 20) As Bitmap
    Private AllButtonRectanlge(10, 20) As Rectangle
    ''' <summary>
    ''' Hit regions for every button, built once at start from the same outlines as ButtonRegion.
    ''' </summary>
    Private AllButtonRegion(10, 20) As Region
    ''' <summary>
    ''' Button count per page. Pages 5 to 10 stay 0, so loops over them do nothing.
    ''' </summary>
    Private AllButtonMax(10) As Integer
    Private CurrentPage As Integer
    Private MainPath As New System.Drawing.Drawing2D.GraphicsPath
    ''' <summary>
    ''' Target of all frame drawing: a form graphics at start, then, after the first DrawFinish, a
    ''' graphics on BGB.
    ''' </summary>
    Private MainGraphics As Graphics
    ''' <summary>
    ''' Back buffer for one frame; DrawFinish copies it to the form in one draw, so a frame appears
    ''' whole.
    ''' </summary>
    Private BGB As New Bitmap(640, 460)
    ''' <summary>
    ''' Graphics on the form itself, used only to copy BGB onto the screen.
    ''' </summary>
    Private BGG As Graphics

    Private Sub MainSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form stays hidden until the start tick has laid out the pages.
        Me.Hide()
        Me.Icon = My.Resources.test1
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_0116.wav")
        ' Each sound is opened once under an alias, so later commands can seek and play it by
        ' name. The quotes keep a path with spaces as one MCI argument.
        retVal = mciSendString("open " & ControlChars.Quote & filePath & ControlChars.Quote _
            & " type mpegvideo alias ClickSound", vbNullString, 0, 0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X5_00424.wav")
        retVal = mciSendString("open " & ControlChars.Quote & filePath & ControlChars.Quote _
            & " type mpegvideo alias ClickSoundSpecial", vbNullString, 0, 0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_00644.wav")
        retVal = mciSendString("open " & ControlChars.Quote & filePath & ControlChars.Quote _
            & " type mpegvideo alias ClickSoundUltraSpecial", vbNullString, 0, 0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\ROCK_X6_00673.wav")
        retVal = mciSendString("open " & ControlChars.Quote & filePath & ControlChars.Quote _
            & " type mpegvideo alias ClickSoundBasic", vbNullString, 0, 0)
        filePath = System.IO.Path.Combine(Application.StartupPath, "SFX\74.wav")
        retVal = mciSendString("open " & ControlChars.Quote & filePath & ControlChars.Quote _
            & " type mpegvideo alias SelectMove", vbNullString, 0, 0)

    End Sub


    ''' <summary>
    ''' Returns a new bitmap the size of the source, drawn through a diagonal colour matrix. The
    ''' argument is not changed. Factors below 0 clamp that channel to black. For example, alpha 0.5
    ''' draws the image at half opacity.
    ''' </summary>
    Private Function changeBrightness(ByVal sourceImage As Image, ByVal red As Single, ByVal green As Single, _
                                         ByVal blue As Single, ByVal alpha As Single) As Image

        Dim colorMatrix As ColorMatrix
        Dim graphic_F As Graphics
        Dim imageHeight As Integer

        ' Each diagonal factor scales its own channel. The zero off-diagonal entries keep channels
        ' from mixing, and the zero fifth row adds no offset, so red 0 with green, blue and alpha
        ' 1 gives the image with its red removed.
        colorMatrix = New ColorMatrix( _
             New Single()() _
             { _
                New Single() {red, 0, 0, 0, 0}, _
                New Single() {0, green, 0, 0, 0}, _
                New Single() {0, 0, blue, 0, 0}, _
                New Single() {0, 0, 0, alpha, 0}, _
                New Single() {0, 0, 0, 0, 1} _
             })
        Dim imageAttributes As ImageAttributes = New ImageAttributes()
        ' Rect is the source's own pixel bounds, so the destination has the same size and the copy
        ' is 1:1.
        Dim Rect As Rectangle = Rectangle.Round(sourceImage.GetBounds(GraphicsUnit.Pixel))
        Dim Bitmap_F As Bitmap
        Dim imageWidth As Integer

        imageAttributes.SetColorMatrix(colorMatrix)

        imageWidth = sourceImage.Width
        imageHeight = sourceImage.Height

        Bitmap_F = New Bitmap(imageWidth, imageHeight)
        graphic_F = Graphics.FromImage(Bitmap_F)

        ' The source rectangle (0, 0, width, height) covers the whole image, and the attributes
        ' apply the matrix to every pixel as it is drawn.
        graphic_F.DrawImage(sourceImage, Rect, 0, 0, imageWidth, imageHeight, GraphicsUnit.Pixel, imageAttributes)
        graphic_F.Dispose()
        imageAttributes.Dispose()

        ' The caller owns the returned bitmap; MainTimertick disposes each one right after drawing
        ' it.
        Return Bitmap_F
    End Function

    ''' <summary>
    ''' Runs one animation frame per tick for the state in Trigger(0): it clears the frame, redraws
    ''' every button of the page with the state's effect, and ends with DrawFinish. States 1, 2, 4
    ''' and 6 end by calling Fade to move on; states 3 and 5 repeat until the mouse handlers change
    ''' the state.
    ''' </summary>
    Private Sub MainTimertick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainTimer.Tick

        ' Wraps back to 1, so the counter never overflows.
        If timercount < 100000 Then
            timercount = timercount + 1
        Else
            timercount = 1
        End If
        ' State 0 is idle: nothing is drawn until Fade sets a state.
        If Trigger(0) > 0 And timercount Mod 1 = 0 Then
            Dim TimeLimit As Integer
            ' TimeLimit is the length in ticks of one run or cycle of the state. State 4 leaves it
            ' at 0 and never reads it.
            Select Case Trigger(0)
                Case 1, 2
                    TimeLimit = 10
                Case 3
                    TimeLimit = 100
                Case 5, 6
                    TimeLimit = 30
            End Select

            Select Case Trigger(0)
                Case 1
                    Countnumber(0) += 1
                    ' With TimeLimit 10, counts 1 to 9 give alpha 0.9 down to 0.1. On the 10th
                    ' tick the page is gone and the fade-in of NextPage starts.
                    If Countnumber(0) < TimeLimit Then
                        MainGraphics.Clear(Me.BackColor)
                        Dim ButtonIndex As Integer

                        For ButtonIndex = 1 To AllButtonMax(CurrentPage)
                            tempImage = changeBrightness(AllButtonImage(CurrentPage, ButtonIndex), 1, 1, 1, (TimeLimit - Countnumber(0)) / TimeLimit)
                            MainGraphics.DrawImage(tempImage, AllButtonRectanlge(CurrentPage, ButtonIndex))
                            tempImage.Dispose()
                        Next
                        DrawFinish()
                    Else
                        ' CurrentPage still names the old page during the fade-out. Fade(2)
                        ' switches it to NextPage.
                        MainGraphics.Clear(Me.BackColor)
                        Fade(2, NextPage)
                    End If
                ' Fade-in: counts 1 to 9 give alpha 0.1 to 0.9. On the 10th tick, Fade(0) returns
                ' to idle on the same page.
                Case 2
                    Countnumber(0) += 1

                    If Countnumber(0) < TimeLimit Then
                        MainGraphics.Clear(Me.BackColor)
                        Dim ButtonIndex As Integer
                        For ButtonIndex = 1 To AllButtonMax(CurrentPage)
                            tempImage = changeBrightness(AllButtonImage(CurrentPage, ButtonIndex), 1, 1, 1, Countnumber(0) / TimeLimit)
                            ' Drawn at native size from the rectangle's corner, which matches the
                            ' rectangle because each image is cut to that size.
                            MainGraphics.DrawImage(tempImage, AllButtonRectanlge(CurrentPage, ButtonIndex).Location)
                            tempImage.Dispose()

                        Next
                        DrawFinish()
                    Else
                        Fade(0, CurrentPage)
                    End If
                Case 3

                    ' Pulse on the hovered button. 100000 is a multiple of TimeLimit 100, so
                    ' wrapping from 100000 to 1 steps the phase from 1 to 2, like any other tick.
                    If Countnumber(0) < 100000 Then
                        Countnumber(0) += 1
                    Else
                        Countnumber(0) = 1
                    End If
                    MainGraphics.Clear(Me.BackColor)
                    Dim ButtonIndex As Integer
                    ' Loops over whichButton's page, which MouseMove sets to CurrentPage. Only the
                    ' hovered button gets the effect; the rest are drawn plain.
                    For ButtonIndex = 1 To AllButtonMax(whichButton.X)
                        Select Case ButtonIndex
                            Case whichButton.Y
                                Dim Source As Image = AllButtonImage(whichButton.X, ButtonIndex)
                                ' Phase runs 1 to 100. From 1 to 50 alpha falls from 0.99 to
                                ' 0.5, and from 51 to 100 it climbs back from 0.5 to 1.0.
                                Dim Phase As Integer = Countnumber(0) Mod TimeLimit + 1
                                Select Case Phase
                                    Case 1 To TimeLimit \ 2
                                        tempImage = changeBrightness(Source, 1, 1, 1, 1 - (Phase / TimeLimit))
                                    Case (TimeLimit \ 2) + 1 To TimeLimit
                                        tempImage = changeBrightness(Source, 1, 1, 1, 1 - ((TimeLimit + 1 - Phase) / TimeLimit))
                                End Select
                                MainGraphics.DrawImage(tempImage, AllButtonRectanlge(whichButton.X, whichButton.Y))
                                tempImage.Dispose()
                            Case Else
                                MainGraphics.DrawImage(AllButtonImage(whichButton.X, ButtonIndex), AllButtonRectanlge(whichButton.X, ButtonIndex))
                        End Select
                    Next
                    DrawFinish()
                Case 4
                    ' Still redraw: Fade reset the counter to 0, so this makes it 1. It then
                    ' serves as the button index, drawing buttons 1 to AllButtonMax at full
                    ' opacity in one tick before Fade(0) returns to idle.
                    Countnumber(0) += 1

                    MainGraphics.Clear(Me.BackColor)

                    Do While Countnumber(0) <= AllButtonMax(CurrentPage)
                        MainGraphics.DrawImage(AllButtonImage(CurrentPage, Countnumber(0)), AllButtonRectanlge(CurrentPage, Countnumber(0)))
                        Countnumber(0) += 1
                    Loop
                    DrawFinish()
                    Fade(0, CurrentPage)

                ' Colour cycle on the hovered button; it loops until the pointer leaves or reaches
                ' another button.
                Case 5
                    If Countnumber(0) < 100000 Then
                        Countnumber(0) += 1
                    Else
                        Countnumber(0) = 1
                    End If
                    MainGraphics.Clear(Me.BackColor)
                    Dim ButtonIndex As Integer
                    For ButtonIndex = 1 To AllButtonMax(whichButton.X)
                        Select Case ButtonIndex
                            Case whichButton.Y
                                Dim Source As Image = AllButtonImage(whichButton.X, ButtonIndex)
                                ' With TimeLimit 30 the bands are 5 ticks wide, with edges at 5,
                                ' 10, 15, 20, 25 and 30. Each band ramps one channel while the
                                ' others stay fixed. For example, Phase 3 gives red 0 and
                                ' green 1 - 2*3/10 = 0.4.
                                Dim Phase As Integer = Countnumber(0) Mod TimeLimit + 1
                                Select Case Phase
                                    Case 1 To TimeLimit \ 3 \ 2
                                        tempImage = changeBrightness(Source, 0, 1 - 2 * (Phase / (TimeLimit \ 3)), 1, 1)
                                    Case (TimeLimit \ 3 \ 2) + 1 To TimeLimit \ 3
                                        tempImage = changeBrightness(Source, 1 + (2 * (Phase - TimeLimit \ 3) / (TimeLimit \ 3)), 0, 1, 1)
                                    Case (TimeLimit \ 3) + 1 To TimeLimit \ 2
                                        tempImage = changeBrightness(Source, 1, 0, 1 - 2 * ((Phase - TimeLimit \ 3) / (TimeLimit \ 3)), 1)
                                    Case (TimeLimit \ 2) + 1 To TimeLimit \ 6 * 4
                                        tempImage = changeBrightness(Source, 1, 1 - (2 * (TimeLimit \ 3 + 1 - (Phase - TimeLimit \ 3)) / (TimeLimit \ 3)), 0, 1)
                                    Case (TimeLimit \ 6 * 4) + 1 To TimeLimit \ 6 * 5
                                        tempImage = changeBrightness(Source, 1 - 2 * ((Phase - TimeLimit \ 3 * 2) / (TimeLimit \ 3)), 1, 0, 1)
                                    Case (TimeLimit \ 6 * 5) + 1 To TimeLimit
                                        tempImage = changeBrightness(Source, 0, 1, 1 - 2 * (TimeLimit \ 3 + 1 - (Phase - TimeLimit \ 3 * 2)) / (TimeLimit \ 3), 1)
                                End Select

                                MainGraphics.DrawImage(tempImage, AllButtonRectanlge(whichButton.X, whichButton.Y))
                                tempImage.Dispose()

                            Case Else
                                MainGraphics.DrawImage(AllButtonImage(whichButton.X, ButtonIndex), AllButtonRectanlge(whichButton.X, ButtonIndex))
                        End Select
                    Next
                    DrawFinish()
                Case 6
                    ' Red flash: TimeLimit \ 3 is 10, so counts 1 to 5 give number 2 to 6 and red
                    ' factors 0.6, 0.4, 0.2, 0 and -0.2. After the 5th tick, Fade(5) starts the
                    ' colour cycle.
                    Countnumber(0) += 1

                    MainGraphics.Clear(Me.BackColor)
                    Dim ButtonIndex As Integer
                    For ButtonIndex = 1 To AllButtonMax(whichButton.X)
                        Select Case ButtonIndex
                            Case whichButton.Y
                                Dim Source As Image = AllButtonImage(whichButton.X, ButtonIndex)
                                Dim number As Integer = Countnumber(0) Mod TimeLimit + 1
                                tempImage = changeBrightness(Source, 1 - 2 * (number / (TimeLimit \ 3)), 1, 1, 1)
                                MainGraphics.DrawImage(tempImage, AllButtonRectanlge(whichButton.X, whichButton.Y))
                                tempImage.Dispose()
                            Case Else
                                MainGraphics.DrawImage(AllButtonImage(whichButton.X, ButtonIndex), AllButtonRectanlge(whichButton.X, ButtonIndex))
                        End Select
                    Next
                    DrawFinish()
                    If Countnumber(0) >= TimeLimit \ 3 \ 2 Then
                        Fade(5, CurrentPage)
                    End If
            End Select


        End If

    End Sub

    ''' <summary>
    ''' Finds the button of the current page under the pointer. Entering one plays SelectMove and
    ''' starts its highlight (the red flash and colour cycle on the stage pages, the pulse
    ''' elsewhere); leaving every button draws the page still. Nothing changes during a fade.
    ''' </summary>
    Private Sub MainSelection_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        MouseX = e.X
        MouseY = e.Y
        ' Hit tests wait until the start tick has built the regions and turned TimerStart off.
        ' They are also skipped during fades 1 and 2, so the page being replaced cannot be
        ' highlighted.
        If TimerStart.Enabled = False And Trigger(0) <> 1 And Trigger(0) <> 2 Then
            Dim TouchPoint As New Point()
            ' If button regions overlap, the highest-numbered button under the pointer wins,
            ' because later matches overwrite TouchPoint.
            If ButtonRegion.IsVisible(MouseX, MouseY) Then
                For Counter = 1 To AllButtonMax(CurrentPage)
                    If AllButtonRegion(CurrentPage, Counter).IsVisible(MouseX, MouseY) Then
                        TouchPoint = New Point(CurrentPage, Counter)
                    End If
                Next
            End If
            If TouchPoint <> New Point() Then
                ' Staying on the same button changes nothing, so the running highlight is not
                ' restarted on every move.
                If TouchPoint <> whichButton Then
                    whichButton = TouchPoint
                    ButtonTouch = True
                    retVal = mciSendString("seek SelectMove to start", vbNullString, 0, 0)
                    retVal = mciSendString("play SelectMove", vbNullString, 0, 0)
                    ' Pages 1 and 2 start with the red flash, which then turns into the colour
                    ' cycle; other pages get the pulse.
                    If CurrentPage = 1 Or CurrentPage = 2 Then
                        Fade(6, CurrentPage)
                    Else
                        Fade(3, CurrentPage)
                    End If
                End If
            ElseIf ButtonTouch = True Then
                ButtonTouch = False
                whichButton = TouchPoint
                Fade(4, CurrentPage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click acts only when idle or highlighting (states 0, 3, 5, 6), never during a fade or the
    ''' still redraw, and only while a button is hovered.
    ''' </summary>
    Private Sub MainSelection_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        Dim TempPoint As New Point()
        If TimerStart.Enabled = False Then
            If Trigger(0) = 6 Or Trigger(0) = 5 Or Trigger(0) = 3 Or Trigger(0) = 0 Then
                If ButtonTouch = True Then
                    If whichButton <> TempPoint Then
                        ButtonGoes(whichButton)

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-time setup on the first TimerStart tick; the timer then turns itself off and the form is
    ''' shown.
    ''' </summary>
    Private Sub TimerStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStart.Tick
        ' Both start as form graphics. DrawFinish later swaps MainGraphics for one on BGB.
        MainGraphics = Me.CreateGraphics()
        BGG = Me.CreateGraphics()
        If Test = False Then
            ' ButtonLocation must run first, because the regions are built from the rectangles and
            ' image sizes it sets.
            ButtonLocation()
            Dim i, j As Integer
            ' AllButtonMax has 11 entries; pages with a count of 0 add no regions.
            For i = 0 To AllButtonMax.Count - 1
                For j = 1 To AllButtonMax(i)
                    Dim Region As New GraphicsPath
                    DrawRegion(Region, New Point(i, j))

                    AllButtonRegion(i, j) = New Region(Region)

                Next

            Next

            ' Until this sets Trigger(0) to 2, MainTimer ticks draw nothing, so the first page
            ' fades in only once the layout exists.
            Fade(2, 0)
            ButtonChange(0)
        End If

        TimerStart.Enabled = False
        Me.Show()
    End Sub
    ''' <summary>
    ''' Makes Page the current page and rebuilds ButtonRegion as the union of all of its
    ''' button outlines.
    ''' </summary>
    Private Sub ButtonChange(ByVal Page As Integer)
        MainPath = New System.Drawing.Drawing2D.GraphicsPath
        CurrentPage = Page

        For Counter = 1 To AllButtonMax(Page)
            DrawRegion(MainPath, New Point(Page, Counter))
        Next
        ButtonRegion = New Region(MainPath)
        ' The clear and outline go to MainGraphics, which after the first DrawFinish is the back
        ' buffer, so they appear with the next copied frame.
        MainGraphics.Clear(Me.BackColor)

        MainGraphics.DrawPath(Pens.Black, MainPath)
    End Sub

    ''' <summary>
    ''' Acts on a clicked button given as (page, button). On page 0, buttons open page 4, page 1 or
    ''' page 3, or show MapDesign. Stage buttons on pages 1 and 2 set MapTest's fields and show it,
    ''' buttons 11 and 12 there move between pages 1, 2 and 0, and any click on pages 3 and 4
    ''' returns to page 0. Each page change goes through Fade(1, target), a fade-out first.
    ''' </summary>
    Public Sub ButtonGoes(ByVal Button As Point)

        Select Case Button.X
            Case 0
                Select Case Button.Y
                    Case 1
                        Fade(1, 4)
                        retVal = mciSendString("seek ClickSoundSpecial to start", vbNullString, 0, 0)
                        retVal = mciSendString("play ClickSoundSpecial", vbNullString, 0, 0)
                    Case 2
                        retVal = mciSendString("seek ClickSoundUltraSpecial to start", vbNullString, 0, 0)
                        retVal = mciSendString("play ClickSoundUltraSpecial", vbNullString, 0, 0)
                        Fade(1, 1)
                    Case 3
                        Fade(1, 3)
                        retVal = mciSendString("seek ClickSoundSpecial to start", vbNullString, 0, 0)
                        retVal = mciSendString("play ClickSoundSpecial", vbNullString, 0, 0)
                    Case 4
                        retVal = mciSendString("seek ClickSoundBasic to start", vbNullString, 0, 0)
                        retVal = mciSendString("play ClickSoundBasic", vbNullString, 0, 0)
                        MapDesign.Show()
                End Select
            Case 1
                ' Case i matches only on the pass where i equals Button.Y, so buttons 1 to 10 map
                ' to stages 1 to 10.
                For i = 1 To 10
                    Select Case Button.Y
                        Case i
                            MapTest.NonStage = True
                            MapTest.StagePubInt = i
                            retVal = mciSendString("seek ClickSoundBasic to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSoundBasic", vbNullString, 0, 0)
                            MapTest.Show()
                        Case 11
                            Fade(1, 2)
                            retVal = mciSendString("seek ClickSoundSpecial to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSoundSpecial", vbNullString, 0, 0)
                        Case 12
                            retVal = mciSendString("seek ClickSound to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSound", vbNullString, 0, 0)
                            Fade(1, 0)
                    End Select
                Next
            Case 2
                ' Here i + 10 maps buttons 1 to 10 to stages 11 to 20. The pass with i = 0 never
                ' matches, since buttons are numbered from 1.
                For i = 0 To 10
                    Select Case Button.Y
                        Case i
                            MapTest.NonStage = True
                            MapTest.StagePubInt = i + 10
                            retVal = mciSendString("seek ClickSoundBasic to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSoundBasic", vbNullString, 0, 0)
                            MapTest.Show()
                        Case 11
                            Fade(1, 1)
                            retVal = mciSendString("seek ClickSoundSpecial to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSoundSpecial", vbNullString, 0, 0)
                        Case 12
                            retVal = mciSendString("seek ClickSound to start", vbNullString, 0, 0)
                            retVal = mciSendString("play ClickSound", vbNullString, 0, 0)
                            Fade(1, 0)
                    End Select
                Next
            Case 3

                Fade(1, 0)
            Case 4

                Fade(1, 0)

        End Select
    End Sub

    ''' <summary>
    ''' Adds the outline of button (page, button) to Path as one more polygon figure, so repeated
    ''' calls build a path holding every outline of a page.
    ''' </summary>
    Public Sub DrawRegion(ByVal Path As Drawing2D.GraphicsPath, ByVal Point As Point)
        Path.AddPolygon(PutRectangle(AllButtonRectanlge(Point.X, Point.Y).Location, AllButtonImage(Point.X, Point.Y).Size))
    End Sub

    ''' <summary>
    ''' The outline of one button: the four corners of the rectangle at Location of that Size.
    ''' </summary>
    Private Function PutRectangle(ByVal Location As Point, ByVal Size As Size) As Point()
        Return New Point() {Location, New Point(Location.X + Size.Width, Location.Y), _
            New Point(Location.X + Size.Width, Location.Y + Size.Height), New Point(Location.X, Location.Y + Size.Height)}
    End Function

    ''' <summary>
    ''' Cuts a button's picture out of a larger source. The rectangle of the button's size at
    ''' ToPoint in the source is copied to (0, 0) of a new bitmap of that size. Pages 0 to 2 share
    ''' the image of ImageSource's MainUI; pages 3 and 4 take the top-left part of their own
    ''' resource image.
    ''' </summary>
    Public Function GetImage(ByVal Button As Point) As Bitmap

        Dim LayoutNumber As Integer = 0
        Dim BitmapSize As Size
        Dim FromPoint, ToPoint As Point
        Dim btmImage As Image
        Dim Bitmap_F As Bitmap
        Dim graphic_F As Graphics

        Select Case Button.X
            Case 0
                btmImage = My.Forms.ImageSource.MainUI.Image
                LayoutNumber = 1
                FromPoint = New Point(0, 0)
                BitmapSize = AllButtonRectanlge(Button.X, Button.Y).Size
                Select Case Button.Y
                    Case 1
                        ToPoint = New Point(0, 0 + (20 - 10))
                    Case 2
                        ToPoint = New Point(0, 0 + (150 - 20))
                    Case 3
                        ToPoint = New Point(0, 0 + 181)
                    Case 4
                        ToPoint = New Point(0 + ((400 + 25) - 200), 0 + (160 - 25))
                End Select

            Case 1

                btmImage = My.Forms.ImageSource.MainUI.Image
                LayoutNumber = 1
                FromPoint = New Point(0, 0)
                BitmapSize = AllButtonRectanlge(Button.X, Button.Y).Size
                Select Case Button.Y
                    Case 1, 2, 3, 4
                        ' Source rows are 60 pixels apart from y 222. For example, button 3 gives
                        ' (-2, 225 + 120 - 3) = (-2, 342).
                        ToPoint = New Point(0 - 2, 0 + ((225 + (60 * (Button.Y - 1))) - 3))
                    Case 5, 6, 7, 8
                        ToPoint = New Point(0 + 126, 0 + ((225 + (60 * (Button.Y - 5))) - 3))
                    Case 9
                        ToPoint = New Point(0 + 254, 0 + (225 - 3))
                    Case 10
                        ToPoint = New Point(0 + 254, 0 + (285 - 3))
                    Case 11
                        ToPoint = New Point(0 + 590 - 18, 0 + (162 - 20))
                    Case 12
                        ToPoint = New Point(0 + 590 - 18, 0 + (32 - 20))
                End Select

            Case 2
                btmImage = My.Forms.ImageSource.MainUI.Image
                LayoutNumber = 1
                FromPoint = New Point(0, 0)
                BitmapSize = AllButtonRectanlge(Button.X, Button.Y).Size
                Select Case Button.Y
                    Case 1, 2
                        ' Continues the third source column below page 1's buttons 9 and 10 (y 222
                        ' and 282): button 1 gives y 282 + 60 = 342, and button 2 gives 402.
                        ToPoint = New Point(0 + 254, 0 + ((285 - 3) + (60 * (Button.Y - 0))))
                    Case 3, 4, 5, 6
                        ToPoint = New Point(0 + 415, 0 + ((225 - 3) + (60 * (Button.Y - 3))))
                    Case 7, 8, 9, 10
                        ToPoint = New Point(0 + 575, 0 + ((225 - 3) + (60 * (Button.Y - 7))))
                    Case 11
                        ToPoint = New Point(0 + 572, 0 + 64 + 12)
                    Case 12
                        ToPoint = New Point(0 + 590 - 18, 0 + (32 - 20))
                End Select
            Case 3
                btmImage = My.Resources.Instructions
                LayoutNumber = 1
                FromPoint = New Point(0, 0)
                BitmapSize = AllButtonRectanlge(Button.X, Button.Y).Size
                ToPoint = New Point(0, 0)
            Case 4
                btmImage = My.Resources.mlgcredits
                LayoutNumber = 1
                FromPoint = New Point(0, 0)
                BitmapSize = AllButtonRectanlge(Button.X, Button.Y).Size
                ToPoint = New Point(0, 0)
        End Select

        Bitmap_F = New Bitmap(BitmapSize.Width, BitmapSize.Height)

        graphic_F = Graphics.FromImage(Bitmap_F)

        ' Every page above sets LayoutNumber 1, so only the first branch draws.
        Select Case LayoutNumber
            Case 1
                ' In this DrawImage overload the first rectangle is the destination and the second
                ' the source: FromPoint places the piece, ToPoint picks it.
                graphic_F.DrawImage(btmImage, New Rectangle(FromPoint, BitmapSize), New Rectangle(ToPoint, BitmapSize), GraphicsUnit.Pixel)
            Case 2

        End Select
        Return Bitmap_F

    End Function

    ''' <summary>
    ''' Sets each page's button count, sizes and positions, then cuts every image. Sizes must be set
    ''' before the GetImage loop, which reads them. Buttons are centred on x 320 or on two columns
    ''' at x 190 and 450, with rows 50 pixels apart from y 50.
    ''' </summary>
    Private Sub ButtonLocation()

        'Main Menu
        AllButtonMax(0) = 4
        AllButtonRectanlge(0, 1).Size = New Size(510, 115)
        AllButtonRectanlge(0, 2).Size = New Size(73, 30)
        AllButtonRectanlge(0, 3).Size = New Size(180, 27)
        AllButtonRectanlge(0, 4).Size = New Size(185, 27)
        ' The / divide gives a Double that is rounded into the Point. For example, button 1 is 510
        ' wide, so it sits at x = 320 - 255 = 65.
        AllButtonRectanlge(0, 1).Location = New Point(320 - AllButtonRectanlge(0, 1).Width / 2, 50)
        AllButtonRectanlge(0, 2).Location = New Point(320 - AllButtonRectanlge(0, 2).Width / 2, 270)
        AllButtonRectanlge(0, 3).Location = New Point(320 - AllButtonRectanlge(0, 3).Width / 2, 270 + 40)
        AllButtonRectanlge(0, 4).Location = New Point(322 - AllButtonRectanlge(0, 4).Width / 2, 270 + 40 + 43)

        AllButtonMax(1) = 12

        For Count = 1 To 9
            AllButtonRectanlge(1, Count).Size = New Size(125, 45)
        Next
        AllButtonRectanlge(1, 10).Size = New Size(145, 45)
        AllButtonRectanlge(1, 11).Size = New Size(90, 35)
        AllButtonRectanlge(1, 12).Size = New Size(188, 35)

        For Count = 1 To 5
            ' For example, button 3 is 125 wide: x = 190 - 62.5 = 127.5, rounded to 128, and y =
            ' 50 + 2 * 50 = 150.
            AllButtonRectanlge(1, Count).Location = New Point(190 - AllButtonRectanlge(1, Count).Width / 2, 50 + ((Count - 1) * 50))
        Next
        For Count = 6 To 10
            AllButtonRectanlge(1, Count).Location = New Point(450 - AllButtonRectanlge(1, Count).Width / 2, 50 + ((Count - 6) * 50))
        Next
        AllButtonRectanlge(1, 11).Location = New Point(320 + 20, 300 + 30)
        ' Placed from the bottom of the form at Height - 70 + 15, so it uses the form's height at
        ' the time of the start tick.
        AllButtonRectanlge(1, 12).Location = New Point(20, Me.Height - AllButtonRectanlge(1, 12).Height * 2 + 15)

        AllButtonMax(2) = 12
        For Count = 1 To 10
            AllButtonRectanlge(2, Count).Size = New Size(145, 45)
        Next
        AllButtonRectanlge(2, 11).Size = New Size(148, 35)
        AllButtonRectanlge(2, 12).Size = New Size(188, 35)


        For Count = 1 To 5
            AllButtonRectanlge(2, Count).Location = New Point(190 - AllButtonRectanlge(2, Count).Width / 2, 50 + ((Count - 1) * 50))
        Next
        For Count = 6 To 10
            AllButtonRectanlge(2, Count).Location = New Point(450 - AllButtonRectanlge(2, Count).Width / 2, 50 + ((Count - 6) * 50))
        Next
        AllButtonRectanlge(2, 11).Location = New Point(320 - AllButtonRectanlge(2, 11).Width - 15, 300 + 30)
        AllButtonRectanlge(2, 12).Location = New Point(20, Me.Height - AllButtonRectanlge(2, 12).Height * 2 + 15)

        AllButtonMax(3) = 1
        AllButtonRectanlge(3, 1).Size = New Size(444 + 84, 325)
        ' Centred in the form using integer division; page 4 below is placed the same way.
        AllButtonRectanlge(3, 1).Location = New Point((Me.Width \ 2) - (AllButtonRectanlge(3, 1).Width \ 2), (Me.Height \ 2) - (AllButtonRectanlge(3, 1).Height \ 2))

        AllButtonMax(4) = 1
        AllButtonRectanlge(4, 1).Size = New Size(489 + 61, 119 * 3 + 43)
        AllButtonRectanlge(4, 1).Location = New Point((Me.Width \ 2) - (AllButtonRectanlge(4, 1).Width \ 2), (Me.Height \ 2) - (AllButtonRectanlge(4, 1).Height \ 2))

        ' Only pages 0 to 4 get images, each bounded by the count set above.
        For Counta = 0 To 4
            For Countb = 1 To AllButtonMax(Counta)
                AllButtonImage(Counta, Countb) = GetImage(New Point(Counta, Countb))
            Next
        Next
    End Sub

    ''' <summary>
    ''' State becomes the new animation state and restarts its counter. For a fade-out (1) the target
    ''' page is kept in NextPage, so the current page can still be drawn while it fades. States 2
    ''' and 4 switch the page and its hit region at once.
    ''' </summary>
    Private Sub Fade(ByVal State As Integer, ByVal Page As Integer)
        ' The new state and zeroed count take effect on the next MainTimer tick. All callers of
        ' states 0, 3, 4, 5 and 6 pass the page that is already current, so only states 1 and 2
        ' move between pages.
        Trigger(0) = State
        Countnumber(0) = 0
        Select Case State
            Case 1
                NextPage = Page
            Case Else
                CurrentPage = Page
        End Select
        Select Case State
            Case 1

            Case 2
                ButtonChange(CurrentPage)
            Case 3

            Case 4
                ButtonChange(CurrentPage)
        End Select
    End Sub

    ''' <summary>
    ''' Ends a frame: it drops the current drawing graphics, opens a new one on BGB for the next
    ''' frame, and copies BGB to the form through BGG. The first call replaces the form graphics
    ''' made at start, so from then on frames are drawn off screen and shown whole.
    ''' </summary>
    Private Sub DrawFinish()
        MainGraphics.Dispose()
        MainGraphics = Graphics.FromImage(BGB)
        BGG.DrawImage(BGB, 0, 0)
    End Sub

    Private Sub MainSelection_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape quits the whole application, not just this form.
        If e.KeyCode = Keys.Escape Then
            Application.Exit()
        End If
    End Sub
End Class
