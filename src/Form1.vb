' Plays a 10 by 10 mine-finding game on one form. On load, the form builds a grid of 100 buttons,
' scatters 10 mines into MinesGrid at random, then replaces every other cell with the number of
' mines touching it. A click on a button goes to ArrayButton_Click, which finds that button's row
' and column and passes them to GridClick, which shows either X with a loss message or the stored
' count. Both arrays use indices 1 to 10 and leave row and column 0 unused.
Option Strict On
Option Explicit On 
Public Class Form1

    ''' <summary>
    ''' Entry point: runs the message loop on a new Form1 until that form closes.
    ''' </summary>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form1)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An upper bound of 10 gives 11 slots per dimension; CreateGrid fills only indices 1 to 10, so
    ''' slot 0 stays Nothing.
    ''' </summary>
    Dim arrayOfButtons(10, 10) As System.Windows.Forms.Button
    ''' <summary>
    ''' All 100 buttons share this handler; it scans the grid row by row for the button that raised
    ''' the event, at most 100 comparisons, and stops at the first match.
    ''' </summary>
    Private Sub ArrayButton_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim row, col As Integer

        For row = 1 To 10
            For col = 1 To 10
                ' Is compares references, so the match is the very button object stored at that
                ' position.
                If arrayOfButtons(row, col) Is sender Then
                    GridClick(row, col, CType(sender, Button))
                    Return ' Found...avoid further looping
                End If
            Next
        Next

    End Sub

    Private Sub CreateGrid()

        Dim row, col As Integer
        ' Mono paints no text in so small a button at the default 8.25-point font, so the
        ' cells share an 8-point font to show their counts and X.
        Dim cellFont As New System.Drawing.Font(Me.Font.FontFamily, 8)

        For row = 1 To 10
            For col = 1 To 10
                arrayOfButtons(row, col) = New System.Windows.Forms.Button
                ' Cells are 20 pixels wide and step 20 pixels, so buttons touch; cell (1,1) sits
                ' at (40,40) and cell (10,10) at (220,220).
                arrayOfButtons(row, col).Left = 20 + 20 * col
                arrayOfButtons(row, col).Top = 20 + 20 * row
                arrayOfButtons(row, col).Width = 20
                arrayOfButtons(row, col).Height = 20
                arrayOfButtons(row, col).Font = cellFont

                arrayOfButtons(row, col).Text = ""
                AddHandler arrayOfButtons(row, col).Click, AddressOf ArrayButton_Click

                Me.Controls.Add(arrayOfButtons(row, col))
            Next
        Next

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateGrid()
        Dim col, row As Integer
        ' count starts at 1 and rises only when an unmined cell becomes a mine, so the loop exits
        ' when count reaches 11, after exactly 10 distinct mines.
        Dim count As Integer = 1
        Randomize()
        Do
            ' Rnd returns a value in [0, 1), so Int(Rnd() * 10) is 0 to 9 and adding 1 gives 1 to
            ' 10; for example, 0.37 gives 4.
            row = CInt(Int(Rnd() * 10) + 1)
            col = CInt(Int(Rnd() * 10) + 1)
            ' A repeat draw of an already mined cell changes nothing, so duplicates never count
            ' toward the 10.
            If MinesGrid(row, col) <> -1 Then
                MinesGrid(row, col) = -1
                count = count + 1
                If count > 10 Then Exit Do
            End If
        Loop
        ' Corners have three neighbours. Each count overwrites its cell in place, and since a
        ' count is never -1, later checks still see only the mines; for example, mines at (1,2)
        ' and (2,2) give (1,1) a 2.
        If MinesGrid(1, 1) <> -1 Then
            count = 0
            If MinesGrid(1, 2) = -1 Then count = count + 1
            If MinesGrid(2, 1) = -1 Then count = count + 1
            If MinesGrid(2, 2) = -1 Then count = count + 1
            MinesGrid(1, 1) = count
        End If
        If MinesGrid(1, 10) <> -1 Then
            count = 0
            If MinesGrid(1, 9) = -1 Then count = count + 1
            If MinesGrid(2, 10) = -1 Then count = count + 1
            If MinesGrid(2, 9) = -1 Then count = count + 1
            MinesGrid(1, 10) = count
        End If
        If MinesGrid(10, 1) <> -1 Then
            count = 0
            If MinesGrid(9, 1) = -1 Then count = count + 1
            If MinesGrid(9, 2) = -1 Then count = count + 1
            If MinesGrid(10, 2) = -1 Then count = count + 1
            MinesGrid(10, 1) = count
        End If
        If MinesGrid(10, 10) <> -1 Then
            count = 0
            If MinesGrid(10, 9) = -1 Then count = count + 1
            If MinesGrid(9, 9) = -1 Then count = count + 1
            If MinesGrid(9, 10) = -1 Then count = count + 1
            MinesGrid(10, 10) = count
        End If

        ' Top and bottom edge cells, corners excluded, have five neighbours: two beside them and
        ' three in the row below or above.
        For col = 2 To 9
            If MinesGrid(1, col) <> -1 Then
                count = 0
                If MinesGrid(1, col - 1) = -1 Then count = count + 1
                If MinesGrid(1, col + 1) = -1 Then count = count + 1
                If MinesGrid(2, col - 1) = -1 Then count = count + 1
                If MinesGrid(2, col) = -1 Then count = count + 1
                If MinesGrid(2, col + 1) = -1 Then count = count + 1
                MinesGrid(1, col) = count
            End If
        Next
        For col = 2 To 9
            If MinesGrid(10, col) <> -1 Then
                count = 0
                If MinesGrid(10, col - 1) = -1 Then count = count + 1
                If MinesGrid(10, col + 1) = -1 Then count = count + 1
                If MinesGrid(9, col - 1) = -1 Then count = count + 1
                If MinesGrid(9, col) = -1 Then count = count + 1
                If MinesGrid(9, col + 1) = -1 Then count = count + 1
                MinesGrid(10, col) = count
            End If
        Next

        ' Left and right edge cells, corners excluded, have five neighbours: above, below and
        ' three in the next column inward.
        For row = 2 To 9
            If MinesGrid(row, 1) <> -1 Then
                count = 0
                If MinesGrid(row - 1, 1) = -1 Then count = count + 1
                If MinesGrid(row + 1, 1) = -1 Then count = count + 1
                If MinesGrid(row - 1, 2) = -1 Then count = count + 1
                If MinesGrid(row, 2) = -1 Then count = count + 1
                If MinesGrid(row + 1, 2) = -1 Then count = count + 1
                MinesGrid(row, 1) = count
            End If
        Next
        For row = 2 To 9
            If MinesGrid(row, 10) <> -1 Then
                count = 0
                If MinesGrid(row - 1, 10) = -1 Then count = count + 1
                If MinesGrid(row + 1, 10) = -1 Then count = count + 1
                If MinesGrid(row - 1, 9) = -1 Then count = count + 1
                If MinesGrid(row, 9) = -1 Then count = count + 1
                If MinesGrid(row + 1, 9) = -1 Then count = count + 1
                MinesGrid(row, 10) = count
            End If
        Next

        ' Interior cells check all eight neighbours, so their counts run from 0 to 8.
        For row = 2 To 9
            For col = 2 To 9
                If MinesGrid(row, col) <> -1 Then
                    count = 0
                    If MinesGrid(row - 1, col - 1) = -1 Then count = count + 1
                    If MinesGrid(row, col - 1) = -1 Then count = count + 1
                    If MinesGrid(row - 1, col) = -1 Then count = count + 1
                    If MinesGrid(row + 1, col + 1) = -1 Then count = count + 1
                    If MinesGrid(row + 1, col) = -1 Then count = count + 1
                    If MinesGrid(row, col + 1) = -1 Then count = count + 1
                    If MinesGrid(row + 1, col - 1) = -1 Then count = count + 1
                    If MinesGrid(row - 1, col + 1) = -1 Then count = count + 1
                    MinesGrid(row, col) = count
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A value of -1 shows X and a loss message; any other value, 0 included, is shown as the
    ''' neighbour count.
    ''' </summary>
    Private Sub GridClick(ByVal row As Integer, ByVal column As Integer, ByRef sender As Button)
        If MinesGrid(row, column) = -1 Then
            sender.Text = "X"
            MsgBox("You lose!")
        Else
            sender.Text = CStr(MinesGrid(row, column))
        End If
    End Sub

    ''' <summary>
    ''' Holds -1 for a mine and, after Form1_Load, the adjacent-mine count for every other cell in
    ''' rows and columns 1 to 10; index 0 stays 0 and is never read.
    ''' </summary>
    Dim MinesGrid(10, 10) As Integer
End Class
