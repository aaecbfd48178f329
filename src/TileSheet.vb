''' <summary>
''' Where each block code stands on the tile sheet (ImageSource.Tiles), in 32-pixel tiles:
''' its row, indexed by the code. The forms choose the column, which steps through the frames of
''' the animated blocks.
''' </summary>
Module TileSheet
    Public ReadOnly BlockRow() As Integer = {0, 2, 12, 3, 9, 10, 9, 10, 9, 10, 11, 13, 13, 4, 5, 6, 0, 7, 8, 6, 13, 15, 1, 17, 18, 16}

    Public Function TileRectangle(ByVal Column As Integer, ByVal Row As Integer) As Rectangle
        Return New Rectangle(Column * 32, Row * 32, 32, 32)
    End Function
End Module
