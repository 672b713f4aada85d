Public Class Form1Tests

    ' Shows a new game, so that its Load handler lays the grid and the mines, and returns its
    ' cells by row and column. The grid adds them row by row, so their order gives their place.
    Private Function StartGame(ByVal game As Form1) As Button(,)
        Dim grid(10, 10) As Button
        Dim index As Integer = 0
        game.Show()
        For Each cell As Button In game.Controls
            grid(index \ 10 + 1, index Mod 10 + 1) = cell
            index = index + 1
        Next
        Return grid
    End Function

    ' The text of the last message box that CloseMessageBox closed.
    Dim message As String

    ' Clicks a cell and returns the text of the message box that the click opens, or "" when none
    ' opens. The box is modal, so a timer started before the click closes it.
    Private Function ClickCell(ByVal cell As Button) As String
        message = ""
        Dim closer As New Timer()
        closer.Interval = 100
        AddHandler closer.Tick, AddressOf CloseMessageBox
        closer.Start()
        cell.PerformClick()
        closer.Dispose()
        Return message
    End Function

    Private Sub CloseMessageBox(ByVal sender As Object, ByVal e As EventArgs)
        ' Closing a box changes OpenForms, so the loop runs over a copy. Mono's message box keeps
        ' its text in msgbox_text.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not TypeOf box Is Form1 Then
                message = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                box.Close()
            End If
        Next
    End Sub

    ' Clicks every cell, so the whole board shows.
    Private Sub RevealAll(ByVal grid As Button(,))
        Dim row, col As Integer
        For row = 1 To 10
            For col = 1 To 10
                ClickCell(grid(row, col))
            Next
        Next
    End Sub

    <Fact>
    Public Sub StartLaysTenMinesUnderOneHundredCells()
        Using game As New Form1
            Dim grid As Button(,) = StartGame(game)
            Assert.Equal(100, game.Controls.Count)
            RevealAll(grid)
            Dim row, col As Integer
            Dim mines As Integer = 0
            For row = 1 To 10
                For col = 1 To 10
                    If grid(row, col).Text = "X" Then mines = mines + 1
                Next
            Next
            Assert.Equal(10, mines)
        End Using
    End Sub

    <Fact>
    Public Sub EachStartLaysNewMines()
        ' Every run starts the generator from one fixed state, as Rnd(-1) does here, so only the
        ' seed that a start gives it can make the two boards differ.
        Dim boards(1) As String
        Dim start, row, col As Integer
        For start = 0 To 1
            Rnd(-1)
            Using game As New Form1
                Dim grid As Button(,) = StartGame(game)
                RevealAll(grid)
                For row = 1 To 10
                    For col = 1 To 10
                        boards(start) = boards(start) & grid(row, col).Text
                    Next
                Next
            End Using
        Next
        Assert.NotEqual(boards(0), boards(1))
    End Sub

    <Fact>
    Public Sub EverySafeCellCountsTheMinesAroundIt()
        Using game As New Form1
            Dim grid As Button(,) = StartGame(game)
            RevealAll(grid)
            Dim row, col, r, c, count As Integer
            For row = 1 To 10
                For col = 1 To 10
                    If grid(row, col).Text <> "X" Then
                        count = 0
                        For r = Math.Max(1, row - 1) To Math.Min(10, row + 1)
                            For c = Math.Max(1, col - 1) To Math.Min(10, col + 1)
                                If grid(r, c).Text = "X" Then count = count + 1
                            Next
                        Next
                        Assert.Equal(CStr(count), grid(row, col).Text)
                    End If
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RevealingASafeCellShowsItsCountEachTime()
        Using game As New Form1
            Dim grid As Button(,) = StartGame(game)
            Dim row, col As Integer
            For row = 1 To 10
                For col = 1 To 10
                    If ClickCell(grid(row, col)) = "" Then
                        Dim shown As String = grid(row, col).Text
                        Assert.InRange(CInt(shown), 0, 8)
                        Assert.Equal("", ClickCell(grid(row, col)))
                        Assert.Equal(shown, grid(row, col).Text)
                        Return
                    End If
                Next
            Next
            Assert.Fail("Every cell held a mine.")
        End Using
    End Sub

    <Fact>
    Public Sub HittingAMineShowsXAndYouLose()
        Using game As New Form1
            Dim grid As Button(,) = StartGame(game)
            Dim row, col As Integer
            For row = 1 To 10
                For col = 1 To 10
                    Dim message As String = ClickCell(grid(row, col))
                    If grid(row, col).Text = "X" Then
                        Assert.Equal("You lose!", message)
                        Return
                    End If
                    Assert.Equal("", message)
                Next
            Next
            Assert.Fail("No cell held a mine.")
        End Using
    End Sub

End Class
