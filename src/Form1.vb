' Runs a crossword game on a Windows form. A square Solution array of letters, with "#" for black
' cells and a space for unused builder cells, is filled from a word dictionary, a puzzle file or
' the builder, and a grid of one-letter TextBoxes is drawn over it. Every way of making a puzzle
' fills Solution and PlacedWords first, then calls GenerateClueNumbers, CreateBoard and
' LoadCluesFromWords in that order, because each step reads what the one before produced. Typing,
' hints and checks change a shared Score that drives the star label and the stored high score,
' while timers track solve time and the daily challenge countdown. Player profiles, best times,
' the high score and the last daily completion are kept in text files in the working folder.
Imports System.IO
Imports System.Text


Public Class Form1
    ''' <summary>
    ''' Side length of the square grid. SetDifficulty, LoadPuzzleFromFile and LoadGame change it,
    ''' and every change must be followed by a ReDim of Cells, Solution and ClueNumbers, because all
    ''' the grid loops run from 0 to GRID_SIZE - 1 over those arrays.
    ''' </summary>
    Dim GRID_SIZE As Integer = 10
    ''' <summary>
    ''' TextBox for each letter cell. Black cells get no TextBox, which is why MoveToNextCell,
    ''' MoveToCell and SaveGame test entries for Nothing.
    ''' </summary>
    Dim Cells(,) As TextBox
    ''' <summary>
    ''' Answer grid of uppercase letters, with "#" for a black cell and a space for a cell not yet
    ''' used in builder mode. IsFilledCell treats both markers as non-letters.
    ''' </summary>
    Dim Solution(,) As Char
    ''' <summary>
    ''' Number printed in each cell's corner, where 0 means none. GenerateClueNumbers fills it, and
    ''' GetClueNumber reads it at a word's first cell.
    ''' </summary>
    Dim ClueNumbers(,) As Integer
    ''' <summary>
    ''' Words of the current puzzle with their start cell and direction. Hints, word checks,
    ''' highlighting, clue lists, validation and saving all walk this list. After btnAddWord_Click
    ''' it is the same list object as BuilderWords, so clearing either one clears both.
    ''' </summary>
    Dim PlacedWords As New List(Of WordPlacement)
    ''' <summary>
    ''' Shared generator for hint picks and the reveal order. GenerateDailyChallengePuzzle replaces
    ''' it with a date-seeded generator, which stays in use afterwards.
    ''' </summary>
    Dim rnd As New Random

    ''' <summary>
    ''' Last cell that received focus; word checks, highlighting and the assistant start from it. It
    ''' is not cleared when the board is rebuilt, so a lookup can find no coordinates for it, and
    ''' those methods then return early.
    ''' </summary>
    Dim SelectedCell As TextBox = Nothing

    ''' <summary>
    ''' Hint allowance per puzzle, set by SetDifficulty to 8, 5 or 3. Letter hints and word hints
    ''' both count against HintsUsed.
    ''' </summary>
    Dim MAX_HINTS_CURRENT As Integer = 5
    Dim HintsUsed As Integer = 0

    Public Enum Direction
        Across
        Down
    End Enum

    ''' <summary>
    ''' Typing and highlighting direction, toggled with the numeric keypad divide key. It also sets
    ''' the direction of a word added in builder mode.
    ''' </summary>
    Dim CurrentDirection As Direction = Direction.Across
    ''' <summary>
    ''' Cells currently painted blue by HighlightActiveWord, kept so that ClearWordHighlight knows
    ''' which ones to recolour.
    ''' </summary>
    Dim HighlightedCells As New List(Of TextBox)
    ''' <summary>
    ''' Every word read from the dictionary file, sorted alphabetically. GenerateRandomPuzzle takes
    ''' its candidates from here.
    ''' </summary>
    Dim DictionaryWords As New List(Of CrosswordWord)
    ''' <summary>
    ''' True while the grid is a blank canvas for building a puzzle. Cell_Enter then records a start
    ''' cell instead of highlighting a word.
    ''' </summary>
    Dim BuilderMode As Boolean = False
    Dim BuilderWords As New List(Of WordPlacement)
    ''' <summary>
    ''' Start cell for the next builder word, taken from the last cell entered. A value of -1 means
    ''' none has been picked, and btnAddWord_Click then refuses to continue.
    ''' </summary>
    Dim BuilderStartRow As Integer = -1
    Dim BuilderStartCol As Integer = -1

    ''' <summary>
    ''' Running score for the current puzzle. SetDifficulty resets it to 150, 100 or 75, and
    ''' DeductPoints keeps it from going below 0.
    ''' </summary>
    Dim Score As Integer = 100
    ''' <summary>
    ''' Best score seen so far. It is loaded from HIGH_SCORE_FILE and written back whenever Score
    ''' passes it.
    ''' </summary>
    Dim HighScore As Integer = 0

    ''' <summary>
    ''' Relative file names like this one resolve against the process's current directory.
    ''' </summary>
    Const HIGH_SCORE_FILE As String = "highscore.txt"


    ''' <summary>
    ''' Point values. ShowScoringSystem prints these same constants, so changing one here also
    ''' changes the displayed table.
    ''' </summary>
    Const CORRECT_LETTER_POINTS As Integer = 1
    Const CORRECT_WORD_POINTS As Integer = 10
    Const PUZZLE_COMPLETE_BONUS As Integer = 50
    Const LETTER_HINT_PENALTY As Integer = 5
    Const WORD_HINT_PENALTY As Integer = 20
    Const INCORRECT_WORD_PENALTY As Integer = 2

    ''' <summary>
    ''' Ticks once a second, as set in Form1_Load, to advance ElapsedSeconds while a puzzle is open.
    ''' </summary>
    Dim PuzzleTimer As New Timer
    ''' <summary>
    ''' Seconds spent on the current puzzle. StartPuzzleTimer zeroes it, and LoadGame restores it
    ''' from a save.
    ''' </summary>
    Dim ElapsedSeconds As Integer = 0
    ''' <summary>
    ''' Set once the full-grid check passes. It stops the clock display and keeps btnCheck_Click
    ''' from awarding the completion bonus twice.
    ''' </summary>
    Dim PuzzleCompleted As Boolean = False
    Const FAST_SOLVE_BONUS As Integer = 25
    ''' <summary>
    ''' Seconds within which a solve earns FAST_SOLVE_BONUS and the Speed Runner achievement.
    ''' SetDifficulty sets it to 600, 300 or 180.
    ''' </summary>
    Dim SPEED_RUN_LIMIT As Integer = 300


    ''' <summary>
    ''' One entry of the best-times table, stored as "name|seconds" on its own line in
    ''' BEST_TIMES_FILE.
    ''' </summary>
    Class TimeRecord
        Public Property PlayerName As String
        Public Property Seconds As Integer
    End Class

    Const BEST_TIMES_FILE As String = "besttimes.txt"


    Dim DailyChallengeMode As Boolean = False
    Dim DailyChallengeTimer As New Timer
    ''' <summary>
    ''' Counts down from 900 during a daily challenge. It can start from a constant declared further
    ''' down because constants are resolved at compile time.
    ''' </summary>
    Dim DailyChallengeSecondsRemaining As Integer = DAILY_CHALLENGE_TIME

    ''' <summary>
    ''' 15 minutes, that is 900 seconds.
    ''' </summary>
    Const DAILY_CHALLENGE_TIME As Integer = 15 * 60
    Const DAILY_CHALLENGE_BONUS As Integer = 100
    ''' <summary>
    ''' Holds the date of the last completed daily challenge as a short date string in the current
    ''' culture.
    ''' </summary>
    Const DAILY_CHALLENGE_FILE As String = "dailychallenge.dat"

    ''' <summary>
    ''' Date.MinValue means no completion is on record. StartDailyChallenge compares this value with
    ''' Date.Today.
    ''' </summary>
    Dim LastDailyCompletion As Date = Date.MinValue


    ''' <summary>
    ''' Each recorded cell change is pushed here. Undo moves entries to RedoStack, Redo moves them
    ''' back, and CreateBoard empties both stacks.
    ''' </summary>
    Dim UndoStack As New Stack(Of CellEdit)
    Dim RedoStack As New Stack(Of CellEdit)
    ''' <summary>
    ''' Raised around Undo and Redo so that Cell_TextChanged does not record the programmatic change
    ''' as a new edit.
    ''' </summary>
    Dim IsUndoRedoOperation As Boolean = False
    ''' <summary>
    ''' Cells whose correct letter the player has already been scored for.
    ''' </summary>
    Dim ScoredCells As New HashSet(Of TextBox)
    ''' <summary>
    ''' The cell a letter is being typed into, from Cell_KeyPress until the key is released.
    ''' </summary>
    Dim TypedCell As TextBox = Nothing


    ''' <summary>
    ''' Text a cell held when it last received focus, written by Cell_StoreOldValue.
    ''' </summary>
    Dim LastCellValue As String = ""

    ''' <summary>
    ''' Fastest solves, kept by AddBestTime to ten entries in ascending order of seconds.
    ''' </summary>
    Dim BestTimes As New List(Of TimeRecord)

    ''' <summary>
    ''' Lifetime statistics for one player, saved one profile per line in PROFILES_FILE.
    ''' </summary>
    Class PlayerProfile
        Public Property UserName As String
        Public Property GamesPlayed As Integer
        Public Property GamesWon As Integer
        Public Property TotalScore As Integer
        Public Property BestScore As Integer
        Public Property BestTime As Integer
        Public Property HintsUsed As Integer
        Public Property PuzzlesCompleted As Integer
        Public Property TotalLettersCorrect As Integer
        Public Property TotalWordsCorrect As Integer
        Public Property DailyChallengesCompleted As Integer

        ''' <summary>
        ''' Joins all eleven fields with "|" in the exact order LoadProfiles reads them back by
        ''' index 0 to 10. A new field must be added at the end in both places.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return UserName & "|" & GamesPlayed & "|" & GamesWon & "|" &
                   TotalScore & "|" & BestScore & "|" & BestTime & "|" &
                   HintsUsed & "|" & PuzzlesCompleted & "|" & TotalLettersCorrect & "|" &
                   TotalWordsCorrect & "|" & DailyChallengesCompleted
        End Function
    End Class

    ''' <summary>
    ''' All known profiles. They are loaded at start-up, and SaveProfiles rewrites the whole file
    ''' from this list.
    ''' </summary>
    Dim Profiles As New List(Of PlayerProfile)
    ''' <summary>
    ''' Profile of the logged-in player. It is Nothing when login was cancelled, and every
    ''' statistics update is then skipped.
    ''' </summary>
    Dim CurrentPlayer As PlayerProfile = Nothing

    Const PROFILES_FILE As String = "profiles.txt"


    ''' <summary>
    ''' Named goal shown by btnAchievements_Click. Unlocked exists only in memory, because
    ''' InitializeAchievements recreates every entry locked on each form load.
    ''' </summary>
    Public Class Achievement
        Public Property Name As String
        Public Property Description As String
        Public Property Unlocked As Boolean
        Public Sub New(n As String, d As String)
            Name = n
            Description = d
            Unlocked = False
        End Sub
    End Class

    Dim Achievements As New List(Of Achievement)


    ''' <summary>
    ''' Chooses grid size, hint allowance, starting score, speed limit and target word count; see
    ''' SetDifficulty and GenerateRandomPuzzle.
    ''' </summary>
    Enum DifficultyLevel
        Easy
        Medium
        Hard
    End Enum

    Dim CurrentDifficulty As DifficultyLevel = DifficultyLevel.Medium

    ''' <summary>
    ''' Drives RevealPuzzleAnimated, revealing one cell per 50 ms tick.
    ''' </summary>
    Dim RevealTimer As New Timer
    ''' <summary>
    ''' Cells still to be revealed, stored as Points with X as the column and Y as the row, the same
    ''' convention btnHint_Click uses.
    ''' </summary>
    Dim RevealCells As New Queue(Of Point)

    Dim AIAssistantEnabled As Boolean = True
    ''' <summary>
    ''' Points taken each time the assistant shows an answer. It does not count against the hint
    ''' allowance.
    ''' </summary>
    Const AI_ASSISTANT_PENALTY As Integer = 25

    ''' <summary>
    ''' Loads saved data and the dictionary before choosing a difficulty. Selecting a difficulty
    ''' immediately builds a puzzle from DictionaryWords and starts the timer, so the dictionary and
    ''' the Tick handler must already be in place.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadHighScore()
        LoadBestTimes()
        ' If the dictionary file is missing, the list stays empty, GenerateRandomPuzzle returns
        ' before building a board, and no grid is drawn.
        LoadDictionary("dictionary.txt")

        ' 1000 ms ticks, so each Tick adds exactly one second to ElapsedSeconds.
        PuzzleTimer.Interval = 1000
        AddHandler PuzzleTimer.Tick, AddressOf PuzzleTimer_Tick

        ' 50 ms between revealed cells.
        RevealTimer.Interval = 50
        AddHandler RevealTimer.Tick, AddressOf RevealTimer_Tick

        cmbDifficulty.Items.Clear()
        cmbDifficulty.Items.Add("Easy")
        cmbDifficulty.Items.Add("Medium")
        cmbDifficulty.Items.Add("Hard")

        ' Setting SelectedIndex raises cmbDifficulty_SelectedIndexChanged. That calls
        ' SetDifficulty(Hard), which sets a 15 x 15 grid and 75 points, then deals the first puzzle
        ' and starts the clock.
        cmbDifficulty.SelectedIndex = 2
        lblScore.Text = "Score: " & Score
        lblMode.Text = "Mode: Across"
        lblStars.Text = "Rating: ☆☆☆☆☆"
        ' Replaces the placeholder with the real rating. Hard starts at 75 points, which
        ' GetStarRating turns into 2 stars.
        UpdateStarRating()
        ' Reads the last daily completion so that StartDailyChallenge can refuse a second attempt
        ' on the same day.
        LoadDailyChallenge()

        InitializeAchievements()
        ' Profiles are loaded before LoginPlayer so that an existing name is matched instead of
        ' creating a duplicate profile.
        LoadProfiles()
        LoginPlayer()
    End Sub

    ''' <summary>
    ''' Builds a fixed three-word sample grid: HELLO across from (1,1), EARTH down from (1,2)
    ''' sharing the E at (1,2), and CODE across from (5,3). CODE ends in column 6, so GRID_SIZE must
    ''' be at least 7. The Solution letters and the PlacedWords entries are written separately, so
    ''' they must be changed together. Clue numbers and the board are not built here.
    ''' </summary>
    Private Sub InitializeSolution()
        ReDim Cells(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim ClueNumbers(GRID_SIZE - 1, GRID_SIZE - 1)

        ' Fill with black cells
        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                ' Starts with every cell black; placing words then turns only their cells into
                ' letters.
                Solution(r, c) = "#"c
            Next
        Next

        PlacedWords.Clear()

        PlaceWordAcross(1, 1, "HELLO")
        PlaceWordDown(1, 2, "EARTH")
        PlaceWordAcross(5, 3, "CODE")

        PlacedWords.Add(New WordPlacement With {
        .Row = 1,
        .Col = 1,
        .Direction = Direction.Across,
        .Word = New CrosswordWord("HELLO", "Greeting", "Common Words")
    })

        PlacedWords.Add(New WordPlacement With {
        .Row = 1,
        .Col = 2,
        .Direction = Direction.Down,
        .Word = New CrosswordWord("EARTH", "Our planet", "Science")
    })

        PlacedWords.Add(New WordPlacement With {
        .Row = 5,
        .Col = 3,
        .Direction = Direction.Across,
        .Word = New CrosswordWord("CODE", "Programming instructions", "Computers")
    })
    End Sub

    ''' <summary>
    ''' Writes the word along a row from col rightward, and returns False without writing if it
    ''' would run past the right edge. With GRID_SIZE 10, "CODE" fits from column 6 (6 + 4 = 10) but
    ''' not from column 7. Existing letters are overwritten without comparison, so callers run a
    ''' CanPlace check first. Neither row nor a negative column is checked.
    ''' </summary>
    Private Function PlaceWordAcross(row As Integer, col As Integer, word As String) As Boolean
        If col + word.Length > GRID_SIZE Then Return False

        For i As Integer = 0 To word.Length - 1
            Solution(row, col + i) = word(i)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Downward counterpart of PlaceWordAcross. It checks only the bottom edge: row plus word
    ''' length must not exceed GRID_SIZE.
    ''' </summary>
    Private Function PlaceWordDown(row As Integer, col As Integer, word As String) As Boolean
        If row + word.Length > GRID_SIZE Then Return False

        For i As Integer = 0 To word.Length - 1
            Solution(row + i, col) = word(i)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds all board controls from Solution and ClueNumbers; run GenerateClueNumbers first or
    ''' no numbers appear. Cells are 32 px, so the 15-cell Hard grid needs 480 px and fits the 489
    ''' px board panel. The old board's undo history goes with it.
    ''' </summary>
    Private Sub CreateBoard()
        pnlBoard.Controls.Clear()
        UndoStack.Clear()
        RedoStack.Clear()

        Dim cellSize As Integer = 32

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                Dim boxPanel As New Panel
                boxPanel.Width = cellSize
                boxPanel.Height = cellSize
                boxPanel.Left = c * cellSize
                boxPanel.Top = r * cellSize
                boxPanel.BorderStyle = BorderStyle.FixedSingle

                ' Black cells get only a dark panel and no TextBox, so their Cells entry is never
                ' set. Space cells in builder mode are not "#", so they get an editable box like
                ' any letter cell.
                If Solution(r, c) = "#" Then
                    boxPanel.BackColor = Color.Black
                    pnlBoard.Controls.Add(boxPanel)
                Else
                    Dim number As New Label
                    number.AutoSize = False
                    number.Width = 20
                    ' The 9 px label sits in the top strip of the 32 px cell. The TextBox below
                    ' starts at Top 10, so the two do not overlap.
                    number.Height = 9
                    number.Left = 1
                    number.Top = 1
                    number.Font = New Font("Arial", 6, FontStyle.Regular)
                    number.BackColor = Color.Transparent

                    ' A value of 0 means the cell starts no word, so the label stays blank.
                    If ClueNumbers(r, c) > 0 Then
                        number.Text = ClueNumbers(r, c).ToString()
                    End If


                    Dim txt As New TextBox
                    txt.BorderStyle = BorderStyle.None
                    ' One character per cell; Cell_TextChanged reads only the first character
                    ' anyway.
                    txt.MaxLength = 1
                    txt.Multiline = False
                    txt.Width = cellSize - 4
                    txt.Height = cellSize - 4
                    txt.Left = 1
                    txt.Top = 10
                    txt.TextAlign = HorizontalAlignment.Center
                    txt.Font = New Font("Arial", 14, FontStyle.Bold)
                    txt.BackColor = Color.White
                    ' Enter has two handlers. Cell_Enter sets the selection and the undo baseline
                    ' in Tag, and Cell_StoreOldValue records LastCellValue.
                    AddHandler txt.KeyPress, AddressOf Cell_KeyPress
                    AddHandler txt.Enter, AddressOf Cell_Enter
                    AddHandler txt.TextChanged, AddressOf Cell_TextChanged
                    AddHandler txt.KeyUp, AddressOf Cell_KeyUp
                    AddHandler txt.KeyDown, AddressOf Cell_KeyDown
                    AddHandler txt.Enter, AddressOf Cell_StoreOldValue

                    boxPanel.Controls.Add(number)
                    boxPanel.Controls.Add(txt)
                    pnlBoard.Controls.Add(boxPanel)

                    Cells(r, c) = txt
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uppercases typed letters before they reach the box, and remembers the box so that
    ''' Cell_TextChanged can tell a typed letter from text set by code, such as hints, undo or
    ''' loading, which must not score. Digits and punctuation are swallowed, while control
    ''' characters such as Backspace pass through.
    ''' </summary>
    Private Sub Cell_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Char.IsLetter(e.KeyChar) Then
            e.KeyChar = Char.ToUpper(e.KeyChar)
            TypedCell = DirectCast(sender, TextBox)
        ElseIf Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fixed clue list matching the InitializeSolution sample. Generated and loaded puzzles use
    ''' LoadCluesFromWords instead.
    ''' </summary>
    Private Sub LoadClues()
        lstClues.Items.Clear()

        lstClues.Items.Add("Across")
        lstClues.Items.Add("1. Greeting")
        lstClues.Items.Add("2. Programming instructions")
        lstClues.Items.Add("")
        lstClues.Items.Add("Down")
        lstClues.Items.Add("3. Our planet")
    End Sub

    ''' <summary>
    ''' Colours every letter cell green or red, and an empty cell counts as wrong. Only when every
    ''' cell is right is the puzzle scored as complete, and only the first time.
    ''' </summary>
    Private Sub btnCheck_Click(sender As Object, e As EventArgs) Handles btnCheck.Click
        Dim isCorrect As Boolean = True

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                ' Black cells and blank builder cells have no answer to compare.
                If Not IsFilledCell(r, c) Then Continue For

                ' An empty box trims to "" and never equals a letter, so it is marked wrong.
                Dim cellText As String = Cells(r, c).Text.Trim().ToUpper()

                If cellText <> Solution(r, c).ToString() Then
                    Cells(r, c).BackColor = Color.LightCoral
                    isCorrect = False
                Else
                    Cells(r, c).BackColor = Color.LightGreen
                End If
            Next
        Next

        ' Because of PuzzleCompleted, pressing again after finishing only recolours the cells.
        If isCorrect AndAlso Not PuzzleCompleted Then
            Dim finalMinutes As Integer
            Dim finalSeconds As Integer

            ' The daily bonus comes on top of the normal completion bonus, and only if the
            ' 15-minute countdown has not already ended the mode.
            If DailyChallengeMode Then
                DailyChallengeTimer.Stop()
                AddPoints(DAILY_CHALLENGE_BONUS)
                If CurrentPlayer IsNot Nothing Then
                    CurrentPlayer.DailyChallengesCompleted += 1
                End If

                ' The date is saved to disk and kept in memory so that no other daily challenge
                ' can be started today.
                SaveDailyChallenge()
                LastDailyCompletion = Date.Today
                MessageBox.Show("Daily Challenge Complete!" & Environment.NewLine &
                    "+" & DAILY_CHALLENGE_BONUS & " Bonus Points")
                DailyChallengeMode = False
            End If
            PuzzleCompleted = True
            ' The clock stops before ElapsedSeconds is read, so the time shown is the same time
            ' judged against SPEED_RUN_LIMIT.
            StopPuzzleTimer()

            ' Integer division and Mod split the seconds: 437 s gives 7 and 17, shown as 07:17.
            finalMinutes = ElapsedSeconds \ 60
            finalSeconds = ElapsedSeconds Mod 60

            AddPoints(PUZZLE_COMPLETE_BONUS)

            ' The rating is taken here, after the completion bonus and before any speed bonus.
            Dim stars As Integer = GetStarRating()

            ' On Hard the limit is 180 s, so a 150 s solve earns the bonus and a 181 s solve does
            ' not.
            If ElapsedSeconds <= SPEED_RUN_LIMIT Then
                AddPoints(FAST_SOLVE_BONUS)

                Dim playerName As String =
                    InputBox("Enter your name for the Best Times table:", "Best Time Record", "Player")

                ' InputBox returns an empty string when cancelled, so cancelling skips the record.
                If playerName.Trim() <> "" Then
                    AddBestTime(playerName, ElapsedSeconds)
                End If

                MessageBox.Show("Speed Bonus! +" & FAST_SOLVE_BONUS & " points")
            End If

            If CurrentPlayer IsNot Nothing Then
                ' PuzzlesCompleted rises before CheckAchievements, so the first win already meets
                ' the "First Puzzle" count of 1.
                CurrentPlayer.PuzzlesCompleted += 1
                CurrentPlayer.GamesPlayed += 1
                CurrentPlayer.GamesWon += 1
                CheckAchievements()
                ' Score at this point already includes every bonus from this completion.
                CurrentPlayer.TotalScore += Score

                If Score > CurrentPlayer.BestScore Then
                    CurrentPlayer.BestScore = Score
                End If

                ' A stored BestTime of 0 means no time yet, so any solve replaces it.
                If CurrentPlayer.BestTime = 0 OrElse ElapsedSeconds < CurrentPlayer.BestTime Then
                    CurrentPlayer.BestTime = ElapsedSeconds
                End If

                CurrentPlayer.HintsUsed += HintsUsed

                ' This is the only place profiles are written, so a newly created profile reaches
                ' the file only after its first completed puzzle.
                SaveProfiles()
            End If

            MessageBox.Show(
    "Crossword completed!" & Environment.NewLine &
    "Time: " & finalMinutes.ToString("00") & ":" & finalSeconds.ToString("00") & Environment.NewLine &
    "Puzzle Bonus: +" & PUZZLE_COMPLETE_BONUS & Environment.NewLine &
    "Final Score: " & Score & Environment.NewLine &
    "High Score: " & HighScore & Environment.NewLine &
    "Hints Used: " & HintsUsed & Environment.NewLine &
    "Star Rating: " & New String("★"c, stars) & New String("☆"c, 5 - stars)
)

        End If
    End Sub

    ''' <summary>
    ''' Reveals one randomly chosen letter that is empty or wrong, at a cost of LETTER_HINT_PENALTY
    ''' points.
    ''' </summary>
    Private Sub btnHint_Click(sender As Object, e As EventArgs) Handles btnHint.Click

        ' Letter hints and word hints share HintsUsed, so on Medium any mix of five hints uses up
        ' the allowance.
        If HintsUsed >= MAX_HINTS_CURRENT Then
            MessageBox.Show("You have used all " & MAX_HINTS_CURRENT & " hints.")
            Exit Sub
        End If

        Dim wrongCells As New List(Of Point)

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Not IsFilledCell(r, c) Then Continue For

                If Cells(r, c).Text.Trim().ToUpper() <> Solution(r, c).ToString() Then
                    ' X is the column and Y the row, so the lookups below index (Y, X).
                    wrongCells.Add(New Point(c, r))
                End If
            Next
        Next

        If wrongCells.Count = 0 Then
            MessageBox.Show("No hints available.")
            Exit Sub
        End If

        Dim selected As Point = wrongCells(rnd.Next(wrongCells.Count))

        ' Setting Text fires Cell_TextChanged before the cell turns yellow. That handler records
        ' an undo entry and colours the cell green, but adds no points, since TypedCell is set
        ' only by a keystroke.
        Cells(selected.Y, selected.X).Text =
    Solution(selected.Y, selected.X).ToString()

        ' Yellow marks a revealed cell. From now on Cell_TextChanged returns at once for it, so
        ' later edits there are neither recorded nor recoloured.
        Cells(selected.Y, selected.X).BackColor = Color.LightYellow

        HintsUsed += 1
        ' On Medium, starting at 100, one letter hint leaves 95.
        DeductPoints(LETTER_HINT_PENALTY)
        MessageBox.Show("Hint used (" & HintsUsed & "/" & MAX_HINTS_CURRENT & "). -" & LETTER_HINT_PENALTY &
            " points. Score: " & Score)
    End Sub

    ''' <summary>
    ''' Reveals a whole word, chosen at random from those with at least one empty or wrong letter,
    ''' at a cost of WORD_HINT_PENALTY points.
    ''' </summary>
    Private Sub btnWordHint_Click(sender As Object, e As EventArgs) Handles btnWordHint.Click

        If HintsUsed >= MAX_HINTS_CURRENT Then
            MessageBox.Show("You have used all " & MAX_HINTS_CURRENT & " hints.")
            Exit Sub
        End If

        Dim incompleteWords As New List(Of WordPlacement)

        For Each wp In PlacedWords
            Dim isComplete As Boolean = True

            ' Each letter's cell is found by stepping from the start cell along the word's
            ' direction. The same walk appears in every method that reads a word's cells.
            For i As Integer = 0 To wp.Word.Word.Length - 1
                Dim r As Integer = wp.Row
                Dim c As Integer = wp.Col

                If wp.Direction = Direction.Across Then
                    c += i
                Else
                    r += i
                End If

                ' Every cell a placed word covers holds a letter in Solution, so CreateBoard gave
                ' it a TextBox.
                If Cells(r, c).Text.Trim().ToUpper() <> Solution(r, c).ToString() Then
                    isComplete = False
                    Exit For
                End If
            Next

            If Not isComplete Then
                incompleteWords.Add(wp)
            End If
        Next

        If incompleteWords.Count = 0 Then
            MessageBox.Show("All words are already revealed.")
            Exit Sub
        End If

        Dim selectedWord As WordPlacement =
        incompleteWords(rnd.Next(incompleteWords.Count))

        For i As Integer = 0 To selectedWord.Word.Word.Length - 1
            Dim r As Integer = selectedWord.Row
            Dim c As Integer = selectedWord.Col

            If selectedWord.Direction = Direction.Across Then
                c += i
            Else
                r += i
            End If

            ' Correct letters are rewritten too, and all of the word's cells end up yellow.
            Cells(r, c).Text = Solution(r, c).ToString()
            Cells(r, c).BackColor = Color.LightYellow
        Next

        HintsUsed += 1
        DeductPoints(WORD_HINT_PENALTY)
        MessageBox.Show("Hint used (" & HintsUsed & "/" & MAX_HINTS_CURRENT & "): Revealed word '" &
                   selectedWord.Word.Word & "' (-" & WORD_HINT_PENALTY & " points). Score: " & Score)
    End Sub

    ''' <summary>
    ''' Subtracts and clamps at zero, so a score of 3 minus a 5-point hint leaves 0 rather than -2.
    ''' It then refreshes the score label, the high score and the stars.
    ''' </summary>
    Private Sub DeductPoints(points As Integer)
        Score -= points

        If Score < 0 Then Score = 0

        lblScore.Text = "Score: " & Score

        CheckHighScore()
        UpdateStarRating()
    End Sub

    ''' <summary>
    ''' Adds with no upper limit. Each call can write the high score file through CheckHighScore.
    ''' </summary>
    Private Sub AddPoints(points As Integer)
        Score += points
        lblScore.Text = "Score: " & Score
        CheckHighScore()
        UpdateStarRating()
    End Sub

    ''' <summary>
    ''' The star bands printed here repeat the thresholds in GetStarRating by hand, so a change to
    ''' one must be copied to the other.
    ''' </summary>
    Private Sub ShowScoringSystem()
        MsgBox(
        "SCORING SYSTEM" & Environment.NewLine & Environment.NewLine &
        "Start Puzzle ............ 100" & Environment.NewLine &
        "Correct Letter .......... +" & CORRECT_LETTER_POINTS & Environment.NewLine &
        "Correct Word ............ +" & CORRECT_WORD_POINTS & Environment.NewLine &
        "Puzzle Complete ......... +" & PUZZLE_COMPLETE_BONUS & Environment.NewLine &
        "Letter Hint ............. -" & LETTER_HINT_PENALTY & Environment.NewLine &
        "Word Hint ............... -" & WORD_HINT_PENALTY & Environment.NewLine &
        "Incorrect Word Check .... -" & INCORRECT_WORD_PENALTY & Environment.NewLine & Environment.NewLine &
        "STAR RATINGS" & Environment.NewLine &
        "★★★★★ = 140+" & Environment.NewLine &
        "★★★★☆ = 120-139" & Environment.NewLine &
        "★★★☆☆ = 100-119" & Environment.NewLine &
        "★★☆☆☆ = 75-99" & Environment.NewLine &
        "★☆☆☆☆ = 50-74" & Environment.NewLine &
        "☆☆☆☆☆ = Below 50" & Environment.NewLine & Environment.NewLine &
        "CURRENT HIGH SCORE: " & HighScore & Environment.NewLine & Environment.NewLine &
        "Scoring System"
    )

    End Sub


    ''' <summary>
    ''' Checks the word through the selected cell, colouring each of its letters, and awards
    ''' CORRECT_WORD_POINTS or takes INCORRECT_WORD_PENALTY.
    ''' </summary>
    Private Sub btnCheckWord_Click(sender As Object, e As EventArgs) Handles btnCheckWord.Click
        If SelectedCell Is Nothing Then
            MessageBox.Show("Select a cell in the word you want to check.")
            Exit Sub
        End If

        Dim row As Integer = -1, col As Integer = -1

        ' The selected box is found by scanning the grid. The outer row check ends the search once
        ' the inner loop has found the box.
        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is SelectedCell Then
                    row = r
                    col = c
                    Exit For
                End If
            Next

            If row <> -1 Then Exit For
        Next

        ' This happens when SelectedCell belongs to an earlier board.
        If row = -1 Then
            Exit Sub
        End If

        Dim foundWord As WordPlacement = Nothing

        ' The first word in PlacedWords that passes through this cell is taken, whatever
        ' CurrentDirection is, so at a crossing the word listed earlier is checked.
        For Each wp As WordPlacement In PlacedWords
            For i As Integer = 0 To wp.Word.Word.Length - 1
                Dim r As Integer = wp.Row
                Dim c As Integer = wp.Col

                If wp.Direction = Direction.Across Then
                    c += i
                Else
                    r += i
                End If

                If r = row AndAlso c = col Then
                    foundWord = wp
                    Exit For
                End If
            Next

            If foundWord IsNot Nothing Then Exit For
        Next

        If foundWord Is Nothing Then
            MessageBox.Show("No word found.")
            Exit Sub
        End If

        Dim isCorrect As Boolean = True

        For i As Integer = 0 To foundWord.Word.Word.Length - 1
            Dim r As Integer = foundWord.Row
            Dim c As Integer = foundWord.Col

            If foundWord.Direction = Direction.Across Then
                c += i
            Else
                r += i
            End If

            ' Empty letters count as wrong here too.
            Dim enteredLetter As String = Cells(r, c).Text.Trim().ToUpper()

            If enteredLetter <> Solution(r, c).ToString() Then
                Cells(r, c).BackColor = Color.LightCoral
                isCorrect = False
            Else
                Cells(r, c).BackColor = Color.LightGreen
            End If
        Next

        If isCorrect Then
            If CurrentPlayer IsNot Nothing Then
                CurrentPlayer.TotalWordsCorrect += 1
            End If

            AddPoints(CORRECT_WORD_POINTS)
            MessageBox.Show("Correct! Word: " & foundWord.Word.Word & Environment.NewLine &
                "+" & CORRECT_WORD_POINTS & " points")

        Else
            DeductPoints(INCORRECT_WORD_PENALTY)
            MessageBox.Show("Some letters are incorrect in this word." & Environment.NewLine &
                "-" & INCORRECT_WORD_PENALTY & " points")
        End If


    End Sub

    ''' <summary>
    ''' In builder mode, remembers the entered cell's coordinates as the start of the next word.
    ''' Otherwise, highlights the word through the cell in CurrentDirection.
    ''' </summary>
    Private Sub Cell_Enter(sender As Object, e As EventArgs)
        Dim box As TextBox = DirectCast(sender, TextBox)
        ' The text at focus time becomes the baseline that Cell_TextChanged compares against, so
        ' the first change after entering is recorded as one edit.
        box.Tag = box.Text

        SelectedCell = box


        If BuilderMode Then
            For r As Integer = 0 To GRID_SIZE - 1
                For c As Integer = 0 To GRID_SIZE - 1
                    If Cells(r, c) Is SelectedCell Then
                        BuilderStartRow = r
                        BuilderStartCol = c
                        Exit Sub
                    End If
                Next
            Next
        Else
            HighlightActiveWord()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the undo history and the cell colour in step with what the player typed. Tag holds the
    ''' value the box had after its last recorded edit, and Cell_Enter, Undo and Redo reset it to the
    ''' current text.
    ''' </summary>
    Private Sub Cell_TextChanged(sender As Object, e As EventArgs)
        Dim box As TextBox = DirectCast(sender, TextBox)

        ' Don't mark cell as correct if it's a revealed hint cell
        If box.BackColor = Color.LightYellow Then Exit Sub

        ' Find the cell coordinates
        Dim row As Integer = -1
        Dim col As Integer = -1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is box Then
                    row = r
                    col = c
                    Exit For
                End If
            Next

            If row <> -1 Then Exit For
        Next

        ' A box not found in Cells belongs to a discarded board.
        If row = -1 Then Exit Sub

        Dim oldValue As String = ""

        If box.Tag IsNot Nothing Then
            oldValue = box.Tag.ToString()
        End If


        ' Only real changes are recorded. A new edit clears RedoStack, because redoing older edits
        ' would no longer follow from the current text.
        If Not IsUndoRedoOperation AndAlso oldValue <> box.Text Then
            UndoStack.Push(New CellEdit With {
        .Row = row,
        .Col = col,
        .OldValue = oldValue,
        .NewValue = box.Text
    })

            RedoStack.Clear()


            ' Updating Tag makes this value the baseline for the next edit, so each keystroke gets
            ' its own undo entry.
            box.Tag = box.Text
        End If

        ' Clearing a cell resets it to white, but does not take back points already scored for it.
        If box.Text.Trim() = "" Then
            box.BackColor = Color.White
            Exit Sub
        End If


        Dim enteredLetter As Char = Char.ToUpper(box.Text(0))

        If enteredLetter = Solution(row, col) Then
            box.BackColor = Color.LightGreen

            ' HashSet.Add returns False for a cell already scored, so retyping a right letter
            ' never pays twice. New boards create new TextBoxes, so cells from earlier puzzles
            ' never match.
            If box Is TypedCell AndAlso ScoredCells.Add(box) Then
                AddPoints(CORRECT_LETTER_POINTS)

                If CurrentPlayer IsNot Nothing Then
                    CurrentPlayer.TotalLettersCorrect += 1
                End If
            End If
        Else
            box.BackColor = Color.LightCoral
        End If

        ' Moves on after a one-letter entry only when this box has focus, so text set from code in
        ' an unfocused cell does not move the caret.
        If box.Text.Length = 1 AndAlso box.Focused Then
            MoveToNextCell(row, col)
        End If

    End Sub

    ''' <summary>
    ''' Moves focus one step in CurrentDirection, jumping over black cells and stopping at the edge
    ''' without wrapping. Across from (3,4) with (3,5) black, focus goes to (3,6), which may be the
    ''' start of another word.
    ''' </summary>
    Private Sub MoveToNextCell(currentRow As Integer, currentCol As Integer)
        Dim r As Integer = currentRow
        Dim c As Integer = currentCol

        If CurrentDirection = Direction.Across Then
            c += 1
            While c < GRID_SIZE
                If Cells(r, c) IsNot Nothing AndAlso Cells(r, c).Enabled Then
                    Cells(r, c).Focus()
                    ' SelectAll makes the next keystroke replace the existing letter, since
                    ' MaxLength is 1.
                    Cells(r, c).SelectAll()
                    Exit While
                End If
                c += 1
            End While
        Else
            r += 1
            While r < GRID_SIZE
                If Cells(r, c) IsNot Nothing AndAlso Cells(r, c).Enabled Then
                    Cells(r, c).Focus()
                    Cells(r, c).SelectAll()
                    Exit While
                End If
                r += 1
            End While
        End If


    End Sub

    ''' <summary>
    ''' Once the key is released, moves on after a typed letter and forgets TypedCell, so only text
    ''' produced by the keystroke itself can score.
    ''' </summary>
    Private Sub Cell_KeyUp(sender As Object, e As KeyEventArgs)
        Dim box As TextBox = DirectCast(sender, TextBox)
        Dim typedHere As Boolean = box Is TypedCell
        TypedCell = Nothing

        ' Nothing happens for keys that typed no letter into this box, or when the box does not
        ' hold exactly one character.
        If Not typedHere OrElse box.Text.Length <> 1 Then Exit Sub

        Dim row As Integer = -1
        Dim col As Integer = -1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is box Then
                    row = r
                    col = c
                    Exit For
                End If
            Next

            If row <> -1 Then Exit For
        Next

        If row = -1 Then Exit Sub

        MoveToNextCell(row, col)
    End Sub

    ''' <summary>
    ''' Handles the direction toggle, Ctrl+Z and Ctrl+Y for undo and redo, and arrow navigation.
    ''' Every handled key sets SuppressKeyPress, so no character reaches the box.
    ''' </summary>
    Private Sub Cell_KeyDown(sender As Object, e As KeyEventArgs)

        ' Processes pending window messages before the key is handled.
        Application.DoEvents()

        Dim box As TextBox = DirectCast(sender, TextBox)

        ' Keys.Divide is the slash key on the numeric keypad.
        If e.KeyCode = Keys.Divide Then
            ToggleDirection()
            e.SuppressKeyPress = True
            Exit Sub
        End If


        Dim row As Integer = -1
        Dim col As Integer = -1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is box Then
                    row = r
                    col = c
                    Exit For
                End If
            Next

            If row <> -1 Then Exit For
        Next

        ' Cells of a discarded board do nothing, including undo and redo.
        If row = -1 Then Exit Sub

        If e.Control AndAlso e.KeyCode = Keys.Z Then
            Undo()
            e.SuppressKeyPress = True
            Exit Sub
        End If
        If e.Control AndAlso e.KeyCode = Keys.Y Then
            Redo()
            e.SuppressKeyPress = True
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Up
                ' The four-argument MoveToCell keeps stepping past black cells, so Up from (4,2)
                ' with (3,2) black lands on (2,2). At the edge, focus stays where it is.
                MoveToCell(row - 1, col, -1, 0)
            Case Keys.Down
                MoveToCell(row + 1, col, 1, 0)
            Case Keys.Left
                MoveToCell(row, col - 1, 0, -1)
            Case Keys.Right
                MoveToCell(row, col + 1, 0, 1)
            Case Else
                Exit Sub
        End Select

        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Focuses exactly one target cell, and does nothing if it is off the grid or black.
    ''' </summary>
    Private Sub MoveToCell(row As Integer, col As Integer)
        If row < 0 OrElse row >= GRID_SIZE Then Exit Sub
        If col < 0 OrElse col >= GRID_SIZE Then Exit Sub

        If Cells(row, col) IsNot Nothing AndAlso Cells(row, col).Enabled Then
            Cells(row, col).Focus()
            Cells(row, col).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Walks from (row, col) by the given step until it finds a letter cell or leaves the grid. A
    ''' start already outside the grid does nothing.
    ''' </summary>
    Private Sub MoveToCell(row As Integer, col As Integer, rowStep As Integer, colStep As Integer)
        While row >= 0 AndAlso row < GRID_SIZE AndAlso col >= 0 AndAlso col < GRID_SIZE
            If Cells(row, col) IsNot Nothing AndAlso Cells(row, col).Enabled Then
                Cells(row, col).Focus()
                Cells(row, col).SelectAll()
                Exit Sub
            End If
            row += rowStep
            col += colStep
        End While
    End Sub

    ''' <summary>
    ''' Switches between Across and Down, re-highlights the word for the new direction and shows the
    ''' enum name in the mode label.
    ''' </summary>
    Private Sub ToggleDirection()
        If CurrentDirection = Direction.Across Then
            CurrentDirection = Direction.Down
        Else
            CurrentDirection = Direction.Across
        End If

        HighlightActiveWord()
        lblMode.Text = "Mode: " & CurrentDirection.ToString()
    End Sub

    ''' <summary>
    ''' Numbers cells row by row, left to right, giving the next number to each letter cell that
    ''' starts an across or down run of at least two letters. With HELLO across from (1,1) and EARTH
    ''' down from (1,2), cell (1,1) starts an across run and gets 1. Cell (1,2) has a letter to its
    ''' left but "#" above and "A" below, so it gets 2. Numbers come from the letters in Solution,
    ''' not from PlacedWords.
    ''' </summary>
    Private Sub GenerateClueNumbers()
        Dim currentNumber As Integer = 1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                ' Old numbers are wiped first, since a cell that no longer starts a run must show
                ' none.
                ClueNumbers(r, c) = 0
            Next
        Next

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1

                If Solution(r, c) = "#"c OrElse Solution(r, c) = " "c Then Continue For
                If Not IsFilledCell(r, c) Then Continue For

                Dim startAcross As Boolean = False
                Dim startDown As Boolean = False


                ' An across run starts where the left neighbour is the edge, "#" or a builder
                ' space and the right neighbour holds a letter. A single isolated letter starts
                ' nothing.
                If c = 0 OrElse Solution(r, c - 1) = "#"c OrElse Solution(r, c - 1) = " "c Then
                    If c + 1 < GRID_SIZE AndAlso Solution(r, c + 1) <> "#"c AndAlso Solution(r, c + 1) <> " "c Then
                        startAcross = True
                    End If
                End If

                If r = 0 OrElse Solution(r - 1, c) = "#"c OrElse Solution(r - 1, c) = " "c Then
                    If r + 1 < GRID_SIZE AndAlso Solution(r + 1, c) <> "#"c AndAlso Solution(r + 1, c) <> " "c Then
                        startDown = True
                    End If
                End If


                ' If this starts a word, assign number
                If startAcross OrElse startDown Then
                    ' A cell that starts both an across and a down run gets one number, shared by
                    ' both clues.
                    ClueNumbers(r, c) = currentNumber
                    currentNumber += 1
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Paints the word through SelectedCell that runs in CurrentDirection light blue and the
    ''' selected cell deep blue. If no word in that direction covers the cell, only the previous
    ''' highlight is cleared.
    ''' </summary>
    Private Sub HighlightActiveWord()
        If SelectedCell Is Nothing Then Exit Sub

        ' Clears first so that the previous word gets its green or red back even when nothing new
        ' is found.
        ClearWordHighlight()

        Dim selRow As Integer = -1
        Dim selCol As Integer = -1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is SelectedCell Then
                    selRow = r
                    selCol = c
                    Exit For
                End If
            Next
            If selRow <> -1 Then Exit For
        Next

        If selRow = -1 Then Exit Sub

        Dim activeWord As WordPlacement = Nothing

        For Each wp As WordPlacement In PlacedWords
            If wp.Direction <> CurrentDirection Then Continue For

            For i As Integer = 0 To wp.Word.Word.Length - 1
                Dim r As Integer = wp.Row
                Dim c As Integer = wp.Col

                If wp.Direction = Direction.Across Then
                    c += i
                Else
                    r += i
                End If

                If r = selRow AndAlso c = selCol Then
                    activeWord = wp
                    Exit For
                End If
            Next

            If activeWord IsNot Nothing Then Exit For
        Next

        If activeWord Is Nothing Then Exit Sub

        For i As Integer = 0 To activeWord.Word.Word.Length - 1
            Dim r As Integer = activeWord.Row
            Dim c As Integer = activeWord.Col

            If activeWord.Direction = Direction.Across Then
                c += i
            Else
                r += i
            End If

            If Cells(r, c) IsNot Nothing Then
                Cells(r, c).BackColor = Color.LightBlue
                HighlightedCells.Add(Cells(r, c))
            End If
        Next

        SelectedCell.BackColor = Color.DeepSkyBlue
    End Sub
    ''' <summary>
    ''' Gives each previously highlighted cell the colour its contents earn: white if empty, green
    ''' if it matches Solution, red otherwise. A yellow hint cell in the list therefore turns green.
    ''' </summary>
    Private Sub ClearWordHighlight()
        For Each cell As TextBox In HighlightedCells
            ' Skip null (black squares or unassigned cells)
            If cell Is Nothing Then Continue For

            If cell.Text.Trim() = "" Then
                ' Empty cell → always reset
                cell.BackColor = Color.White
            Else
                ' Find coordinates
                Dim row As Integer = -1
                Dim col As Integer = -1

                For r As Integer = 0 To GRID_SIZE - 1
                    For c As Integer = 0 To GRID_SIZE - 1
                        If Cells(r, c) Is cell Then
                            row = r
                            col = c
                            Exit For
                        End If
                    Next

                    If row <> -1 Then Exit For
                Next

                If row <> -1 Then
                    ' Protect player's correct filled letters
                    If cell.Text.ToUpper() = Solution(row, col).ToString() Then
                        cell.BackColor = Color.LightGreen
                    Else
                        cell.BackColor = Color.LightCoral
                    End If
                End If
            End If
        Next

        HighlightedCells.Clear()
    End Sub
    ''' <summary>
    ''' Reads a puzzle text file. The first line is the grid size, and each later line is
    ''' dir|row|col|word|clue with an optional |category. A size or coordinate that is not a number
    ''' makes Integer.Parse throw. Resetting score, hints and the timer is left to the caller.
    ''' </summary>
    Private Sub LoadPuzzleFromFile(fileName As String)
        If Not File.Exists(fileName) Then
            MessageBox.Show("Puzzle file Not found.")
            Exit Sub
        End If

        Dim lines = File.ReadAllLines(fileName)

        If lines.Length = 0 Then
            MessageBox.Show("Puzzle file Is empty.")
            Exit Sub
        End If

        GRID_SIZE = Integer.Parse(lines(0).Trim())
        ReDim Cells(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim ClueNumbers(GRID_SIZE - 1, GRID_SIZE - 1)

        PlacedWords.Clear()

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                Solution(r, c) = "#"c
            Next
        Next

        For i As Integer = 1 To lines.Length - 1
            ' Blank lines, and lines with fewer than five fields, are ignored.
            If String.IsNullOrWhiteSpace(lines(i)) Then Continue For

            Dim parts = lines(i).Split("|"c)
            If parts.Length < 5 Then Continue For

            ' Any direction other than "A", in either case, is taken as Down.
            Dim dir As Direction =
            If(parts(0).ToUpper() = "A", Direction.Across, Direction.Down)

            Dim row As Integer = Integer.Parse(parts(1))
            Dim col As Integer = Integer.Parse(parts(2))
            Dim word As String = parts(3).Trim().ToUpper()
            Dim clue As String = parts(4).Trim()

            Dim category As String = "General"
            If parts.Length >= 6 Then
                category = parts(5).Trim()
            End If

            ' Rejects words that leave the grid. With GRID_SIZE 10, an across word of four letters
            ' at column 7 would need columns 7 to 10, so it is skipped with a message.
            If word.Length > GRID_SIZE OrElse row < 0 OrElse col < 0 OrElse
                If(dir = Direction.Across, row >= GRID_SIZE OrElse col + word.Length > GRID_SIZE, col >= GRID_SIZE OrElse row + word.Length > GRID_SIZE) Then
                MessageBox.Show("Skipped word '" & word & "' because it exceeds grid size.")
                Continue For
            End If

            ' Letters are not checked against earlier words here, so a later word overwrites an
            ' earlier one where they share a cell.
            If dir = Direction.Across Then
                PlaceWordAcross(row, col, word)
            Else
                PlaceWordDown(row, col, word)
            End If

            PlacedWords.Add(New WordPlacement With {
            .Row = row,
            .Col = col,
            .Direction = dir,
            .Word = New CrosswordWord(word, clue, category)
        })
        Next

        ' Numbers must exist before CreateBoard draws them and before LoadCluesFromWords sorts
        ' clues by them.
        GenerateClueNumbers()
        CreateBoard()
        LoadCluesFromWords()
        LoadCategories()

    End Sub

    ''' <summary>
    ''' Lists across clues, then down clues, each sorted by the number at the word's first cell and
    ''' shown as "number. [category] clue". It needs GenerateClueNumbers to have run on the current
    ''' grid.
    ''' </summary>
    Private Sub LoadCluesFromWords()
        lstClues.Items.Clear()

        lstClues.Items.Add("=== ACROSS ===")

        For Each wp In PlacedWords.
        Where(Function(x) x.Direction = Direction.Across).
        OrderBy(Function(x) GetClueNumber(x))

            lstClues.Items.Add(
            GetClueNumber(wp).ToString() & ". [" & wp.Word.Category & "] " & wp.Word.Clue
        )
        Next

        lstClues.Items.Add("")
        lstClues.Items.Add("=== DOWN ===")

        For Each wp In PlacedWords.
        Where(Function(x) x.Direction = Direction.Down).
        OrderBy(Function(x) GetClueNumber(x))

            lstClues.Items.Add(
            GetClueNumber(wp).ToString() & ". [" & wp.Word.Category & "] " & wp.Word.Clue
            )
        Next
    End Sub

    ''' <summary>
    ''' Loads a puzzle file, then resets the score to 100 regardless of difficulty, clears the hint
    ''' count and restarts the clock.
    ''' </summary>
    Private Sub btnLoadPuzzle_Click(sender As Object, e As EventArgs) Handles btnLoadPuzzle.Click
        Using ofd As New OpenFileDialog()
            ofd.Filter = "Text Files (*.txt)|*.txt"

            If ofd.ShowDialog() = DialogResult.OK Then
                LoadPuzzleFromFile(ofd.FileName)
                Score = 100
                HintsUsed = 0
                StartPuzzleTimer()
                lblScore.Text = "Score: 100"
                MessageBox.Show("Puzzle loaded.")

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Fills the category list with "All" followed by each distinct category of the current words,
    ''' and selects "All".
    ''' </summary>
    Private Sub LoadCategories()
        cmbCategory.Items.Clear()
        cmbCategory.Items.Add("All")

        For Each category As String In PlacedWords.Select(Function(w) w.Word.Category).Distinct()
            cmbCategory.Items.Add(category)
        Next

        cmbCategory.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each line is clue|word1,word2,...|category, and every word in the comma list becomes its own
    ''' entry with that clue. "Our planet|Earth,World|Science" gives EARTH and WORLD, both with the
    ''' clue "Our planet". Lines with fewer than two fields are skipped, and a missing category
    ''' becomes "General".
    ''' </summary>
    Private Sub LoadDictionary(fileName As String)
        DictionaryWords.Clear()

        If Not File.Exists(fileName) Then
            MessageBox.Show("Dictionary not found.")
            Exit Sub
        End If

        Dim lines = File.ReadAllLines(fileName)

        For Each line In lines
            If String.IsNullOrWhiteSpace(line) Then Continue For

            Dim parts = line.Split("|"c)
            If parts.Length < 2 Then Continue For

            Dim category As String = "General"
            If parts.Length >= 3 Then
                category = parts(2).Trim()
            End If

            Dim words = parts(1).Split(","c)

            For Each w In words
                Dim word = w.Trim()

                If word <> "" Then
                    DictionaryWords.Add(
                    New CrosswordWord(word, parts(0).Trim(), category)
                )
                End If
            Next
        Next

        ' Sorted alphabetically. The later length ordering in GenerateRandomPuzzle is stable, so
        ' words of equal length keep this order.
        DictionaryWords = DictionaryWords.OrderBy(Function(w) w.Word).ToList()
    End Sub

    ''' <summary>
    ''' Builds a puzzle from the dictionary. The longest usable word goes across the middle, then
    ''' each further candidate is tried at a crossing with the words already placed. This continues
    ''' until the difficulty's word count is reached or the candidates run out, so a puzzle can have
    ''' fewer words than the target. Candidates are 3 to GRID_SIZE letters long, longest first, and
    ''' at most 100 are considered.
    ''' </summary>
    Private Sub GenerateRandomPuzzle()
        ReDim Cells(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim ClueNumbers(GRID_SIZE - 1, GRID_SIZE - 1)

        PlacedWords.Clear()

        ' Clear grid
        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                Solution(r, c) = "#"c
            Next
        Next

        Dim wordCount As Integer

        Select Case CurrentDifficulty

            Case DifficultyLevel.Easy
                wordCount = 6

            Case DifficultyLevel.Medium
                wordCount = 10

            Case DifficultyLevel.Hard
                wordCount = 15

        End Select


        Dim selectedWords = DictionaryWords.Where(Function(w) w.Word.Length <= GRID_SIZE AndAlso
                                          w.Word.Length >= 3).OrderByDescending(Function(w) w.Word.Length).Take(100).ToList()


        ' With no candidates, the method returns before the numbers, board and clues are built.
        If selectedWords.Count = 0 Then Exit Sub

        ' Place first word in center
        PlaceFirstWord(selectedWords(0))

        ' Add intersecting words
        For i As Integer = 1 To selectedWords.Count - 1
            If PlacedWords.Count >= wordCount Then Exit For
            ' A candidate that cannot cross any placed word is skipped, not retried.
            PlaceWordByIntersection(selectedWords(i))
        Next

        GenerateClueNumbers()
        CreateBoard()
        LoadCluesFromWords()
        LoadCategories()
    End Sub


    ''' <summary>
    ''' Tries up to 100 random starts and directions, placing the word at the first one
    ''' CanPlaceAcross or CanPlaceDown accepts; after 100 failures the word is dropped without
    ''' notice. The start range keeps the word inside the grid: with GRID_SIZE 10 and a four-letter
    ''' word, the start is 0 to 6. A word much longer than GRID_SIZE gives Random.Next a negative
    ''' bound, which throws.
    ''' </summary>
    Private Sub PlaceRandomWord(cw As CrosswordWord)
        Dim placed As Boolean = False
        Dim attempts As Integer = 0

        Do While Not placed AndAlso attempts < 100
            attempts += 1

            Dim dir As Direction = CType(rnd.Next(2), Direction)

            Dim row As Integer
            Dim col As Integer

            If dir = Direction.Across Then
                row = rnd.Next(GRID_SIZE)
                col = rnd.Next(GRID_SIZE - cw.Word.Length + 1)

                If CanPlaceAcross(row, col, cw.Word) Then
                    PlaceWordAcross(row, col, cw.Word)
                    PlacedWords.Add(New WordPlacement With {
                    .Row = row,
                    .Col = col,
                    .Direction = dir,
                    .Word = cw
                    })
                    placed = True
                End If
            Else
                row = rnd.Next(GRID_SIZE - cw.Word.Length + 1)
                col = rnd.Next(GRID_SIZE)

                If CanPlaceDown(row, col, cw.Word) Then
                    PlaceWordDown(row, col, cw.Word)
                    PlacedWords.Add(New WordPlacement With {
                    .Row = row,
                    .Col = col,
                    .Direction = dir,
                    .Word = cw
                    })
                    placed = True
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' A word fits if each of its cells is black or already holds the same letter. The caller must
    ''' keep col plus length inside the grid, and neighbouring cells are not checked.
    ''' </summary>
    Private Function CanPlaceAcross(row As Integer, col As Integer, word As String) As Boolean
        If word.Length > GRID_SIZE Then Return False

        For i As Integer = 0 To word.Length - 1
            Dim ch As Char = Solution(row, col + i)

            If ch <> "#"c AndAlso ch <> word(i) Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Downward counterpart of CanPlaceAcross, with the same rules applied down a column.
    ''' </summary>
    Private Function CanPlaceDown(row As Integer, col As Integer, word As String) As Boolean
        If word.Length > GRID_SIZE Then Return False

        For i As Integer = 0 To word.Length - 1
            Dim ch As Char = Solution(row + i, col)

            If ch <> "#"c AndAlso ch <> word(i) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' SetDifficulty runs first, so that GRID_SIZE, the hint allowance and the starting score match
    ''' the chosen level before the grid is built.
    ''' </summary>
    Private Sub btnRandomPuzzle_Click(sender As Object, e As EventArgs) Handles btnRandomPuzzle.Click
        HintsUsed = 0
        SetDifficulty(CurrentDifficulty)
        lblScore.Text = "Score: " & Score
        GenerateRandomPuzzle()
        StartPuzzleTimer()
    End Sub

    ''' <summary>
    ''' Entering builder mode replaces the puzzle with an empty grid of spaces. Leaving it renumbers
    ''' and redraws the grid from the builder words and starts the clock. Unused cells stay spaces,
    ''' which CreateBoard draws as white boxes but IsFilledCell leaves out of checking.
    ''' </summary>
    Private Sub btnBuilderMode_Click(sender As Object, e As EventArgs) Handles BtnBuilderMode.Click
        BuilderMode = Not BuilderMode

        If BuilderMode Then
            MessageBox.Show("Crossword Builder Mode Enabled" & Environment.NewLine &
            "Click a starting cell and add words.")
            CreateBlankPuzzle()
            BtnBuilderMode.Text = "Play Mode"
        Else
            MessageBox.Show("Play Mode Enabled")
            BtnBuilderMode.Text = "Builder Mode"
            GenerateClueNumbers()
            CreateBoard()
            LoadCluesFromWords()
            StartPuzzleTimer()
        End If
    End Sub

    ''' <summary>
    ''' Sets every cell to a space instead of "#", which is what CanPlaceAcrossBuilder and
    ''' CanPlaceDownBuilder treat as free.
    ''' </summary>
    Private Sub CreateBlankPuzzle()
        ReDim Cells(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim ClueNumbers(GRID_SIZE - 1, GRID_SIZE - 1)

        BuilderWords.Clear()
        PlacedWords.Clear()

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                Solution(r, c) = " "c
            Next
        Next

        CreateBoard()
    End Sub

    ''' <summary>
    ''' Places one builder word at the last start cell entered, in CurrentDirection, after asking
    ''' for the word, clue and category. Cancelling the word prompt gives an empty string and stops.
    ''' </summary>
    Private Sub btnAddWord_Click(sender As Object, e As EventArgs) Handles btnAddWord.Click
        If Not BuilderMode Then Exit Sub
        If BuilderStartRow = -1 Then
            MessageBox.Show("Select a starting cell.")
            Exit Sub
        End If

        Dim word As String = InputBox("Enter word").Trim().ToUpper()
        If word = "" Then Exit Sub

        If word.Length > GRID_SIZE Then
            MessageBox.Show("Word is longer than the puzzle size (" & GRID_SIZE & ").")
            Exit Sub
        End If

        Dim clue As String = InputBox("Enter clue")

        Dim category As String = InputBox("Category", , "General")

        Dim dir As Direction = CurrentDirection

        If dir = Direction.Across Then
            If Not CanPlaceAcrossBuilder(BuilderStartRow, BuilderStartCol, word) Then
                MessageBox.Show("Cannot place word.")
                Exit Sub
            End If

            PlaceWordAcross(BuilderStartRow, BuilderStartCol, word)
        Else
            If Not CanPlaceDownBuilder(BuilderStartRow, BuilderStartCol, word) Then
                MessageBox.Show("Cannot place word.")
                Exit Sub
            End If

            PlaceWordDown(BuilderStartRow, BuilderStartCol, word)
        End If

        BuilderWords.Add(New WordPlacement With {
        .Row = BuilderStartRow,
        .Col = BuilderStartCol,
        .Direction = dir,
        .Word = New CrosswordWord(word, clue, category)
    })

        ' From here on, PlacedWords and BuilderWords are one list, so every method that reads
        ' PlacedWords sees all the builder words.
        PlacedWords = BuilderWords

        GenerateClueNumbers()
        ' Redrawing creates new TextBoxes, so letters typed into the builder grid are discarded.
        ' BuilderStartRow and BuilderStartCol keep the old start cell.
        CreateBoard()
        LoadCluesFromWords()
    End Sub

    ''' <summary>
    ''' Accepts the word when it stays inside the row and each cell is a space or already holds the
    ''' same letter. With GRID_SIZE 8, "CAT" from column 5 ends at column 7 and fits; from column 6
    ''' it does not, because 6 + 3 &gt; 8.
    ''' </summary>
    Private Function CanPlaceAcrossBuilder(row As Integer, col As Integer, word As String) As Boolean
        If word.Length > GRID_SIZE Then
            Return False
        End If

        If col + word.Length > GRID_SIZE Then
            Return False
        End If

        For i As Integer = 0 To word.Length - 1
            Dim overlapCell As Char = Solution(row, col + i)
            If overlapCell <> " "c AndAlso overlapCell <> word(i) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Downward counterpart of CanPlaceAcrossBuilder, bounded by row plus word length.
    ''' </summary>
    Private Function CanPlaceDownBuilder(row As Integer, col As Integer, word As String) As Boolean

        If word.Length > GRID_SIZE Then
            Return False
        End If

        If row + word.Length > GRID_SIZE Then
            Return False
        End If


        For i As Integer = 0 To word.Length - 1
            Dim overlapCell As Char = Solution(row + i, col)
            If overlapCell <> " "c AndAlso overlapCell <> word(i) Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' After ValidateCrossword approves the puzzle, writes it in the format LoadPuzzleFromFile
    ''' reads, always including the category field.
    ''' </summary>
    Private Sub btnSavePuzzle_Click(sender As Object, e As EventArgs) Handles btnSavePuzzle.Click
        If Not ValidateCrossword() Then
            Exit Sub
        End If

        Using sfd As New SaveFileDialog()
            sfd.Filter = "Puzzle Files (*.txt)|*.txt"

            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim lines As New List(Of String)

            lines.Add(GRID_SIZE.ToString())

            For Each wp In PlacedWords
                lines.Add(
                If(wp.Direction = Direction.Across, "A", "D") & "|" &
                wp.Row & "|" &
                wp.Col & "|" &
                wp.Word.Word & "|" &
                wp.Word.Clue & "|" & wp.Word.Category
            )
            Next

            File.WriteAllLines(sfd.FileName, lines)

            MessageBox.Show("Puzzle saved successfully.")
        End Using
    End Sub

    ''' <summary>
    ''' Writes the same file format as btnSavePuzzle_Click, but without validation.
    ''' </summary>
    Private Sub ExportPuzzle()
        Using sfd As New SaveFileDialog()
            sfd.Filter = "Crossword Puzzle (*.txt)|*.txt"

            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim lines As New List(Of String)

            lines.Add(GRID_SIZE.ToString())

            For Each wp In PlacedWords
                lines.Add(
                    If(wp.Direction = Direction.Across, "A", "D") & "|" &
                    wp.Row & "|" &
                    wp.Col & "|" &
                    wp.Word.Word & "|" &
                    wp.Word.Clue & "|" & wp.Word.Category
                )
            Next

            File.WriteAllLines(sfd.FileName, lines)

            MessageBox.Show("Puzzle exported successfully.")
        End Using
    End Sub

    ''' <summary>
    ''' Loads through LoadPuzzleFromFile, then resets the score to 100 and hints to 0 and restarts
    ''' the clock.
    ''' </summary>
    Private Sub ImportPuzzle()
        Using ofd As New OpenFileDialog()
            ofd.Filter = "Crossword Puzzle (*.txt)|*.txt"

            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub

            LoadPuzzleFromFile(ofd.FileName)

            Score = 100
            HintsUsed = 0
            lblScore.Text = "Score: 100"

            StartPuzzleTimer()

            MessageBox.Show("Puzzle imported successfully.")
        End Using
    End Sub

    Private Sub btnImportPuzzle_Click(sender As Object, e As EventArgs) Handles btnImportPuzzle.Click
        ImportPuzzle()
    End Sub

    Private Sub btnExportPuzzle_Click(sender As Object, e As EventArgs) Handles btnExportPuzzle.Click
        ExportPuzzle()
    End Sub

    ''' <summary>
    ''' Puts the puzzle-file text on the clipboard, the same lines that ExportPuzzle writes.
    ''' </summary>
    Private Sub ExportPuzzleToClipboard()
        Dim sb As New StringBuilder()

        sb.AppendLine(GRID_SIZE.ToString())

        For Each wp In PlacedWords
            sb.AppendLine(
            If(wp.Direction = Direction.Across, "A", "D") & "|" &
            wp.Row & "|" &
            wp.Col & "|" &
            wp.Word.Word & "|" &
            wp.Word.Clue & "|" &
            wp.Word.Category
        )
        Next

        Clipboard.SetText(sb.ToString())

        MessageBox.Show("Puzzle copied to clipboard.")
    End Sub

    ''' <summary>
    ''' Writes the clipboard text to a temporary file so that LoadPuzzleFromFile can parse it, then
    ''' deletes the file. Score and timer are left as they were.
    ''' </summary>
    Private Sub ImportPuzzleFromClipboard()
        If Not Clipboard.ContainsText() Then Exit Sub

        Dim tempFile As String = Path.Combine(
        Path.GetTempPath(),
        "clipboardPuzzle.txt"
    )

        File.WriteAllText(tempFile, Clipboard.GetText())

        LoadPuzzleFromFile(tempFile)

        File.Delete(tempFile)
    End Sub

    ''' <summary>
    ''' True for cells holding an answer letter, and false for black "#" cells and blank builder
    ''' cells.
    ''' </summary>
    Private Function IsFilledCell(r As Integer, c As Integer) As Boolean
        Return Solution(r, c) <> "#"c AndAlso Solution(r, c) <> " "c
    End Function

    Private Sub btnScoring_Click(sender As Object, e As EventArgs) Handles btnScoring.Click
        ShowScoringSystem()
    End Sub

    ''' <summary>
    ''' Maps Score to 0 to 5 stars by bands. A score of 95 is at least 75 but under 100, so it gets
    ''' 2 stars; 140 or more gets 5.
    ''' </summary>
    Private Function GetStarRating() As Integer
        If Score >= 140 Then
            Return 5
        ElseIf Score >= 120 Then
            Return 4
        ElseIf Score >= 100 Then
            Return 3
        ElseIf Score >= 75 Then
            Return 2
        ElseIf Score >= 50 Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Draws filled stars for the rating and hollow ones for the rest, always five in total.
    ''' </summary>
    Private Sub UpdateStarRating()
        Dim stars As Integer = GetStarRating()

        lblStars.Text =
        "Rating: " & New String("★"c, stars) & New String("☆"c, 5 - stars)

    End Sub

    ''' <summary>
    ''' A missing or unreadable file leaves HighScore at 0, since TryParse sets its result to 0 on
    ''' failure.
    ''' </summary>
    Private Sub LoadHighScore()
        If File.Exists(HIGH_SCORE_FILE) Then
            Integer.TryParse(File.ReadAllText(HIGH_SCORE_FILE), HighScore)
        End If

        lblHighScore.Text = "High Score: " & HighScore
    End Sub

    Private Sub SaveHighScore()
        File.WriteAllText(HIGH_SCORE_FILE, HighScore.ToString())
    End Sub

    ''' <summary>
    ''' Writes the file every time Score rises above the record, so the record survives even an
    ''' unfinished puzzle.
    ''' </summary>
    Private Sub CheckHighScore()
        If Score > HighScore Then
            HighScore = Score
            lblHighScore.Text = "High Score: " & HighScore
            SaveHighScore()
        End If
    End Sub

    ''' <summary>
    ''' Zeroes the clock and clears PuzzleCompleted, so the new puzzle can be completed and scored.
    ''' </summary>
    Private Sub StartPuzzleTimer()
        ElapsedSeconds = 0
        PuzzleCompleted = False

        lblTimer.Text = "Time: 00:00"

        PuzzleTimer.Start()
    End Sub

    Private Sub StopPuzzleTimer()
        PuzzleTimer.Stop()
    End Sub

    ''' <summary>
    ''' Adds one second and shows the time as mm:ss, so 75 seconds shows 01:15. Ticks after
    ''' completion are ignored.
    ''' </summary>
    Private Sub PuzzleTimer_Tick(sender As Object, e As EventArgs)
        If PuzzleCompleted Then Exit Sub

        ElapsedSeconds += 1

        Dim minutes As Integer = ElapsedSeconds \ 60
        Dim seconds As Integer = ElapsedSeconds Mod 60

        lblTimer.Text = "Time: " & minutes.ToString("00") & ":" & seconds.ToString("00")

    End Sub

    ''' <summary>
    ''' Accepts only lines with exactly two fields and a whole number of seconds, and skips the
    ''' rest. The order is kept as SaveBestTimes wrote it, which is fastest first.
    ''' </summary>
    Private Sub LoadBestTimes()
        BestTimes.Clear()

        If Not File.Exists(BEST_TIMES_FILE) Then Exit Sub

        Dim lines = File.ReadAllLines(BEST_TIMES_FILE)

        For Each line In lines
            Dim parts = line.Split("|"c)

            If parts.Length = 2 Then
                Dim secs As Integer
                If Integer.TryParse(parts(1), secs) Then
                    BestTimes.Add(New TimeRecord With {
                    .PlayerName = parts(0),
                    .Seconds = secs
                })
                End If
            End If
        Next
    End Sub

    Private Sub SaveBestTimes()
        Dim lines As New List(Of String)

        For Each rec In BestTimes
            lines.Add(rec.PlayerName & "|" & rec.Seconds)
        Next

        File.WriteAllLines(BEST_TIMES_FILE, lines)
    End Sub

    ''' <summary>
    ''' Adds the time, sorts fastest first and keeps ten entries. An eleventh entry slower than all
    ''' the others is dropped at once, and equal times keep their insertion order.
    ''' </summary>
    Private Sub AddBestTime(playerName As String, seconds As Integer)
        BestTimes.Add(New TimeRecord With {
        .PlayerName = playerName,
        .Seconds = seconds
    })

        BestTimes = BestTimes.OrderBy(Function(t) t.Seconds).Take(10).ToList()


        SaveBestTimes()
    End Sub

    Private Sub ShowBestTimes()
        If BestTimes.Count = 0 Then
            MessageBox.Show("No records yet.")
            Exit Sub
        End If

        Dim sb As New StringBuilder()

        sb.AppendLine("BEST TIME RECORDS")
        sb.AppendLine("")

        Dim rank As Integer = 1

        For Each rec In BestTimes
            Dim minutes As Integer = rec.Seconds \ 60
            Dim secs As Integer = rec.Seconds Mod 60

            sb.AppendLine(
            rank & ". " &
            rec.PlayerName & " - " &
            minutes.ToString("00") & ":" &
            secs.ToString("00")
        )

            rank += 1
        Next

        MessageBox.Show(sb.ToString())
    End Sub


    Private Sub btnBestTimes_Click(sender As Object, e As EventArgs) Handles btnBestTimes.Click
        ShowBestTimes()
    End Sub

    ''' <summary>
    ''' Parses the saved date with the current culture, matching how SaveDailyChallenge wrote it. A
    ''' failed parse leaves Date.MinValue, which means no completion.
    ''' </summary>
    Private Sub LoadDailyChallenge()
        If File.Exists(DAILY_CHALLENGE_FILE) Then
            Date.TryParse(File.ReadAllText(DAILY_CHALLENGE_FILE), LastDailyCompletion)
        End If
    End Sub

    ''' <summary>
    ''' Only the date is stored, so a completion counts for the whole calendar day.
    ''' </summary>
    Private Sub SaveDailyChallenge()
        File.WriteAllText(DAILY_CHALLENGE_FILE, Date.Today.ToShortDateString())
    End Sub

    ''' <summary>
    ''' Starts a 15-minute countdown alongside the normal clock, on a puzzle seeded by today's date,
    ''' and resets the score to 100 after the puzzle is built.
    ''' </summary>
    Private Sub StartDailyChallenge()
        If LastDailyCompletion = Date.Today Then
            MessageBox.Show("You have already completed today's challenge.")
            Exit Sub
        End If

        DailyChallengeMode = True
        DailyChallengeSecondsRemaining = DAILY_CHALLENGE_TIME
        lblDailyTimer.Text = "Daily: 15:00"

        DailyChallengeTimer.Interval = 1000
        ' Removing the handler first keeps a single Tick subscription however many challenges are
        ' started. RemoveHandler does nothing when no handler is attached.
        RemoveHandler DailyChallengeTimer.Tick, AddressOf DailyChallengeTimer_Tick
        AddHandler DailyChallengeTimer.Tick, AddressOf DailyChallengeTimer_Tick
        DailyChallengeTimer.Start()

        GenerateDailyChallengePuzzle()
        StartPuzzleTimer()

        Score = 100
        lblScore.Text = "Score: 100"

        MessageBox.Show(
        "Daily Challenge Started!" & Environment.NewLine &
        "Complete the puzzle within 15 minutes."
    )
    End Sub

    ''' <summary>
    ''' Counts down one second per tick, so from 900 the first tick shows 14:59. At zero the mode
    ''' ends but the puzzle stays playable; only the daily bonus and count are lost, since
    ''' btnCheck_Click tests DailyChallengeMode.
    ''' </summary>
    Private Sub DailyChallengeTimer_Tick(sender As Object, e As EventArgs)
        DailyChallengeSecondsRemaining -= 1

        Dim minutes As Integer = DailyChallengeSecondsRemaining \ 60
        Dim seconds As Integer = DailyChallengeSecondsRemaining Mod 60

        lblDailyTimer.Text = "Daily: " & minutes.ToString("00") & ":" & seconds.ToString("00")

        If DailyChallengeSecondsRemaining <= 0 Then
            DailyChallengeTimer.Stop()
            MessageBox.Show("Time's up!" & Environment.NewLine &
            "Daily Challenge failed.")

            DailyChallengeMode = False
        End If
    End Sub

    Private Sub btnDailyChallenge_Click(sender As Object, e As EventArgs) Handles btnDailyChallenge.Click
        StartDailyChallenge()
    End Sub

    ''' <summary>
    ''' Turns the date into an eight-digit yyyyMMdd number, which fits in an Integer, so everyone
    ''' gets the same seed on the same day.
    ''' </summary>
    Private Function GetDailySeed() As Integer
        Return Integer.Parse(Date.Today.ToString("yyyyMMdd"))
    End Function

    ''' <summary>
    ''' Replaces rnd with a generator seeded from the date, then builds the puzzle. rnd keeps that
    ''' seeded generator for later hint and reveal picks.
    ''' </summary>
    Private Sub GenerateDailyChallengePuzzle()
        rnd = New Random(GetDailySeed())
        GenerateRandomPuzzle()
    End Sub


    ''' <summary>
    ''' Reads one profile per line in PlayerProfile.ToString order. Lines with fewer than 11 fields
    ''' are skipped, and a non-numeric statistic makes Integer.Parse throw.
    ''' </summary>
    Private Sub LoadProfiles()
        Profiles.Clear()

        If Not File.Exists(PROFILES_FILE) Then Exit Sub

        Dim lines = File.ReadAllLines(PROFILES_FILE)

        For Each line In lines
            Dim parts = line.Split("|"c)

            If parts.Length < 11 Then Continue For

            Profiles.Add(New PlayerProfile With {
            .UserName = parts(0),
            .GamesPlayed = Integer.Parse(parts(1)),
            .GamesWon = Integer.Parse(parts(2)),
            .TotalScore = Integer.Parse(parts(3)),
            .BestScore = Integer.Parse(parts(4)),
            .BestTime = Integer.Parse(parts(5)),
            .HintsUsed = Integer.Parse(parts(6)),
            .PuzzlesCompleted = Integer.Parse(parts(7)),
            .TotalLettersCorrect = Integer.Parse(parts(8)),
            .TotalWordsCorrect = Integer.Parse(parts(9)),
            .DailyChallengesCompleted = Integer.Parse(parts(10))
        })
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the whole file from Profiles.
    ''' </summary>
    Private Sub SaveProfiles()
        Dim lines As New List(Of String)

        For Each profile In Profiles
            lines.Add(profile.ToString())
        Next

        File.WriteAllLines(PROFILES_FILE, lines)
    End Sub

    ''' <summary>
    ''' Finds a profile by name, ignoring case, or creates a new one. A blank or cancelled name
    ''' leaves CurrentPlayer as Nothing, and the game then runs without statistics.
    ''' </summary>
    Private Sub LoginPlayer()
        Dim playerName As String = InputBox("Enter your name:", "Player Login", "Player")
        If playerName.Trim() = "" Then Exit Sub

        CurrentPlayer =
            Profiles.FirstOrDefault(Function(x) x.UserName.ToUpper() = playerName.ToUpper())

        If CurrentPlayer Is Nothing Then
            CurrentPlayer = New PlayerProfile With {.UserName = playerName}

            Profiles.Add(CurrentPlayer)

            MessageBox.Show("New Profile Created: " & playerName)
        End If

        lblPlayer.Text = "Player: " & CurrentPlayer.UserName


    End Sub

    ''' <summary>
    ''' The average uses integer division, so a TotalScore of 250 over 3 games shows 83. Best Time
    ''' shows 0 until a puzzle is completed.
    ''' </summary>
    Private Sub ShowCurrentProfile()
        If CurrentPlayer Is Nothing Then Exit Sub

        Dim avgScore As Integer = 0
        If CurrentPlayer.GamesPlayed > 0 Then
            avgScore = CurrentPlayer.TotalScore \ CurrentPlayer.GamesPlayed
        End If

        MessageBox.Show(
    "PLAYER PROFILE" & Environment.NewLine & Environment.NewLine &
    "Name: " & CurrentPlayer.UserName & Environment.NewLine &
    "Games Played: " & CurrentPlayer.GamesPlayed & Environment.NewLine &
    "Games Won: " & CurrentPlayer.GamesWon & Environment.NewLine &
    "Best Score: " & CurrentPlayer.BestScore & Environment.NewLine &
    "Average Score: " & avgScore & Environment.NewLine &
    "Best Time: " & CurrentPlayer.BestTime &
    " sec" & Environment.NewLine & "Difficulty: " & CurrentDifficulty.ToString() & Environment.NewLine & Environment.NewLine &
    "Hints Used: " & CurrentPlayer.HintsUsed
)

    End Sub

    Private Sub btnProfile_Click(sender As Object, e As EventArgs) Handles btnProfile.Click
        ShowCurrentProfile()
    End Sub

    ''' <summary>
    ''' Lists every profile by best score, highest first.
    ''' </summary>
    Private Sub ShowLeaderboard()
        Dim sb As New StringBuilder()

        sb.AppendLine("PLAYER LEADERBOARD")
        sb.AppendLine()

        Dim rank As Integer = 1

        For Each profile In Profiles.
        OrderByDescending(Function(x) x.BestScore)
            sb.AppendLine(
            rank & ". " &
            profile.UserName & " - Score: " & profile.BestScore
        )

            rank += 1
        Next

        MessageBox.Show(sb.ToString())
    End Sub

    Private Sub btnLeaderboard_Click(sender As Object, e As EventArgs) Handles btnLeaderBoard.Click
        ShowLeaderboard()
    End Sub

    ''' <summary>
    ''' Uses floating-point division, so 3 wins in 4 games shows 75.0% and the average keeps one
    ''' decimal. With zero games, both show 0 instead of dividing by zero.
    ''' </summary>
    Private Sub ShowPlayerStatistics()
        If CurrentPlayer Is Nothing Then Exit Sub

        Dim avgScore As Double = 0
        If CurrentPlayer.GamesPlayed > 0 Then
            avgScore = CurrentPlayer.TotalScore / CurrentPlayer.GamesPlayed
        End If

        Dim winPercent As Double = 0
        If CurrentPlayer.GamesPlayed > 0 Then
            winPercent = (CurrentPlayer.GamesWon / CurrentPlayer.GamesPlayed) * 100
        End If

        MessageBox.Show(
    "STATISTICS: PLAYER STATISTICS" & Environment.NewLine & Environment.NewLine &
    "Player: " & CurrentPlayer.UserName & Environment.NewLine &
    "Games Played: " & CurrentPlayer.GamesPlayed & Environment.NewLine &
    "Games Won: " & CurrentPlayer.GamesWon & Environment.NewLine &
    "Win Rate: " & winPercent.ToString("0.0") & "%" & Environment.NewLine &
    "Puzzles Completed: " & CurrentPlayer.PuzzlesCompleted & Environment.NewLine &
    "Total Score: " & CurrentPlayer.TotalScore & Environment.NewLine &
    "Average Score: " & avgScore.ToString("0.0") & Environment.NewLine &
    "Best Score: " & CurrentPlayer.BestScore & Environment.NewLine &
    "Best Time: " & CurrentPlayer.BestTime & " sec" & Environment.NewLine &
    "Correct Letters: " & CurrentPlayer.TotalLettersCorrect & Environment.NewLine &
    "Correct Words: " & CurrentPlayer.TotalWordsCorrect & Environment.NewLine &
    "Hints Used: " & CurrentPlayer.HintsUsed & Environment.NewLine &
    "Daily Challenges Completed: " & CurrentPlayer.DailyChallengesCompleted & Environment.NewLine &
    "Difficulty: " & CurrentDifficulty.ToString(),
    "Player Statistics"
)
    End Sub

    Private Sub btnStatistics_Click(sender As Object, e As EventArgs) Handles btnStatistics.Click
        ShowPlayerStatistics()
    End Sub

    ''' <summary>
    ''' Creates the achievements, all locked. UnlockAchievement finds them by exact name, so
    ''' renaming an entry here means renaming it in CheckAchievements too.
    ''' </summary>
    Private Sub InitializeAchievements()
        Achievements.Clear()

        Achievements.Add(New Achievement(
        "First Puzzle",
        "Complete your first crossword"
    ))

        Achievements.Add(New Achievement(
        "Crossword Enthusiast",
        "Complete 10 puzzles"
    ))

        Achievements.Add(New Achievement(
        "Crossword Master",
        "Complete 50 puzzles"
    ))

        Achievements.Add(New Achievement(
        "Perfect Solver",
        "Complete a puzzle without hints"
    ))

        Achievements.Add(New Achievement(
        "Speed Runner",
        "Finish under 5 minutes"
    ))

        Achievements.Add(New Achievement(
        "Word Expert",
        "Correct 100 words"
    ))

        Achievements.Add(New Achievement(
        "Letter Genius",
        "Correct 1000 letters"
    ))

        Achievements.Add(New Achievement(
        "Daily Challenger",
        "Complete 10 Daily Challenges"
    ))


        Achievements.Add(New Achievement(
        "High Scorer",
        "Reach 200 points"
    ))

        Achievements.Add(New Achievement(
        "Legend",
        "Reach 500 points"
    ))
    End Sub

    ''' <summary>
    ''' Unknown names and already-unlocked entries do nothing, so each achievement is announced at
    ''' most once per session.
    ''' </summary>
    Private Sub UnlockAchievement(name As String)
        Dim ach As Achievement = Achievements.
        FirstOrDefault(Function(a) a.Name = name)

        If ach Is Nothing Then Exit Sub
        If ach.Unlocked Then Exit Sub

        ach.Unlocked = True

        MessageBox.Show(
        "🏆 ACHIEVEMENT UNLOCKED!" & Environment.NewLine &
        ach.Name & Environment.NewLine &
        ach.Description
    )
    End Sub

    ''' <summary>
    ''' Runs when a puzzle is completed. The count-based goals read the lifetime profile totals,
    ''' while the point goals read only the Score of this puzzle.
    ''' </summary>
    Private Sub CheckAchievements()
        If CurrentPlayer Is Nothing Then Exit Sub

        If CurrentPlayer.PuzzlesCompleted >= 1 Then
            UnlockAchievement("First Puzzle")
        End If

        If CurrentPlayer.PuzzlesCompleted >= 10 Then
            UnlockAchievement("Crossword Enthusiast")
        End If

        If CurrentPlayer.PuzzlesCompleted >= 50 Then
            UnlockAchievement("Crossword Master")
        End If

        If HintsUsed = 0 AndAlso PuzzleCompleted Then
            UnlockAchievement("Perfect Solver")
        End If

        If ElapsedSeconds <= SPEED_RUN_LIMIT AndAlso PuzzleCompleted Then
            UnlockAchievement("Speed Runner")
        End If

        If CurrentPlayer.TotalWordsCorrect >= 100 Then
            UnlockAchievement("Word Expert")
        End If

        If CurrentPlayer.TotalLettersCorrect >= 1000 Then
            UnlockAchievement("Letter Genius")
        End If

        If CurrentPlayer.DailyChallengesCompleted >= 10 Then
            UnlockAchievement("Daily Challenger")
        End If

        If Score >= 200 Then
            UnlockAchievement("High Scorer")
        End If

        If Score >= 500 Then
            UnlockAchievement("Legend")
        End If
    End Sub

    ''' <summary>
    ''' Lists each achievement with a tick if unlocked or a cross if locked, followed by its
    ''' description on an indented line.
    ''' </summary>
    Private Sub btnAchievements_Click(sender As Object, e As EventArgs) Handles btnAchievements.Click
        Dim sb As New StringBuilder()

        sb.AppendLine("ACHIEVEMENTS")
        sb.AppendLine()

        For Each ach In Achievements
            sb.AppendLine(
            If(ach.Unlocked, "✓ ", "✗ ") &
            ach.Name
        )

            sb.AppendLine(
            "   " & ach.Description
        )

            sb.AppendLine()
        Next

        MessageBox.Show(sb.ToString())
    End Sub

    ''' <summary>
    ''' Sets grid size, hint allowance, starting score and speed-run limit for the level: Easy is
    ''' 8x8, 8 hints, 150 points, 600 s; Medium is 10x10, 5, 100, 300 s; Hard is 15x15, 3, 75, 180
    ''' s. It does not rebuild the board, so callers generate a puzzle afterwards.
    ''' </summary>
    Private Sub SetDifficulty(level As DifficultyLevel)
        CurrentDifficulty = level

        Select Case level

            Case DifficultyLevel.Easy
                GRID_SIZE = 8
                MAX_HINTS_CURRENT = 8
                Score = 150

            Case DifficultyLevel.Medium
                GRID_SIZE = 10
                MAX_HINTS_CURRENT = 5
                Score = 100

            Case DifficultyLevel.Hard
                GRID_SIZE = 15
                MAX_HINTS_CURRENT = 3
                Score = 75

        End Select

        ' Speed run scaled by difficulty
        Select Case level

            Case DifficultyLevel.Easy
                SPEED_RUN_LIMIT = 10 * 60

            Case DifficultyLevel.Medium
                SPEED_RUN_LIMIT = 5 * 60

            Case DifficultyLevel.Hard
                SPEED_RUN_LIMIT = 3 * 60

        End Select

        lblDifficulty.Text = "Difficulty: " & level.ToString()
    End Sub

    ''' <summary>
    ''' Every change of level deals a new random puzzle and restarts the clock, discarding the
    ''' current one.
    ''' </summary>
    Private Sub cmbDifficulty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDifficulty.SelectedIndexChanged
        Select Case cmbDifficulty.Text
            Case "Easy"
                SetDifficulty(DifficultyLevel.Easy)

            Case "Medium"
                SetDifficulty(DifficultyLevel.Medium)

            Case "Hard"
                SetDifficulty(DifficultyLevel.Hard)

        End Select
        btnRandomPuzzle_Click(sender, e)
    End Sub

    Private Sub btnSaveGame_Click(sender As Object, e As EventArgs) Handles btnSaveGame.Click
        Using sfd As New SaveFileDialog()
            sfd.Filter = "Save Game (*.txt)|*.txt"

            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub

            SaveGame(sfd.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Writes three sections: [GAME] with key=value settings, [WORDS] in puzzle-file format, and
    ''' [BOARD] with row|col|text for every letter cell, empty ones included. GridSize comes first
    ''' because LoadGame reallocates the grid when it reads that key.
    ''' </summary>
    Private Sub SaveGame(fileName As String)
        Dim lines As New List(Of String)

        'Game State
        lines.Add("[GAME]")
        lines.Add("GridSize=" & GRID_SIZE)
        lines.Add("Score=" & Score)
        lines.Add("HintsUsed=" & HintsUsed)
        lines.Add("ElapsedSeconds=" & ElapsedSeconds)
        lines.Add("Direction=" & CurrentDirection.ToString())
        lines.Add("Difficulty=" & CurrentDifficulty.ToString())
        ' The Boolean is written as True or False, which Boolean.Parse reads back.
        lines.Add("DailyChallenge=" & DailyChallengeMode)

        lines.Add("")

        'Puzzle Words
        lines.Add("[WORDS]")

        For Each wp In PlacedWords
            lines.Add(
            If(wp.Direction = Direction.Across, "A", "D") & "|" &
            wp.Row & "|" &
            wp.Col & "|" &
            wp.Word.Word & "|" &
            wp.Word.Clue & "|" &
            wp.Word.Category
        )
        Next

        lines.Add("")

        'Player Input Values
        lines.Add("[BOARD]")

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) IsNot Nothing Then
                    lines.Add(
                    r & "|" &
                    c & "|" &
                    Cells(r, c).Text
                )
                End If
            Next
        Next

        File.WriteAllLines(fileName, lines)

        MessageBox.Show("Game saved successfully.")
    End Sub

    Private Sub btnLoadGame_Click(sender As Object, e As EventArgs) Handles btnLoadGame.Click
        Using ofd As New OpenFileDialog()
            ofd.Filter = "Save Game (*.txt)|*.txt"

            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub

            LoadGame(ofd.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Reads a SaveGame file in two passes. The first restores settings, the grid and the words and
    ''' rebuilds the board. The second fills the new TextBoxes with the saved letters, since those
    ''' boxes exist only after CreateBoard. The clock resumes from the saved ElapsedSeconds.
    ''' </summary>
    Private Sub LoadGame(fileName As String)
        If Not File.Exists(fileName) Then Exit Sub

        Dim lines = File.ReadAllLines(fileName)

        PlacedWords.Clear()

        Dim section As String = ""

        For Each line In lines

            If line.Trim() = "" Then Continue For

            If line.StartsWith("[") Then
                section = line
                Continue For
            End If

            'Game State
            If section = "[GAME]" Then
                Dim parts = line.Split("="c)
                If parts.Length <> 2 Then Continue For

                Select Case parts(0)
                    Case "GridSize"
                        ' Reallocating clears all three arrays, so GridSize must come before the
                        ' [WORDS] lines.
                        GRID_SIZE = Integer.Parse(parts(1))
                        ReDim Cells(GRID_SIZE - 1, GRID_SIZE - 1)
                        ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
                        ReDim ClueNumbers(GRID_SIZE - 1, GRID_SIZE - 1)

                        For r As Integer = 0 To GRID_SIZE - 1
                            For c As Integer = 0 To GRID_SIZE - 1
                                Solution(r, c) = "#"c
                            Next
                        Next

                    Case "Score"
                        Score = Integer.Parse(parts(1))


                    Case "HintsUsed"
                        HintsUsed = Integer.Parse(parts(1))

                    Case "ElapsedSeconds"
                        ElapsedSeconds = Integer.Parse(parts(1))

                    Case "Direction"
                        If parts(1) = "Across" Then
                            CurrentDirection = Direction.Across
                        Else
                            CurrentDirection = Direction.Down
                        End If

                    Case "Difficulty"
                        ' SetDifficulty would reset GRID_SIZE and Score to the level defaults, so
                        ' both are saved first and put back afterwards. The hint allowance and
                        ' speed limit do follow the saved level.
                        Dim size As Integer = GRID_SIZE, saved As Integer = Score
                        SetDifficulty([Enum].Parse(GetType(DifficultyLevel), parts(1)))
                        GRID_SIZE = size
                        Score = saved

                    Case "DailyChallenge"
                        DailyChallengeMode = Boolean.Parse(parts(1))

                End Select

                Continue For
            End If

            '  Words
            If section = "[WORDS]" Then

                Dim parts = line.Split("|"c)

                ' Lines written by SaveGame always have six fields, so shorter ones are ignored.
                If parts.Length < 6 Then Continue For

                Dim dir As Direction =
                If(parts(0) = "A", Direction.Across, Direction.Down)

                Dim row As Integer = Integer.Parse(parts(1))
                Dim col As Integer = Integer.Parse(parts(2))
                Dim word As String = parts(3)
                Dim clue As String = parts(4)
                Dim category As String = parts(5)

                If Solution Is Nothing Then
                    ReDim Solution(GRID_SIZE - 1, GRID_SIZE - 1)
                End If

                ' Words that leave the grid are dropped without notice. With GRID_SIZE 8, a
                ' five-letter down word at row 4 would need rows 4 to 8, so it is skipped.
                If row < 0 OrElse col < 0 OrElse
                    If(dir = Direction.Across, row >= GRID_SIZE OrElse col + word.Length > GRID_SIZE, col >= GRID_SIZE OrElse row + word.Length > GRID_SIZE) Then Continue For

                If dir = Direction.Across Then
                    PlaceWordAcross(row, col, word)
                Else
                    PlaceWordDown(row, col, word)
                End If

                PlacedWords.Add(New WordPlacement With {
                    .Row = row,
                    .Col = col,
                    .Direction = dir,
                    .Word = New CrosswordWord(word, clue, category)
                })

                Continue For
            End If

        Next

        'Rebuild Board
        GenerateClueNumbers()
        CreateBoard()
        LoadCluesFromWords()
        LoadCategories()

        ' Restore Player Input
        section = ""

        For Each line In lines

            If line.StartsWith("[") Then
                section = line
                Continue For
            End If

            If section = "[BOARD]" Then

                Dim parts = line.Split("|"c)
                ' An empty box is saved as "r|c|", which still splits into three parts and
                ' restores as empty text.
                If parts.Length <> 3 Then Continue For

                Dim row As Integer = Integer.Parse(parts(0))
                Dim col As Integer = Integer.Parse(parts(1))

                If Cells(row, col) IsNot Nothing Then
                    ' Setting Text runs Cell_TextChanged, which colours the cell and records an
                    ' undo entry. No points are given, because no key was typed.
                    Cells(row, col).Text = parts(2)
                End If

            End If

        Next

        lblScore.Text = "Score: " & Score
        Dim minutes As Integer = ElapsedSeconds \ 60
        Dim seconds As Integer = ElapsedSeconds Mod 60

        lblTimer.Text = "Time: " & minutes.ToString("00") & ":" & seconds.ToString("00")
        PuzzleCompleted = False
        PuzzleTimer.Start()

        MessageBox.Show("Game resumed successfully.")


    End Sub

    ''' <summary>
    ''' Queues every non-black cell in random order, by sorting on a random key, and lets
    ''' RevealTimer fill one cell per tick, so 40 cells take about two seconds. It neither stops the
    ''' clock nor marks the puzzle complete.
    ''' </summary>
    Private Sub RevealPuzzleAnimated()
        RevealCells.Clear()

        Dim cellPoints As New List(Of Point)

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Solution(r, c) = "#"c Then Continue For
                cellPoints.Add(New Point(c, r))
            Next
        Next

        cellPoints = cellPoints.
        OrderBy(Function(x) rnd.Next()).
        ToList()

        For Each p In cellPoints
            RevealCells.Enqueue(p)
        Next

        RevealTimer.Start()
    End Sub

    ''' <summary>
    ''' Writes the next cell's answer and shows it in gold, then a one-shot 250 ms timer turns it
    ''' green and disposes itself. nextCell is declared inside this call, so each flash timer's
    ''' closure keeps its own cell.
    ''' </summary>
    Private Sub RevealTimer_Tick(sender As Object, e As EventArgs)
        If RevealCells.Count = 0 Then
            RevealTimer.Stop()

            MessageBox.Show(
            "Puzzle Revealed!",
            "Reveal Complete",
            MessageBoxButtons.OK,
            MessageBoxIcon.Information
        )

            Exit Sub
        End If

        Dim nextCell As Point = RevealCells.Dequeue()

        Cells(nextCell.Y, nextCell.X).Text =
        Solution(nextCell.Y, nextCell.X).ToString()

        Cells(nextCell.Y, nextCell.X).BackColor =
        Color.Gold

        Dim flashTimer As New Timer With {
        .Interval = 250
    }

        AddHandler flashTimer.Tick,
        Sub(a, b)
            Cells(nextCell.Y, nextCell.X).BackColor =
            Color.LightGreen

            flashTimer.Stop()
            flashTimer.Dispose()
        End Sub

        flashTimer.Start()
    End Sub

    Private Sub btnRevealPuzzle_Click(sender As Object, e As EventArgs) Handles btnRevealPuzzle.Click
        RevealPuzzleAnimated()
    End Sub

    ''' <summary>
    ''' One recorded change of a cell: its position, and its text before and after.
    ''' </summary>
    Private Class CellEdit
        Public Property Row As Integer
        Public Property Col As Integer
        Public Property OldValue As String
        Public Property NewValue As String
    End Class

    ''' <summary>
    ''' Copies the text present on focus into LastCellValue.
    ''' </summary>
    Private Sub Cell_StoreOldValue(sender As Object, e As EventArgs)
        LastCellValue = DirectCast(sender, TextBox).Text
    End Sub


    ''' <summary>
    ''' Restores the old text of the latest edit and moves the edit to RedoStack. The flag is raised
    ''' while Text changes, so Cell_TextChanged recolours the cell without recording a new edit. Tag
    ''' is set afterwards because that handler updates Tag only when it records.
    ''' </summary>
    Private Sub Undo()
        If UndoStack.Count = 0 Then Exit Sub

        Dim edit As CellEdit = UndoStack.Pop()

        IsUndoRedoOperation = True

        Cells(edit.Row, edit.Col).Text = edit.OldValue
        Cells(edit.Row, edit.Col).Tag = edit.OldValue

        IsUndoRedoOperation = False

        RedoStack.Push(edit)
    End Sub

    ''' <summary>
    ''' Mirror of Undo: reapplies NewValue and moves the edit back to UndoStack.
    ''' </summary>
    Private Sub Redo()
        If RedoStack.Count = 0 Then Exit Sub

        Dim edit As CellEdit = RedoStack.Pop()

        IsUndoRedoOperation = True

        Cells(edit.Row, edit.Col).Text = edit.NewValue
        Cells(edit.Row, edit.Col).Tag = edit.NewValue

        IsUndoRedoOperation = False

        UndoStack.Push(edit)
    End Sub

    Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
        Undo()
    End Sub

    Private Sub btnRedo_Click(sender As Object, e As EventArgs) Handles btnRedo.Click
        Redo()
    End Sub

    ''' <summary>
    ''' For the word through the selected cell, shows the clue, the category, a pattern of the
    ''' letters typed so far and the full answer, at a cost of AI_ASSISTANT_PENALTY points. It does
    ''' not count against HintsUsed.
    ''' </summary>
    Private Sub ShowAICrosswordAssistant()
        If SelectedCell Is Nothing Then
            MessageBox.Show("Select a word first.")
            Exit Sub
        End If

        Dim activeWord As WordPlacement = Nothing

        Dim selectedRow As Integer = -1
        Dim selectedCol As Integer = -1

        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Cells(r, c) Is SelectedCell Then
                    selectedRow = r
                    selectedCol = c
                    Exit For
                End If
            Next

            If selectedRow <> -1 Then Exit For
        Next

        ' As in btnCheckWord_Click, the first listed word through the cell is used, regardless of
        ' CurrentDirection.
        For Each wp In PlacedWords
            For i As Integer = 0 To wp.Word.Word.Length - 1
                Dim r As Integer = wp.Row
                Dim c As Integer = wp.Col

                If wp.Direction = Direction.Across Then
                    c += i
                Else
                    r += i
                End If

                If r = selectedRow AndAlso c = selectedCol Then
                    activeWord = wp
                    Exit For
                End If
            Next

            If activeWord IsNot Nothing Then Exit For
        Next

        If activeWord Is Nothing Then
            MessageBox.Show("No word found.")
            Exit Sub
        End If

        ' Get current pattern
        Dim pattern As String = ""

        For i As Integer = 0 To activeWord.Word.Word.Length - 1

            Dim r As Integer = activeWord.Row
            Dim c As Integer = activeWord.Col

            If activeWord.Direction = Direction.Across Then
                c += i
            Else
                r += i
            End If

            ' Typed letters appear exactly as typed, right or wrong. For CODE with C and D filled
            ' in, the pattern is C_D_.
            If Cells(r, c).Text.Trim() <> "" Then
                pattern &= Cells(r, c).Text.ToUpper()
            Else
                pattern &= "_"
            End If
        Next

        ' AI Suggestion

        Dim suggestion =
        "AI Crossword Assistant" & Environment.NewLine & Environment.NewLine &
        "Clue: " & activeWord.Word.Clue & Environment.NewLine &
        "Category: " & activeWord.Word.Category & Environment.NewLine &
        "Pattern: " & pattern & Environment.NewLine & Environment.NewLine &
        "Suggested Answer: " & activeWord.Word.Word


        suggestion &= Environment.NewLine & Environment.NewLine &
        "Penalty: -" & AI_ASSISTANT_PENALTY & " points"

        DeductPoints(AI_ASSISTANT_PENALTY)

        MessageBox.Show(
        suggestion,
        "AI Crossword Assistant",
        MessageBoxButtons.OK,
        MessageBoxIcon.Information
    )
    End Sub

    Private Sub btnAIAssistant_Click(sender As Object, e As EventArgs) Handles btnAIAssistant.Click
        ShowAICrosswordAssistant()
    End Sub


    ''' <summary>
    ''' An answer with its clue and category. The constructor uppercases the answer so it compares
    ''' directly with Solution, while the clue and category stay as given.
    ''' </summary>
    Public Class CrosswordWord
        Public Property Word As String
        Public Property Clue As String
        Public Property Category As String

        Public Sub New(w As String, c As String, Optional cat As String = "General")
            Word = w.ToUpper()
            Clue = c
            Category = cat
        End Sub
    End Class

    ''' <summary>
    ''' A word placed on the grid. Row and Col locate its first letter, and the other letters follow
    ''' to the right for Across or downward for Down.
    ''' </summary>
    Public Class WordPlacement
        Public Property Word As CrosswordWord
        Public Property Row As Integer
        Public Property Col As Integer
        Public Property Direction As Direction
    End Class

    ''' <summary>
    ''' Runs the three checks in order and reports the first failure. A puzzle with no words fails
    ''' without a message.
    ''' </summary>
    Private Function ValidateCrossword() As Boolean
        If PlacedWords.Count = 0 Then Return False

        If Not ValidateIntersections() Then
            MessageBox.Show("Validation Failed: Invalid word intersections.")
            Return False
        End If

        If Not ValidateNoIllegalOverlaps() Then
            MessageBox.Show("Validation Failed: Illegal overlaps detected.")
            Return False
        End If

        If Not ValidateConnectivity() Then
            MessageBox.Show("Validation Failed: Isolated words detected.")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' For each letter cell, every placed word that covers it must have that same letter at that
    ''' position, so a word partly overwritten by another fails here.
    ''' </summary>
    Private Function ValidateIntersections() As Boolean
        'Every filled cell must resolve to one character
        For r As Integer = 0 To GRID_SIZE - 1
            For c As Integer = 0 To GRID_SIZE - 1
                If Solution(r, c) = "#"c OrElse Solution(r, c) = " "c Then Continue For

                Dim current As Char = Solution(r, c)

                For Each wp In PlacedWords

                    For i As Integer = 0 To wp.Word.Word.Length - 1

                        Dim row As Integer = wp.Row
                        Dim col As Integer = wp.Col

                        If wp.Direction = Direction.Across Then
                            col += i
                        Else
                            row += i
                        End If

                        If row = r AndAlso col = c Then

                            If wp.Word.Word(i) <> current Then
                                Return False
                            End If

                        End If

                    Next

                Next

            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Compares every pair of distinct words cell by cell, and fails if two words share a cell with
    ''' different letters. Each pair is visited in both orders.
    ''' </summary>
    Private Function ValidateNoIllegalOverlaps() As Boolean

        For Each wp1 In PlacedWords

            For Each wp2 In PlacedWords

                If wp1 Is wp2 Then Continue For

                For i As Integer = 0 To wp1.Word.Word.Length - 1

                    Dim row1 As Integer = wp1.Row
                    Dim col1 As Integer = wp1.Col

                    If wp1.Direction = Direction.Across Then
                        col1 += i
                    Else
                        row1 += i
                    End If

                    For j As Integer = 0 To wp2.Word.Word.Length - 1

                        Dim row2 As Integer = wp2.Row
                        Dim col2 As Integer = wp2.Col

                        If wp2.Direction = Direction.Across Then
                            col2 += j
                        Else
                            row2 += j
                        End If

                        If row1 = row2 AndAlso col1 = col2 Then

                            If wp1.Word.Word(i) <> wp2.Word.Word(j) Then
                                Return False
                            End If

                        End If

                    Next

                Next

            Next

        Next

        Return True
    End Function

    ''' <summary>
    ''' Spreads from the first word to every word that shares a cell with a word already reached,
    ''' repeating until nothing new is reached; all words must be reached. With A crossing B, B
    ''' crossing C and D alone, only A, B and C are reached, 3 of 4, so the check fails.
    ''' </summary>
    Private Function ValidateConnectivity() As Boolean
        If PlacedWords.Count <= 1 Then Return True

        Dim visited As New HashSet(Of Integer)
        visited.Add(0)

        Dim changed As Boolean = True

        While changed
            changed = False

            For i As Integer = 0 To PlacedWords.Count - 1
                If Not visited.Contains(i) Then Continue For

                For j As Integer = 0 To PlacedWords.Count - 1
                    If visited.Contains(j) Then Continue For

                    If WordsIntersect(PlacedWords(i), PlacedWords(j)) Then
                        visited.Add(j)
                        changed = True
                    End If
                Next
            Next
        End While

        Return visited.Count = PlacedWords.Count
    End Function

    ''' <summary>
    ''' True if the two words occupy at least one common cell, whatever their letters or directions.
    ''' </summary>
    Private Function WordsIntersect(w1 As WordPlacement, w2 As WordPlacement) As Boolean

        For i As Integer = 0 To w1.Word.Word.Length - 1

            Dim row1 As Integer = w1.Row
            Dim col1 As Integer = w1.Col

            If w1.Direction = Direction.Across Then
                col1 += i
            Else
                row1 += i
            End If

            For j As Integer = 0 To w2.Word.Word.Length - 1

                Dim row2 As Integer = w2.Row
                Dim col2 As Integer = w2.Col

                If w2.Direction = Direction.Across Then
                    col2 += j
                Else
                    row2 += j
                End If

                If row1 = row2 AndAlso col1 = col2 Then
                    Return True
                End If

            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Puts the word across the middle row, centred. With GRID_SIZE 10 and seven letters, it starts
    ''' at row 5, column 1 and ends at column 7. Math.Max keeps the start column from going
    ''' negative.
    ''' </summary>
    Private Sub PlaceFirstWord(cw As CrosswordWord)
        Dim row As Integer = GRID_SIZE \ 2
        Dim col As Integer = (GRID_SIZE - cw.Word.Length) \ 2

        col = Math.Max(0, col)

        PlaceWordAcross(row, col, cw.Word)

        PlacedWords.Add(New WordPlacement With {
        .Row = row,
        .Col = col,
        .Direction = Direction.Across,
        .Word = cw
    })
    End Sub

    ''' <summary>
    ''' Looks for a letter shared with any placed word and tries the new word perpendicular through
    ''' that cell, placing it at the first position CanPlaceWordStrict accepts. For HELLO across
    ''' from (5,2) and the new word EARTH, HELLO's E at index 1 matches EARTH's index 0, giving a
    ''' down start at row 5, column 3 to test.
    ''' </summary>
    Private Function PlaceWordByIntersection(cw As CrosswordWord) As Boolean

        For Each wp In PlacedWords

            For i As Integer = 0 To wp.Word.Word.Length - 1

                Dim targetChar As Char = wp.Word.Word(i)

                For j As Integer = 0 To cw.Word.Length - 1

                    If cw.Word(j) <> targetChar Then Continue For

                    Dim row As Integer
                    Dim col As Integer
                    Dim dir As Direction

                    If wp.Direction = Direction.Across Then

                        dir = Direction.Down
                        row = wp.Row - j
                        col = wp.Col + i

                        If CanPlaceWordStrict(row, col, cw.Word, dir) Then

                            PlaceWordDown(row, col, cw.Word)

                            PlacedWords.Add(New WordPlacement With {
                        .Row = row,
                        .Col = col,
                        .Direction = dir,
                        .Word = cw
                    })

                            ' Returning straight after the Add matters: the outer For Each is
                            ' still enumerating PlacedWords, and continuing after changing the
                            ' list would throw.
                            Return True

                        End If

                    Else

                        dir = Direction.Across
                        row = wp.Row + i
                        col = wp.Col - j

                        If CanPlaceWordStrict(row, col, cw.Word, dir) Then

                            PlaceWordAcross(row, col, cw.Word)

                            PlacedWords.Add(New WordPlacement With {
                        .Row = row,
                        .Col = col,
                        .Direction = dir,
                        .Word = cw
                    })

                            Return True

                        End If

                    End If

                Next

            Next

        Next

        Return False
    End Function
    ''' <summary>
    ''' Accepts a start only if every letter stays on the grid, each occupied cell already holds the
    ''' same letter, no empty cell has a letter beside it across the word's direction, the cells
    ''' just before and after the word are black or off the grid, and at least one cell is shared
    ''' with an existing word. It compares against "#", so it suits generated grids, not builder
    ''' grids of spaces.
    ''' </summary>
    Private Function CanPlaceWordStrict(
    row As Integer,
    col As Integer,
    word As String,
    dir As Direction
) As Boolean

        If word.Length > GRID_SIZE Then Return False

        Dim hasIntersection As Boolean = False

        For i As Integer = 0 To word.Length - 1

            Dim r As Integer = row
            Dim c As Integer = col

            If dir = Direction.Across Then
                c += i
            Else
                r += i
            End If

            'Must stay inside board
            If r < 0 OrElse r >= GRID_SIZE Then Return False
            ' Bounds are checked letter by letter because row or col can be negative when the
            ' crossing letter comes late in the word.
            If c < 0 OrElse c >= GRID_SIZE Then Return False

            Dim existing As Char = Solution(r, c)

            ' Matching letters = intersection required
            If existing <> "#"c Then

                If existing <> word(i) Then
                    Return False
                End If

                hasIntersection = True
            End If

            'Prevent accidental parallel adjacency
            If existing = "#"c Then

                ' For an across word, a letter above or below a new cell would form an unintended
                ' two-letter down run.
                If dir = Direction.Across Then

                    If r > 0 AndAlso Solution(r - 1, c) <> "#"c Then
                        Return False
                    End If

                    If r < GRID_SIZE - 1 AndAlso Solution(r + 1, c) <> "#"c Then
                        Return False
                    End If

                Else

                    If c > 0 AndAlso Solution(r, c - 1) <> "#"c Then
                        Return False
                    End If

                    If c < GRID_SIZE - 1 AndAlso Solution(r, c + 1) <> "#"c Then
                        Return False
                    End If

                End If

            End If

        Next

        'Prevent side-by-side merging before placement

        If dir = Direction.Across Then

            ' A letter directly before or after the word would join it into a longer run.
            If col > 0 AndAlso Solution(row, col - 1) <> "#"c Then Return False

            If col + word.Length < GRID_SIZE AndAlso
           Solution(row, col + word.Length) <> "#"c Then
                Return False
            End If

        Else

            If row > 0 AndAlso Solution(row - 1, col) <> "#"c Then Return False

            If row + word.Length < GRID_SIZE AndAlso
           Solution(row + word.Length, col) <> "#"c Then
                Return False
            End If

        End If


        ' A word that crosses nothing is rejected, which keeps the generated puzzle connected.
        Return hasIntersection

    End Function

    ''' <summary>
    ''' Returns the number at the word's first cell, or 0 if GenerateClueNumbers has not numbered
    ''' that cell.
    ''' </summary>
    Private Function GetClueNumber(wp As WordPlacement) As Integer
        Return ClueNumbers(wp.Row, wp.Col)
    End Function

End Class
