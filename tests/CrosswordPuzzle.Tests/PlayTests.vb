Imports CrosswordPuzzle.Form1

''' <summary>Jobs 1 to 13 of JOBS.md: the start and playing a puzzle.</summary>
Public Class PlayTests

    ''' <summary>
    ''' Cells of the first across word in PlacedWords order, first letter first; callers read up to
    ''' its third cell, so they rely on that word having at least three letters.
    ''' </summary>
    Private Shared Function FirstAcross(game As Game) As List(Of Point)
        Return Game.CellsOf(game.Words.First(Function(w) w.Direction = Direction.Across))
    End Function

    <Fact>
    Public Sub StartDealsAHardPuzzleFromTheDictionaryWithItsCluesAndRunsTheClock()
        ' Both files are written before the form starts, so the high score and the one best-time
        ' record are read at the start. No profiles.txt exists, so the name prompt, whose title is
        ' the first Shown entry, is answered with Tester and a new profile is announced. Hard is
        ' the level at the start, and the level table in EachLevelDealsItsOwnBoard gives it a 15
        ' by 15 board.
        Using game As New Game(files:={"highscore.txt", "250", "besttimes.txt", "Ann|42"})
            Assert.Equal({"Player Login", "New Profile Created: Tester"}, game.Shown)
            Assert.Equal("Player: Tester", game.Label("lblPlayer"))
            Assert.Equal("High Score: 250", game.Label("lblHighScore"))
            Assert.Equal(1, game.Field(Of IList)("BestTimes").Count)
            Assert.Equal("Difficulty: Hard", game.Label("lblDifficulty"))
            Assert.Equal(15, game.Cells.GetLength(0))
            Assert.InRange(game.Words.Count, 10, 15)

            ' Each dictionary line splits on '|' into a clue, a comma-separated list of answers
            ' and a category; every placed word must come from a line whose list holds its answer.
            Dim dictionary = File.ReadAllLines(game.InFolder("dictionary.txt")).Select(Function(l) l.Split("|"c))
            Dim clues = game.Clues
            Dim down = clues.IndexOf("=== DOWN ===")
            Assert.Equal("=== ACROSS ===", clues(0))
            ' One clue per word plus three more lines: the two headers and the blank line that
            ' separates the sections, laid out as MiniClues in RecordTests shows.
            Assert.Equal(game.Words.Count + 3, clues.Count)
            For Each word In game.Words
                Assert.Contains(dictionary, Function(p) p(0) = word.Word.Clue AndAlso p(1).Split(","c).Contains(word.Word.Word) AndAlso p(2) = word.Word.Category)
                ' Across clues lie before the DOWN header and down clues from it on, so a clue
                ' filed under the wrong direction fails.
                Dim section = If(word.Direction = Direction.Across, clues.Take(down), clues.Skip(down))
                ' A clue reads as the number stored at the word's first cell, the category in
                ' brackets, then the clue; for example, 3 at row 2, column 0 with category Colours
                ' gives '3. [Colours] Pale'.
                Assert.Contains(game.Field(Of Integer(,))("ClueNumbers")(word.Row, word.Col) & ". [" & word.Word.Category & "] " & word.Word.Clue, section)
            Next
            ' The category box starts with All, then lists each category once, in the order its
            ' first word appears in PlacedWords.
            Assert.Equal({"All"}.Concat(game.Words.Select(Function(w) w.Word.Category).Distinct()),
                         game.Field(Of ComboBox)("_cmbCategory").Items.Cast(Of String)())

            ' The clock may already have ticked while the start's dialogs were answered.
            Dim ticks = game.Field(Of Integer)("ElapsedSeconds")
            ' Waits at most five seconds for one tick. With ticks = 7 the label must read 'Time:
            ' 00:08', which is two-digit minutes and seconds; the check assumes fewer than 59
            ' seconds have passed.
            game.WaitFor(Function() game.Field(Of Integer)("ElapsedSeconds") <> ticks, 5)
            Assert.Equal("Time: 00:" & (ticks + 1).ToString("00"), game.Label("lblTimer"))
        End Using
    End Sub

    <Fact>
    Public Sub TypingUpperCasesRefusesDigitsColoursAndScoresACorrectLetterOnce()
        Using game As New Game()
            Dim word = FirstAcross(game)
            Dim answer = game.Words.First(Function(w) w.Direction = Direction.Across).Word.Word
            Dim start = game.Score
            ' The key is let go in the next cell, which already holds a letter: the cursor stays there.
            game.Cell(word(1)).Text = answer(1)
            ' The second cell is filled before the first is selected, so the advance after the
            ' first letter lands in a cell that already has a letter; the key-up then arrives
            ' there.
            game.SelectCell(word(0))
            ' A lower-case letter is typed; the cell must show it upper-cased, and because it is
            ' right it adds exactly one point.
            game.Type(Char.ToLower(answer(0)))
            Assert.Equal(answer(0).ToString(), game.Cell(word(0)).Text)
            Assert.Equal(start + 1, game.Score)
            Assert.Same(game.Cell(word(1)), game.FocusedCell())

            ' The digit is refused, leaving the cell's correct letter and the focus in place. The
            ' next letter is sure to differ from the answer (Z when the answer is Q), so it
            ' replaces the letter, scores nothing and moves the focus on to the third cell.
            game.Type("1" & If(answer(1) = "Q"c, "Z", "Q"))
            Assert.NotEqual(answer(1).ToString(), game.Cell(word(1)).Text)
            Assert.Equal(start + 1, game.Score)
            Assert.Same(game.Cell(word(2)), game.FocusedCell())

            ' Leaving the word's highlight shows the cells' own colours.
            game.Press(Keys.Divide)
            ' With the highlight gone, the right first letter shows light green and the wrong
            ' second letter light coral.
            Assert.Equal(Color.LightGreen, game.Cell(word(0)).BackColor)
            Assert.Equal(Color.LightCoral, game.Cell(word(1)).BackColor)

            ' Backspace empties the cell; typing the letter again does not score again.
            game.SelectCell(word(0))
            ' The whole letter is selected so that the single backspace, sent with its character
            ' code 8, removes it; an emptied cell goes back to white.
            game.Cell(word(0)).SelectAll()
            game.Press(Keys.Back, ChrW(8))
            Assert.Equal("", game.Cell(word(0)).Text)
            Assert.Equal(Color.White, game.Cell(word(0)).BackColor)
            ' Typing the same correct letter a second time leaves the score at start + 1, so each
            ' cell pays its letter point only once.
            game.Type(answer(0))
            Assert.Equal(answer(0).ToString(), game.Cell(word(0)).Text)
            Assert.Equal(start + 1, game.Score)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowsGoToTheNextOpenCellAndNumpadSlashTurnsTheWord()
        Using game As New Game()
            Dim across = FirstAcross(game)
            ' A letter in the neighbouring cell does not make the arrow skip it.
            game.Cell(across(1)).Text = "Q"
            game.SelectCell(across(0))
            game.Press(Keys.Right)
            Assert.Same(game.Cell(across(1)), game.FocusedCell())
            game.Press(Keys.Left)
            Assert.Same(game.Cell(across(0)), game.FocusedCell())

            ' Down from a cell above a black square jumps over it to the next open cell.
            Dim cells = game.Cells
            ' Cells holds Nothing for each black square, so Nothing is how the search below tells
            ' a black square from an open one.
            Dim size = cells.GetLength(0)
            ' Searches in reading order for an open cell whose lower neighbour is black and which
            ' still has an open cell further down the same column. r stops at size - 3, so r + 1
            ' and r + 2 stay inside the grid. The Point holds the column as X and the row as Y, as
            ' CellsOf uses them.
            Dim from = (From r In Enumerable.Range(0, size - 2), c In Enumerable.Range(0, size)
                        Where cells(r, c) IsNot Nothing AndAlso cells(r + 1, c) Is Nothing AndAlso
                              Enumerable.Range(r + 2, size - r - 2).Any(Function(k) cells(k, c) IsNot Nothing)
                        Select New Point(c, r)).First()
            ' The range may run past the last row, but First stops at the first open cell below
            ' the black square, which the search above made sure exists.
            Dim landing = Enumerable.Range(from.Y + 2, size).First(Function(k) cells(k, from.X) IsNot Nothing)
            game.SelectCell(from)
            game.Press(Keys.Down)
            Assert.Same(cells(landing, from.X), game.FocusedCell())

            ' At a crossing, "/" moves the highlight from the across word to the down word.
            Dim downWord = game.Words.First(Function(w) w.Direction = Direction.Down)
            ' The first down word comes first, then the first across word that shares a cell with
            ' it, so crossing is a cell both words use.
            Dim down = Game.CellsOf(downWord)
            Dim acrossWord = game.Words.First(Function(w) w.Direction = Direction.Across AndAlso Game.CellsOf(w).Intersect(down).Any())
            Dim crossing = Game.CellsOf(acrossWord).Intersect(down).First()
            game.SelectCell(crossing)
            ' Selecting the crossing in Across mode lights the rest of the across word light blue.
            Assert.All(Game.CellsOf(acrossWord).Except({crossing}), Sub(p) Assert.Equal(Color.LightBlue, game.Cell(p).BackColor))
            game.Press(Keys.Divide)
            Assert.Equal("Mode: Down", game.Label("lblMode"))
            ' After the slash the selected cell turns deep sky blue, the down word's other cells
            ' take the light blue and the across word's cells lose it; a second slash goes back to
            ' Across.
            Assert.Equal(Color.DeepSkyBlue, game.Cell(crossing).BackColor)
            Assert.All(down.Except({crossing}), Sub(p) Assert.Equal(Color.LightBlue, game.Cell(p).BackColor))
            Assert.All(Game.CellsOf(acrossWord).Except({crossing}), Sub(p) Assert.NotEqual(Color.LightBlue, game.Cell(p).BackColor))
            game.Press(Keys.Divide)
            Assert.Equal("Mode: Across", game.Label("lblMode"))
        End Using
    End Sub

    <Fact>
    Public Sub CheckColoursEveryCellAndScoresACompletedPuzzle()
        Using game As New Game()
            Dim letters = game.Cells.Cast(Of TextBox)().Where(Function(c) c IsNot Nothing).ToList()
            ' Checking the empty board marks every letter cell wrong, keeps Hard's starting 75
            ' points and opens no dialog, leaving only the two start-up entries in Shown.
            game.Click("btnCheck")
            Assert.All(letters, Sub(c) Assert.Equal(Color.LightCoral, c.BackColor))
            Assert.Equal(75, game.Score)
            Assert.Equal(2, game.Shown.Count)

            game.FillSolution()
            ' Speedy answers the best-time name prompt that completing the puzzle opens.
            game.Answers.Enqueue("Speedy")
            game.Click("btnCheck")
            Assert.All(letters, Sub(c) Assert.Equal(Color.LightGreen, c.BackColor))
            ' 75 at the start, plus the 50-point puzzle bonus, plus the 25-point speed bonus for
            ' finishing within Hard's 180-second limit from the level table.
            Assert.Equal(75 + 50 + 25, game.Score)
            Dim time = game.Field(Of Integer)("ElapsedSeconds")
            ' After the start-up entries come the best-time prompt's title, the speed-bonus box
            ' and the achievement box, with the summary last.
            Assert.Equal({"Best Time Record", "Speed Bonus! +25 points"}, game.Shown.Skip(2).Take(2))
            Assert.Contains("ACHIEVEMENT UNLOCKED!" & Environment.NewLine & "First Puzzle", game.Shown(4))
            Assert.Equal("Crossword completed!" & Environment.NewLine &
                         "Time: 00:" & time.ToString("00") & Environment.NewLine &
                         "Puzzle Bonus: +50" & Environment.NewLine &
                         "Final Score: 150" & Environment.NewLine &
                         "High Score: 150" & Environment.NewLine &
                         "Hints Used: 0" & Environment.NewLine &
                         "Star Rating: ★★★★☆", game.Shown.Last())
            ' Checking the finished puzzle again pays nothing and opens no dialog.
            Dim shown = game.Shown.Count
            game.Click("btnCheck")
            Assert.Equal(150, game.Score)
            Assert.Equal(shown, game.Shown.Count)
            ' No besttimes.txt existed before, so the file holds just the new record as
            ' name|seconds.
            Assert.Equal({"Speedy|" & time}, File.ReadAllLines(game.InFolder("besttimes.txt")))
            ' One completed puzzle is one game played and one won.
            Assert.Equal({"Tester|1|1|150|150|" & time & "|0|1|0|0|0"}, File.ReadAllLines(game.InFolder("profiles.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub LetterHintRevealsOneCellUntilTheLevelsCapSharedWithWordHints()
        Using game As New Game()
            ' Hard allows three hints. Each fills one more cell with its answer letter in light
            ' yellow and takes 5 points, so the score goes 70, 65, 60.
            For used = 1 To 3
                game.Click("btnHint")
                Dim revealed = game.Cells.Cast(Of TextBox)().Where(Function(c) c IsNot Nothing AndAlso c.Text <> "").ToList()
                Assert.Equal(used, revealed.Count)
                Assert.All(revealed, Sub(c) Assert.Equal(Color.LightYellow, c.BackColor))
                Assert.Equal(75 - 5 * used, game.Score)
                Assert.Equal("Hint used (" & used & "/3). -5 points. Score: " & game.Score, game.Shown.Last())
            Next
            ' Every revealed letter must be the solution's; the loops cover 0 to 14 because Hard's
            ' board is 15 by 15.
            Dim solution = game.Solution
            For r = 0 To 14
                For c = 0 To 14
                    If game.Cells(r, c) IsNot Nothing AndAlso game.Cells(r, c).Text <> "" Then Assert.Equal(solution(r, c).ToString(), game.Cells(r, c).Text)
                Next
            Next
            ' A word hint counts against the same cap, so with all three letter hints used it is
            ' refused and costs nothing.
            game.Click("btnWordHint")
            Assert.Equal("You have used all 3 hints.", game.Shown.Last())
            Assert.Equal(60, game.Score)
        End Using
    End Sub

    <Fact>
    Public Sub RevealWordFillsOneUnfinishedWord()
        Using game As New Game()
            game.Click("btnWordHint")
            ' Single fails if no word, or more than one, is fully filled. Exactly one word must be
            ' revealed, and the test relies on the reveal not also completing a crossing word.
            Dim word = game.Words.Single(Function(w) Game.CellsOf(w).All(Function(p) game.Cell(p).Text <> ""))
            Assert.Equal(word.Word.Word, String.Concat(Game.CellsOf(word).Select(Function(p) game.Cell(p).Text)))
            Assert.All(Game.CellsOf(word), Sub(p) Assert.Equal(Color.LightYellow, game.Cell(p).BackColor))
            ' 75 less the 20-point word hint gives 55.
            Assert.Equal(55, game.Score)
            Assert.Equal("Hint used (1/3): Revealed word '" & word.Word.Word & "' (-20 points). Score: 55", game.Shown.Last())
        End Using
    End Sub

    <Fact>
    Public Sub CheckWordScoresARightWordAndWarnsOnceForAWrongOne()
        Using game As New Game()
            ' Clearing SelectedCell by reflection leaves the button with no word to check.
            game.SetField("SelectedCell", Nothing)
            game.Click("btnCheckWord")
            Assert.Equal("Select a cell in the word you want to check.", game.Shown.Last())

            Dim placed = game.Words(0)
            Dim word = Game.CellsOf(placed)
            For i = 0 To word.Count - 1
                game.Cell(word(i)).Text = placed.Word.Word(i)
            Next
            ' Any cell of the word selects it; the second cell is used here.
            game.SelectCell(word(1))
            game.Click("btnCheckWord")
            Assert.All(word, Sub(p) Assert.Equal(Color.LightGreen, game.Cell(p).BackColor))
            ' A right word pays 10, lifting Hard's 75 to 85, and colours every one of its cells
            ' light green.
            Assert.Equal(85, game.Score)
            Assert.Equal("Correct! Word: " & placed.Word.Word & Environment.NewLine & "+10 points", game.Shown.Last())

            ' Only the first letter is made wrong (Z if the answer starts with Q). The check
            ' colours that cell light coral, takes 2 points and adds exactly one message.
            game.Cell(word(0)).Text = If(placed.Word.Word(0) = "Q"c, "Z", "Q")
            Dim before = game.Shown.Count
            game.Click("btnCheckWord")
            Assert.Equal(Color.LightCoral, game.Cell(word(0)).BackColor)
            Assert.Equal(83, game.Score)
            Assert.Equal({"Some letters are incorrect in this word." & Environment.NewLine & "-2 points"}, game.Shown.Skip(before))
        End Using
    End Sub

    <Fact>
    Public Sub AIAssistantShowsClueCategoryPatternAndAnswerForAPenalty()
        Using game As New Game()
            ' With no selected cell the assistant has no word to describe.
            game.SetField("SelectedCell", Nothing)
            game.Click("btnAIAssistant")
            Assert.Equal("Select a word first.", game.Shown.Last())

            Dim placed = game.Words(0)
            Dim word = Game.CellsOf(placed)
            ' Only the first letter is entered, so the pattern shows it followed by one underscore
            ' per remaining letter; a five-letter word starting with C gives 'C____'.
            game.Cell(word(0)).Text = placed.Word.Word(0)
            game.SelectCell(word(1))
            game.Click("btnAIAssistant")
            Assert.Equal("AI Crossword Assistant" & Environment.NewLine & Environment.NewLine &
                         "Clue: " & placed.Word.Clue & Environment.NewLine &
                         "Category: " & placed.Word.Category & Environment.NewLine &
                         "Pattern: " & placed.Word.Word(0) & New String("_"c, word.Count - 1) & Environment.NewLine & Environment.NewLine &
                         "Suggested Answer: " & placed.Word.Word & Environment.NewLine & Environment.NewLine &
                         "Penalty: -25 points", game.Shown.Last())
            ' The 25-point penalty takes Hard's 75 down to 50.
            Assert.Equal(50, game.Score)
        End Using
    End Sub

    <Fact>
    Public Sub RevealPuzzleFillsEveryLetterThenSaysSo()
        Using game As New Game()
            ' Choosing Easy deals a fresh 8 by 8 board, which the loops below cover.
            game.Field(Of ComboBox)("_cmbDifficulty").SelectedIndex = 0
            game.Click("btnRevealPuzzle")
            ' WaitFor pumps the message loop, for up to 20 seconds, until the closing message has
            ' been answered.
            game.WaitFor(Function() game.Shown.Contains("Puzzle Revealed!"))
            Dim solution = game.Solution
            For r = 0 To 7
                For c = 0 To 7
                    ' Only '#' squares are skipped; every other square must show its solution
                    ' letter.
                    If solution(r, c) <> "#"c Then Assert.Equal(solution(r, c).ToString(), game.Cells(r, c).Text)
                Next
            Next
            Assert.Equal("Puzzle Revealed!", game.Shown.Last())
        End Using
    End Sub

    <Fact>
    Public Sub UndoAndRedoTakeBackAndRedoCellEdits()
        Using game As New Game()
            Dim word = FirstAcross(game)
            Dim answer = game.Words.First(Function(w) w.Direction = Direction.Across).Word.Word
            Dim cell = game.Cell(word(0))
            Dim wrong = If(answer(0) = "Q"c, "Z", "Q")
            game.SelectCell(word(0))
            ' The wrong letter goes in first and the correct one over it, so the history holds two
            ' edits; only the correct one earns a letter point, 75 to 76.
            game.Type(wrong)
            game.SelectCell(word(0))
            cell.SelectAll()
            game.Type(answer(0))
            Assert.Equal(76, game.Score)

            ' The Undo button steps back to the wrong letter and Redo steps forward to the right
            ' one.
            game.Click("btnUndo")
            Assert.Equal(wrong, cell.Text)
            game.Click("btnRedo")
            Assert.Equal(answer(0).ToString(), cell.Text)
            ' Run picks Cell_KeyDown by its two arguments, so Ctrl+Z and Ctrl+Y reach the cell's
            ' key handler directly. Two undos walk back past the wrong letter to the empty cell,
            ' and one redo restores the wrong letter.
            game.Run("Cell_KeyDown", cell, New KeyEventArgs(Keys.Control Or Keys.Z))
            Assert.Equal(wrong, cell.Text)
            game.Run("Cell_KeyDown", cell, New KeyEventArgs(Keys.Control Or Keys.Z))
            Assert.Equal("", cell.Text)
            game.Run("Cell_KeyDown", cell, New KeyEventArgs(Keys.Control Or Keys.Y))
            Assert.Equal(wrong, cell.Text)
            ' Undo and redo leave the score unchanged: no point is taken back or paid again.
            Assert.Equal(76, game.Score)

            ' Undone with Ctrl+Z in the cell, then typed over: undo goes back to the undone text.
            game.SelectCell(word(0))
            game.Run("Cell_KeyDown", cell, New KeyEventArgs(Keys.Control Or Keys.Z))
            ' Typing after an undo records a new edit whose previous text is the undone state, the
            ' empty cell.
            game.Type(answer(0))
            game.Run("Cell_KeyDown", cell, New KeyEventArgs(Keys.Control Or Keys.Z))
            Assert.Equal("", cell.Text)

            ' A new puzzle starts with no history.
            game.Click("btnRandomPuzzle")
            ' Redo after a new puzzle finds nothing to restore, so the fresh board stays empty.
            game.Click("btnRedo")
            Assert.True(game.Cells.Cast(Of TextBox)().All(Function(c) c Is Nothing OrElse c.Text = ""))
        End Using
    End Sub

    <Fact>
    Public Sub ScoringShowsThePointsAndStarTableWithTheHighScore()
        Using game As New Game(files:={"highscore.txt", "321"})
            ' highscore.txt held 321 when the form started, and the table shows it as the current
            ' high score.
            game.Click("btnScoring")
            Dim table = game.Shown.Last()
            Assert.StartsWith("SCORING SYSTEM", table)
            For Each line In {"Correct Letter .......... +1", "Puzzle Complete ......... +50", "Word Hint ............... -20",
                              "★★★★☆ = 120-139", "☆☆☆☆☆ = Below 50", "CURRENT HIGH SCORE: 321"}
                ' Appending the newline checks that each entry ends its own line rather than only
                ' appearing somewhere in the text.
                Assert.Contains(line & Environment.NewLine, table)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EachLevelDealsItsOwnBoardWithItsCapScoreAndSpeedLimit()
        Using game As New Game()
            Dim levels = game.Field(Of ComboBox)("_cmbDifficulty")
            ' Each tuple holds the level index, board size, word count, hint cap, starting score
            ' and speed-run limit in seconds.
            For Each level In {(0, 8, 6, 8, 150, 600), (1, 10, 10, 5, 100, 300), (2, 15, 15, 3, 75, 180)}
                ' Changing the selected level deals that level's board at once, without any button
                ' click.
                levels.SelectedIndex = level.Item1
                Assert.Equal(level.Item2, game.Cells.GetLength(0))
                ' The board panel holds one control per square, black squares included, although
                ' Cells keeps Nothing for those.
                Assert.Equal(level.Item2 * level.Item2, game.Field(Of Panel)("_pnlBoard").Controls.Count)
                Assert.Equal(level.Item3, game.Words.Count)
                Assert.Equal(level.Item3 + 3, game.Clues.Count)
                Assert.Equal(level.Item4, game.Field(Of Integer)("MAX_HINTS_CURRENT"))
                Assert.Equal("Score: " & level.Item5, game.Label("lblScore"))
                Assert.Equal(level.Item6, game.Field(Of Integer)("SPEED_RUN_LIMIT"))
            Next
            ' After the loop the Hard board is in play, and checking it empty marks every letter
            ' cell wrong.
            game.Click("btnCheck")
            Assert.All(game.Cells.Cast(Of TextBox)().Where(Function(c) c IsNot Nothing), Sub(c) Assert.Equal(Color.LightCoral, c.BackColor))
        End Using
    End Sub

    <Fact>
    Public Sub RandomPuzzleDealsANewBoardAndResetsScoreHintsAndClock()
        Using game As New Game()
            ' One hint and 50 elapsed seconds give the new puzzle something to reset.
            game.Click("btnHint")
            game.SetField("ElapsedSeconds", 50)
            Dim oldCells = game.Cells
            game.Click("btnRandomPuzzle")
            ' A new Cells array shows that the board was rebuilt rather than cleared.
            Assert.NotSame(oldCells, game.Cells)
            Assert.Equal(15, game.Cells.GetLength(0))
            Assert.True(game.Cells.Cast(Of TextBox)().All(Function(c) c Is Nothing OrElse c.Text = ""))
            ' The score returns to Hard's start of 75, undoing the hint's 5-point charge.
            Assert.Equal(75, game.Score)
            Assert.Equal("Score: 75", game.Label("lblScore"))
            Assert.Equal(0, game.Field(Of Integer)("HintsUsed"))
            ' A tick that fell due while the board was dealt may come right after the clock went back to 0.
            Assert.InRange(game.Field(Of Integer)("ElapsedSeconds"), 0, 49)
            ' The clock keeps running for the new puzzle.
            Assert.True(game.Field(Of Timer)("PuzzleTimer").Enabled)
        End Using
    End Sub

    ' The rules the playing jobs rest on.

    Private Shared Function Grid(ParamArray rows As String()) As Char(,)
        ' Builds a square grid with row r and column c taken from rows(r)(c). Each row string must
        ' be at least as long as the number of rows, and any extra characters are ignored.
        Dim cells(rows.Length - 1, rows.Length - 1) As Char
        For r = 0 To rows.Length - 1
            For c = 0 To rows.Length - 1
                cells(r, c) = rows(r)(c)
            Next
        Next
        Return cells
    End Function

    <Fact>
    Public Sub StarRatingFollowsTheScoringTableAndScoreNeverGoesBelowZero()
        Using game As New Game()
            ' Each pair is a score and its star count. The bounds 50, 75, 100, 120 and 140 each
            ' raise the rating by one, and the value just below each bound keeps the lower count.
            For Each bound In {(49, 0), (50, 1), (74, 1), (75, 2), (99, 2), (100, 3), (119, 3), (120, 4), (139, 4), (140, 5)}
                game.SetField("Score", bound.Item1)
                Assert.Equal(bound.Item2, game.Run("GetStarRating"))
            Next
            game.SetField("Score", 15)
            ' Deducting 20 from 15 stops at zero instead of going negative, and the label shows
            ' the clamped score.
            game.Run("DeductPoints", 20)
            Assert.Equal(0, game.Score)
            Assert.Equal("Score: 0", game.Label("lblScore"))
        End Using
    End Sub

    <Fact>
    Public Sub ClueNumbersGoInReadingOrderWithOneNumberForACellThatStartsBothWays()
        Using game As New Game()
            ' GRID_SIZE, Solution and a zeroed ClueNumbers are replaced so the numbering runs on
            ' this 5 by 5 grid alone.
            game.SetField("GRID_SIZE", 5)
            game.SetField("Solution", Grid("CAT #", "O#E# ", "WAN##", "#####", "HI  #"))
            game.SetField("ClueNumbers", New Integer(4, 4) {})
            ' Numbers go row by row, left to right. C at (0,0) starts both CAT and COW but gets
            ' one number, 1; T at (0,2) starts TEN down and gets 2; W at (2,0) starts WAN and gets
            ' 3; H at (4,0) starts HI and gets 4. Spaces, '#' and letters inside a word, such as
            ' CAT's A, get none.
            game.Run("GenerateClueNumbers")
            Assert.Equal(New Integer(,) {{1, 0, 2, 0, 0}, {0, 0, 0, 0, 0}, {3, 0, 0, 0, 0}, {0, 0, 0, 0, 0}, {4, 0, 0, 0, 0}},
                         game.Field(Of Integer(,))("ClueNumbers"))
        End Using
    End Sub

    <Fact>
    Public Sub StrictPlacementRefusesWordsThatLeaveTheBoardClashTouchOrCrossNothing()
        Using game As New Game()
            game.SetField("GRID_SIZE", 7)
            ' CAT runs across row 3 from column 2, and an O sits under its T at row 4, column 4.
            game.SetField("Solution", Grid("#######", "#######", "#######", "##CAT##", "####O##", "#######", "#######"))
            Dim place = Function(row As Integer, col As Integer, word As String, dir As Direction) CBool(game.Run("CanPlaceWordStrict", row, col, word, dir))
            ' BOD down column 3 would put its O on CAT's A: a clash.
            Assert.False(place(2, 3, "BOD", Direction.Down))
            ' AXE down matches the A, but its X at row 4 would sit beside the O: it touches.
            Assert.False(place(3, 3, "AXE", Direction.Down))
            ' CA across lies on CAT's first two letters, with CAT's T right after its last letter.
            Assert.False(place(3, 2, "CA", Direction.Across))
            ' DOG on the bottom row stays on the board but crosses nothing.
            Assert.False(place(6, 0, "DOG", Direction.Across))
            ' Starting at row -1 leaves the board.
            Assert.False(place(-1, 3, "ABA", Direction.Down))
            ' CUB down shares CAT's C, has black squares on both sides of U and B and a black
            ' square beyond B, so it is accepted.
            Assert.True(place(3, 2, "CUB", Direction.Down))
        End Using
    End Sub
End Class
