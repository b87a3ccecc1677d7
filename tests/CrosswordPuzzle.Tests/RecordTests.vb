Imports CrosswordPuzzle.Form1

''' <summary>Jobs 14 to 25 of JOBS.md: puzzle and game files, the builder and the player's records.</summary>
Public Class RecordTests

    ''' <summary>
    ''' Grid size comes first, then one word per line as direction|row|col|word|clue|category. The
    ''' lower-case a still reads as across, and COW's missing category becomes General. ELEPHANT is
    ''' longer than the grid, DOG from column 3 runs past column 4, and OX starts below the last
    ''' row. The two-field line is dropped without a message.
    ''' </summary>
    Const Mini As String = "5
a|0|0|CAT|Pet that purrs|Animals
D|0|0|COW|Farm animal
D|0|2|TEN|Number after nine|General
A|2|0|WAN|Pale|Colours
A|4|0|ELEPHANT|Largest land animal|Animals
A|4|3|DOG|Runs off the edge
D|5|1|OX|Starts below the grid
short|line
"
    ''' <summary>
    ''' CAT and COW share 1 at the top-left, TEN starting at (0,2) gets 2 and WAN at (2,0) gets 3; a
    ''' blank line separates the sections.
    ''' </summary>
    Shared ReadOnly MiniClues As String() = {"=== ACROSS ===", "1. [Animals] Pet that purrs", "3. [Colours] Pale", "",
                                             "=== DOWN ===", "1. [General] Farm animal", "2. [General] Number after nine"}

    ''' <summary>A profiles.txt line: name, played, won, total, best score, best time, hints, completed, letters, words, dailies.</summary>
    Private Shared Function Profile(ParamArray fields As Object()) As String
        ' Each line ends with a newline, so joined profiles make a file of several lines.
        Return String.Join("|", fields) & Environment.NewLine
    End Function

    <Fact>
    Public Sub LoadPuzzleReadsTheFileIntoBoardCluesAndCategories()
        Using game As New Game(files:={"mini.txt", Mini})
            ' A hint first sets HintsUsed to 1 and costs 5 points, both of which the load must
            ' reset.
            game.Click("btnHint")
            ' The file dialog's file name box receives this path.
            game.Answers.Enqueue(game.InFolder("mini.txt"))
            game.Click("btnLoadPuzzle")
            ' After the two start-up entries and the hint message come the Open dialog's title,
            ' one message per skipped word in file order, and the final message; the short line
            ' adds no message.
            Assert.Equal({"Open", "Skipped word 'ELEPHANT' because it exceeds grid size.", "Skipped word 'DOG' because it exceeds grid size.",
                          "Skipped word 'OX' because it exceeds grid size.", "Puzzle loaded."}, game.Shown.Skip(3))
            Assert.Equal(5, game.Cells.GetLength(0))
            ' Reading each row as a string shows every square not covered by a kept word as '#',
            ' so the skipped words leave no trace.
            Assert.Equal("CAT##|O#E##|WAN##|#####|#####", String.Join("|", Enumerable.Range(0, 5).Select(
                Function(r) String.Concat(Enumerable.Range(0, 5).Select(Function(c) game.Solution(r, c))))))
            Assert.Equal(MiniClues, game.Clues)
            ' Categories appear in first-appearance order, with General coming from COW's default.
            Assert.Equal({"All", "Animals", "General", "Colours"}, game.Field(Of ComboBox)("_cmbCategory").Items.Cast(Of String)())
            ' The load sets the score to 100 and clears the hint count rather than keeping 70 and
            ' 1.
            Assert.Equal(100, game.Score)
            Assert.Equal(0, game.Field(Of Integer)("HintsUsed"))
        End Using
    End Sub

    <Fact>
    Public Sub ImportPuzzleReadsTheFileFromTheImportDialog()
        Using game As New Game(files:={"mini.txt", Mini})
            ' The path answers the import dialog, and the result must match what loading the same
            ' file gives.
            game.Answers.Enqueue(game.InFolder("mini.txt"))
            game.Click("btnImportPuzzle")
            Assert.Equal("Puzzle imported successfully.", game.Shown.Last())
            Assert.Equal(MiniClues, game.Clues)
            Assert.Equal(5, game.Cells.GetLength(0))
        End Using
    End Sub

    <Fact>
    Public Sub ExportPuzzleWritesTheCurrentPuzzleInTheFileFormat()
        Using game As New Game()
            game.Answers.Enqueue(game.InFolder("out.txt"))
            game.Click("btnExportPuzzle")
            Assert.Equal("Puzzle exported successfully.", game.Shown.Last())
            ' The grid size comes first, then one line per placed word in PlacedWords order: A or
            ' D, then row, column, answer, clue and category, the same layout as the Mini file.
            Assert.Equal({"15"}.Concat(game.Words.Select(Function(w) If(w.Direction = Direction.Across, "A", "D") & "|" & w.Row & "|" & w.Col & "|" &
                                                              w.Word.Word & "|" & w.Word.Clue & "|" & w.Word.Category)),
                         File.ReadAllLines(game.InFolder("out.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub BuiltPuzzleCanBePlayedAndCompleted()
        Using game As New Game()
            ' A puzzle completed before building stops the clock and closes that puzzle.
            game.FillSolution()
            ' Nothing cancels the best-time name prompt.
            game.Answers.Enqueue(Nothing)
            game.Click("btnCheck")
            game.Click("BtnBuilderMode")
            Assert.Equal("Crossword Builder Mode Enabled" & Environment.NewLine & "Click a starting cell and add words.", game.Shown.Last())
            ' Builder mode turns every square into an empty open cell, so Cells holds no Nothing.
            Assert.True(game.Cells.Cast(Of TextBox)().All(Function(c) c IsNot Nothing AndAlso c.Text = ""))

            game.SelectCell(New Point(0, 0))
            ' Answers for two words in prompt order, each as answer, clue, category. HELLO is
            ' placed across from (0,0). WORLD at the same start would put W on H, so it is refused
            ' after its three prompts have been answered.
            For Each answer In {"hello", "Greeting", "General", "WORLD", "Planet", "General"}
                game.Answers.Enqueue(answer)
            Next
            game.Click("btnAddWord")
            game.SelectCell(New Point(0, 0))
            game.Click("btnAddWord")
            Assert.Equal("Cannot place word.", game.Shown.Last())

            ' Point X is the column, so (4,0) is HELLO's O. The slash turns the mode to Down, so
            ' OWL runs down from that cell and shares the O.
            game.SelectCell(New Point(4, 0))
            game.Press(Keys.Divide)
            For Each answer In {"OWL", "Wise bird", "Animals"}
                game.Answers.Enqueue(answer)
            Next
            game.Click("btnAddWord")
            ' HELLO keeps number 1 across, and OWL's start at column 4 gets 2.
            Assert.Equal({"=== ACROSS ===", "1. [General] Greeting", "", "=== DOWN ===", "2. [Animals] Wise bird"}, game.Clues)

            game.Click("BtnBuilderMode")
            Assert.Equal("Play Mode Enabled", game.Shown.Last())
            ' The cells of every placed word; the rest of the open builder board holds no letter.
            Dim letters = game.Words.SelectMany(AddressOf Game.CellsOf).Select(AddressOf game.Cell).ToList()
            game.Click("btnHint")
            ' Exactly one cell turns light yellow, and it lies in a placed word.
            Assert.Contains(game.Cells.Cast(Of TextBox)().Single(Function(c) c.BackColor = Color.LightYellow), letters)

            Dim before = game.Score
            game.FillSolution()
            game.Click("btnCheck")
            ' Completing the built puzzle pays the 50 bonus and the 25 speed bonus, while cells
            ' outside the words stay white.
            Assert.Equal(before + 50 + 25, game.Score)
            Assert.StartsWith("Crossword completed!", game.Shown.Last())
            Assert.All(game.Cells.Cast(Of TextBox)().Except(letters), Sub(c) Assert.Equal(Color.White, c.BackColor))
        End Using
    End Sub

    <Fact>
    Public Sub SavePuzzleWritesOnlyAValidCrossword()
        Using game As New Game(files:={"mini.txt", Mini,
                                       "clash.txt", "5" & vbLf & "A|0|0|CAT|x|y" & vbLf & "D|0|0|DOG|x|y",
                                       "apart.txt", "5" & vbLf & "A|0|0|CAT|x|y" & vbLf & "A|2|0|DOG|x|y"})
            ' On an empty builder board, Save opens no dialog at all.
            game.Click("BtnBuilderMode")
            Dim shown = game.Shown.Count
            game.Click("btnSavePuzzle")
            Assert.Equal(shown, game.Shown.Count)

            ' LoadPuzzleFromFile resolves the bare name against the current folder, which Game set
            ' to its own folder.
            game.Run("LoadPuzzleFromFile", "clash.txt")
            game.Click("btnSavePuzzle")
            ' clash.txt starts CAT across and DOG down both at (0,0), so C and D meet in one cell.
            Assert.Equal("Validation Failed: Invalid word intersections.", game.Shown.Last())
            game.Run("LoadPuzzleFromFile", "apart.txt")
            game.Click("btnSavePuzzle")
            ' apart.txt puts CAT on row 0 and DOG on row 2, so the two words never cross.
            Assert.Equal("Validation Failed: Isolated words detected.", game.Shown.Last())

            game.Run("LoadPuzzleFromFile", "mini.txt")
            game.Answers.Enqueue(game.InFolder("saved.txt"))
            game.Click("btnSavePuzzle")
            Assert.Equal("Puzzle saved successfully.", game.Shown.Last())
            ' Only the four words kept on load are written, with COW's General category now
            ' spelled out and the lower-case a written as A.
            Assert.Equal({"5", "A|0|0|CAT|Pet that purrs|Animals", "D|0|0|COW|Farm animal|General",
                          "D|0|2|TEN|Number after nine|General", "A|2|0|WAN|Pale|Colours"}, File.ReadAllLines(game.InFolder("saved.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub LoadGameBringsBackBoardLettersScoreHintsTimeAndClues()
        Using game As New Game()
            Dim word = Game.CellsOf(game.Words(0))
            game.Cell(word(0)).Text = "Q"
            game.Click("btnHint")
            ' Stopped, so that no tick falls while the Save dialog is open.
            game.Field(Of Timer)("PuzzleTimer").Stop()
            game.SetField("ElapsedSeconds", 65)
            ' The 225 squares of the 15 by 15 board in reading order, with Nothing for black
            ' squares.
            Dim board = Enumerable.Range(0, 225).Select(Function(i) game.Cells(i \ 15, i Mod 15)?.Text).ToList()
            Dim clues = game.Clues
            game.Answers.Enqueue(game.InFolder("game.txt"))
            game.Click("btnSaveGame")
            Dim saved = File.ReadAllLines(game.InFolder("game.txt"))
            ' The header block is ten lines: the settings, a blank line and [WORDS]. Score 70 is
            ' Hard's 75 less the hint.
            Assert.Equal({"[GAME]", "GridSize=15", "Score=70", "HintsUsed=1", "ElapsedSeconds=65", "Direction=Across", "Difficulty=Hard", "DailyChallenge=False", "", "[WORDS]"},
                         saved.Take(10))
            ' After the header come one line per word and one more line, then [BOARD].
            Assert.Equal("[BOARD]", saved(11 + game.Words.Count))

            ' A word that runs off the grid is left out.
            File.WriteAllLines(game.InFolder("game.txt"), saved.Take(10 + game.Words.Count).Concat({"A|14|13|DOG|Off the edge|General"}).Concat(saved.Skip(10 + game.Words.Count)))

            ' A puzzle completed before the load stopped the clock.
            game.Field(Of ComboBox)("_cmbDifficulty").SelectedIndex = 0
            ' Easy is dealt and completed, so the load must replace a different, finished board
            ' and restart the clock.
            game.FillSolution()
            ' Nothing cancels the best-time prompt.
            game.Answers.Enqueue(Nothing)
            game.Click("btnCheck")
            game.Answers.Enqueue(game.InFolder("game.txt"))
            game.Click("btnLoadGame")
            Assert.Equal("Game resumed successfully.", game.Shown.Last())
            ' The loaded board has the Hard size again, the same black squares and the saved
            ' letters, including the Q and the hinted letter.
            Assert.Equal(board, Enumerable.Range(0, 225).Select(Function(i) game.Cells(i \ 15, i Mod 15)?.Text))
            Assert.Equal(70, game.Score)
            Assert.Equal(1, game.Field(Of Integer)("HintsUsed"))
            ' 65 seconds show as 01:05; only 01:0 is checked because a tick may fall before the
            ' label is read.
            Assert.StartsWith("Time: 01:0", game.Label("lblTimer"))
            ' The off-grid DOG adds no clue.
            Assert.Equal(clues, game.Clues)
            ' The restored clock runs on from 65.
            game.WaitFor(Function() game.Field(Of Integer)("ElapsedSeconds") > 65, 5)
            Assert.True(game.Field(Of Integer)("ElapsedSeconds") > 65)
        End Using
    End Sub

    <Fact>
    Public Sub BestTimesKeepsTheTenFastest()
        Using game As New Game()
            game.Click("btnBestTimes")
            ' With no besttimes.txt there are no records to list.
            Assert.Equal("No records yet.", game.Shown.Last())
        End Using
        ' Ten records, P1 to P10, at 10, 20, up to 100 seconds.
        Dim records = String.Join(Environment.NewLine, Enumerable.Range(1, 10).Select(Function(i) "P" & i & "|" & 10 * i))
        Using game As New Game(files:={"besttimes.txt", records})
            game.FillSolution()
            game.Field(Of Timer)("PuzzleTimer").Stop()
            ' The clock is stopped and fixed at 65, so the new time's rank is known.
            game.SetField("ElapsedSeconds", 65)
            game.Answers.Enqueue("Fast")
            game.Click("btnCheck")
            ' 65 ranks seventh, after P6's 60; the slowest, P10 at 100, drops out so ten records
            ' remain.
            Assert.Equal({"P1|10", "P2|20", "P3|30", "P4|40", "P5|50", "P6|60", "Fast|65", "P7|70", "P8|80", "P9|90"},
                         File.ReadAllLines(game.InFolder("besttimes.txt")))
            game.Click("btnBestTimes")
            ' Times show as minutes:seconds, 10 as 00:10 and 65 as 01:05.
            Assert.StartsWith("BEST TIME RECORDS" & Environment.NewLine & Environment.NewLine & "1. P1 - 00:10" & Environment.NewLine, game.Shown.Last())
            Assert.Contains(Environment.NewLine & "7. Fast - 01:05" & Environment.NewLine & "8. P7 - 01:10", game.Shown.Last())
        End Using
    End Sub

    <Fact>
    Public Sub DailyChallengePaysItsBonusOnceADay()
        Using game As New Game()
            ' A puzzle completed before the challenge stops the clock and closes that puzzle.
            game.FillSolution()
            game.Answers.Enqueue(Nothing)
            game.Click("btnCheck")
            ' The stopwatch bounds how far the countdown can have run while the start message was
            ' open.
            Dim watch = Stopwatch.StartNew()
            game.Click("btnDailyChallenge")
            Assert.Equal("Daily Challenge Started!" & Environment.NewLine & "Complete the puzzle within 15 minutes.", game.Shown.Last())
            ' The countdown started at 15:00 and runs while the message box is open.
            Dim remaining = game.Field(Of Integer)("DailyChallengeSecondsRemaining")
            ' 900 seconds is 15 minutes; the lower bound allows one second per started second
            ' measured.
            Assert.InRange(remaining, 900 - CInt(Math.Ceiling(watch.Elapsed.TotalSeconds)), 900)
            ' The daily label shows the remaining seconds as mm:ss, so 899 shows as 14:59.
            Assert.Equal("Daily: " & (remaining \ 60).ToString("00") & ":" & (remaining Mod 60).ToString("00"), game.Label("lblDailyTimer"))
            ' Starting the challenge sets the score to 100.
            Assert.Equal(100, game.Score)

            game.FillSolution()
            game.Click("btnCheck")
            Assert.Contains("Daily Challenge Complete!" & Environment.NewLine & "+100 Bonus Points", game.Shown)
            ' 100 at the start, plus the 100 daily bonus, the 50 puzzle bonus and the 25 speed
            ' bonus, gives 275.
            Assert.Equal(100 + 100 + 50 + 25, game.Score)
            ' The file holds today's date in short form, which the second click then finds.
            Assert.Equal(Date.Today.ToShortDateString(), File.ReadAllText(game.InFolder("dailychallenge.dat")))

            Dim cells = game.Cells
            game.Click("btnDailyChallenge")
            Assert.Equal("You have already completed today's challenge.", game.Shown.Last())
            ' The second start is refused: the board array is the same and the score is unchanged.
            Assert.Same(cells, game.Cells)
            Assert.Equal(275, game.Score)
        End Using
    End Sub

    <Fact>
    Public Sub ProfileAndStatisticsShowTheSavedFiguresEachOnItsOwnLine()
        ' In Profile order the fields are 4 played, 3 won, 300 total, best 120, best time 95, 2
        ' hints, 3 completed, 40 letters, 6 words and 1 daily.
        Using game As New Game(files:={"profiles.txt", Profile("Tester", 4, 3, 300, 120, 95, 2, 3, 40, 6, 1)})
            ' A known name logs in with no new-profile message.
            Assert.Equal({"Player Login"}, game.Shown)
            game.Click("btnProfile")
            ' The average is total over played: 300 / 4 = 75.
            Assert.Equal(String.Join(Environment.NewLine, "PLAYER PROFILE", "", "Name: Tester", "Games Played: 4", "Games Won: 3", "Best Score: 120",
                                     "Average Score: 75", "Best Time: 95 sec", "Difficulty: Hard", "", "Hints Used: 2"), game.Shown.Last())
            game.Click("btnStatistics")
            ' The win rate is won over played, 3 / 4 = 75.0%, and here the average keeps one
            ' decimal.
            Assert.Equal(String.Join(Environment.NewLine, "STATISTICS: PLAYER STATISTICS", "", "Player: Tester", "Games Played: 4", "Games Won: 3",
                                     "Win Rate: 75.0%", "Puzzles Completed: 3", "Total Score: 300", "Average Score: 75.0", "Best Score: 120",
                                     "Best Time: 95 sec", "Correct Letters: 40", "Correct Words: 6", "Hints Used: 2",
                                     "Daily Challenges Completed: 1", "Difficulty: Hard"), game.Shown.Last())
        End Using
    End Sub

    <Fact>
    Public Sub PlayersLogInByNameAndTheLeaderBoardRanksThemByBestScore()
        ' Bob's best score is 90 and Ann's is 120.
        Dim profiles = Profile("Bob", 1, 1, 90, 90, 300, 0, 1, 0, 0, 0) & Profile("Ann", 2, 2, 240, 120, 200, 1, 2, 0, 0, 0)
        ' The lower-case ann logs in as the stored Ann, so names match regardless of case.
        Using game As New Game("ann", {"profiles.txt", profiles})
            Assert.Equal({"Player Login"}, game.Shown)
            Assert.Equal("Player: Ann", game.Label("lblPlayer"))
        End Using
        Using game As New Game("Cara", {"profiles.txt", profiles})
            Assert.Equal("New Profile Created: Cara", game.Shown.Last())
            ' Players are ranked by best score, highest first; the new player Cara starts at 0,
            ' and the text ends with a newline.
            game.Click("btnLeaderBoard")
            Assert.Equal(String.Join(Environment.NewLine, "PLAYER LEADERBOARD", "", "1. Ann - Score: 120", "2. Bob - Score: 90", "3. Cara - Score: 0", ""),
                         game.Shown.Last())
        End Using
        ' Nothing cancels the name prompt, leaving a guest with no player record.
        Using game As New Game(Nothing)
            Assert.Equal("Player: Guest", game.Label("lblPlayer"))
            Assert.Null(game.Field(Of Object)("CurrentPlayer"))
        End Using
    End Sub

    <Fact>
    Public Sub AchievementsTickThoseTheCompletedPuzzleUnlocked()
        ' Nine puzzles are already completed, so this one is the tenth.
        Using game As New Game(files:={"profiles.txt", Profile("Tester", 9, 9, 900, 150, 100, 0, 9, 500, 99, 0)})
            game.FillSolution()
            game.SelectCell(Game.CellsOf(game.Words(0))(0))
            ' Checking the first word scores a correct word before the whole puzzle is checked.
            game.Click("btnCheckWord")
            game.Click("btnCheck")
            ' The unlock message ends with the achievement's name and its condition, each on its
            ' own line.
            Assert.Contains(game.Shown, Function(m) m.EndsWith("ACHIEVEMENT UNLOCKED!" & Environment.NewLine & "Crossword Enthusiast" & Environment.NewLine & "Complete 10 puzzles"))
            game.Click("btnAchievements")
            ' Only the list lines are kept, each marked ✓ when unlocked and ✗ when not.
            Dim ticks = game.Shown.Last().Split({Environment.NewLine}, StringSplitOptions.None).Where(Function(l) l.StartsWith("✓ ") OrElse l.StartsWith("✗ "))
            Assert.Equal({"✓ First Puzzle", "✓ Crossword Enthusiast", "✗ Crossword Master", "✓ Perfect Solver", "✓ Speed Runner",
                          "✓ Word Expert", "✗ Letter Genius", "✗ Daily Challenger", "✗ High Scorer", "✗ Legend"}, ticks)
        End Using
    End Sub
End Class
