Imports System.Reflection
Imports System.Text
Imports System.Collections
Imports System.Threading

''' <summary>
''' Reaches the forms' own members, runs the tests on one thread that disposes each test's forms
''' (so the program's default form instances are new for every test), and pumps the forms' timers.
''' </summary>
Friend Module Helpers
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Function GetField(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, Flags).GetValue(Target)
    End Function

    Sub SetField(ByVal Target As Object, ByVal Name As String, ByVal Value As Object)
        Dim Field As FieldInfo = Target.GetType().GetField(Name, Flags)
        Field.SetValue(Target, Convert.ChangeType(Value, Field.FieldType))
    End Sub

    Function Run(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Try
            Return Target.GetType().GetMethod(Name, Flags).Invoke(Target, Args)
        Catch ex As TargetInvocationException
            Throw New Exception(Name & ": " & ex.InnerException.ToString(), ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Forms and timers of a test, disposed when it ends.
    ''' </summary>
    Friend Leftovers As New List(Of IDisposable)
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private Worker As Thread

    ''' <summary>
    ''' Runs a test on the one thread that holds every form of the tests: under Mono the timers
    ''' of a new thread stop ticking once another thread that had windows has ended.
    ''' </summary>
    Sub OnUiThread(ByVal Body As Action)
        If Worker Is Nothing Then
            Worker = New Thread(Sub()
                                    For Each Item As Action In Work.GetConsumingEnumerable()
                                        Item()
                                        GC.Collect()
                                    Next
                                End Sub)
            Worker.IsBackground = True
            Worker.SetApartmentState(ApartmentState.STA)
            Worker.Start()
        End If
        Dim Failure As Exception = Nothing
        Dim Done As New ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         Body()
                     Catch ex As Exception
                         Failure = ex
                     Finally
                         Leftovers.AddRange(Application.OpenForms.Cast(Of Form)())
                         Leftovers.ForEach(Sub(Item) Item.Dispose())
                         Leftovers.Clear()
                         Done.Set()
                     End Try
                 End Sub)
        Done.Wait()
        If Failure IsNot Nothing Then
            Throw New Exception(Failure.ToString(), Failure)
        End If
    End Sub

    Sub PumpUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 20)
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(Seconds)
        While Not Condition()
            If DateTime.Now > Deadline Then
                Throw New TimeoutException()
            End If
            Application.DoEvents()
            Thread.Sleep(2)
        End While
    End Sub

    Sub Press(ByVal Target As Form, ByVal Code As Keys)
        Run(Target, Target.Name & "_KeyDown", Target, New KeyEventArgs(Code))
    End Sub

    Sub Release(ByVal Target As Form, ByVal Code As Keys)
        Run(Target, Target.Name & "_KeyUp", Target, New KeyEventArgs(Code))
    End Sub

    Function Mouse(ByVal Button As MouseButtons, ByVal Where As Point) As MouseEventArgs
        Return New MouseEventArgs(Button, 1, Where.X, Where.Y, 0)
    End Function

    ''' <summary>
    ''' Writes a map in the designer's format: the walls on rows 5 and 16, the start marker at
    ''' column 8 of row 10, and the given blocks as (column, row, code) triples.
    ''' </summary>
    Function WriteMap(ByVal ParamArray Blocks() As Integer) As String
        Dim Cells(1500, 30) As Integer
        For X As Integer = 5 To 300
            Cells(X, 5) = 16
            Cells(X, 16) = 16
        Next
        Cells(8, 10) = 20
        For i As Integer = 0 To Blocks.Length - 1 Step 3
            Cells(Blocks(i), Blocks(i + 1)) = Blocks(i + 2)
        Next
        Dim Text As New StringBuilder
        For Y As Integer = 0 To 30
            For X As Integer = 0 To 1500
                Text.Append(Cells(X, Y)).Append(",")
            Next
            Text.AppendLine()
        Next
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "overspeed-test.omp")
        File.WriteAllText(FileName, Text.ToString())
        Return FileName
    End Function

    ''' <summary>
    ''' A game on a map, set up as MapTest's Load sets it up, without its window or its loop.
    ''' </summary>
    Function NewGame(ByVal MapFile As String) As MapTest
        Dim Game As New MapTest
        Leftovers.Add(Game)
        Game.MapLoading(MapFile)
        Game.OS_LoadStuff()
        Game.OS_Settings()
        SetField(Game, "MMaxInt", 10)
        SetField(Game, "PowerUpMainIcon", New Bitmap(Overspeed.My.MyProject.Forms.ImageSource.Tiles.Image))
        Return Game
    End Function

    ''' <summary>
    ''' Passes of the game loop (OS_GraphicRun), each with one tick of the game's timer.
    ''' </summary>
    Sub Pass(ByVal Game As MapTest, Optional ByVal Count As Integer = 1)
        For i As Integer = 1 To Count
            Run(Game, "GraphicsRun")
            Game.BugCheck()
            Game.TeleportCheck()
            Game.TrapsCheck()
            Run(Game, "Functions_Tick", Game, EventArgs.Empty)
        Next
    End Sub

    ''' <summary>
    ''' Puts the player on a map cell, the inverse of the cell the checks compute.
    ''' </summary>
    Sub StandOn(ByVal Game As MapTest, ByVal Column As Integer, ByVal Row As Integer)
        SetField(Game, "MainPosX", (Column - 5) * 32)
        SetField(Game, "MainPosY", (Row - 5) * 32)
    End Sub

    Function Cell(ByVal Target As Object, ByVal Column As Integer, ByVal Row As Integer) As Double
        Return CType(GetField(Target, "OSM"), Array).GetValue(Column, Row, 0)
    End Function
End Module

''' <summary>
''' Answers the program's dialogs and ends the loops of the game and the designer, from a timer
''' that ticks inside their DoEvents and inside the dialogs' own loops.
''' </summary>
Friend Class Driver
    Private WithEvents Clock As New System.Windows.Forms.Timer With {.Interval = 20}
    Public Answer As String = ""
    Public Messages As New List(Of String)
    Public LoopTicks As Integer = 3
    Private Ticks As Integer

    Public Sub New()
        Leftovers.Add(Clock)
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        Ticks += 1
        For Each Open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf Open Is MapTest Or TypeOf Open Is MapDesign Then
                If Ticks >= LoopTicks Then
                    SetField(Open, "OSRun", False)
                End If
            ElseIf Open.Controls.OfType(Of TextBox)().Any() Then
                Open.Controls.OfType(Of TextBox)().First().Text = Answer
                Open.Controls.OfType(Of Button)().First(Function(B) B.Text = "OK").PerformClick()
            ElseIf Open.GetType().FullName.Contains("MessageBox") Then
                For Each Field In Open.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                    If Field.FieldType Is GetType(String) Then
                        Messages.Add(Field.GetValue(Open))
                    End If
                Next
                Open.Close()
            ElseIf Open.GetType().FullName.Contains("DialogForm") Then
                Messages.Add(Open.Text)
                Open.Close()
            End If
        Next
    End Sub
End Class
