''' <summary>
''' Loads each of the twenty stage maps beside the program's assembly into a new MapTest, and checks
''' that its grid holds code 20 (the start marker) and code 21 without any dialog appearing.
''' </summary>
Public Class StageTests

    <Fact>
    Public Sub EveryStageLoadsWithAStartMarkerAndAFlag()
        OnUiThread(Sub()
                       ' The Driver closes and records any dialog that loading raises, so the
                       ' empty check at the end catches failed loads.
                       Dim Driver As New Driver
                       Dim Folder As String = Path.Combine(Path.GetDirectoryName(GetType(MapTest).Assembly.Location), "Stage")
                       For Stage As Integer = 1 To 20
                           Dim Game As New MapTest
                           Game.MapLoading(Path.Combine(Folder, "Stage" & Stage & ".omp"))
                           ' Flattens every cell of every layer of OSM, so a code counts wherever
                           ' it stands.
                           Dim Codes = CType(GetField(Game, "OSM"), Double(,,)).Cast(Of Double)().ToList()
                           Assert.Contains(20.0, Codes)
                           Assert.Contains(21.0, Codes)
                           Game.Dispose()
                       Next
                       Assert.Empty(Driver.Messages)
                   End Sub)
    End Sub
End Class
