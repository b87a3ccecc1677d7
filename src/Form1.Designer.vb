<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlBoard = New System.Windows.Forms.Panel()
        Me.btnHint = New System.Windows.Forms.Button()
        Me.btnScoring = New System.Windows.Forms.Button()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.lstClues = New System.Windows.Forms.ListBox()
        Me.btnWordHint = New System.Windows.Forms.Button()
        Me.btnCheckWord = New System.Windows.Forms.Button()
        Me.lblScore = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.btnLoadPuzzle = New System.Windows.Forms.Button()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.btnRandomPuzzle = New System.Windows.Forms.Button()
        Me.BtnBuilderMode = New System.Windows.Forms.Button()
        Me.btnAddWord = New System.Windows.Forms.Button()
        Me.btnSavePuzzle = New System.Windows.Forms.Button()
        Me.btnImportPuzzle = New System.Windows.Forms.Button()
        Me.btnExportPuzzle = New System.Windows.Forms.Button()
        Me.lblStars = New System.Windows.Forms.Label()
        Me.lblHighScore = New System.Windows.Forms.Label()
        Me.lblTimer = New System.Windows.Forms.Label()
        Me.btnBestTimes = New System.Windows.Forms.Button()
        Me.btnDailyChallenge = New System.Windows.Forms.Button()
        Me.lblDailyTimer = New System.Windows.Forms.Label()
        Me.lblPlayer = New System.Windows.Forms.Label()
        Me.btnProfile = New System.Windows.Forms.Button()
        Me.btnLeaderBoard = New System.Windows.Forms.Button()
        Me.btnStatistics = New System.Windows.Forms.Button()
        Me.btnAchievements = New System.Windows.Forms.Button()
        Me.cmbDifficulty = New System.Windows.Forms.ComboBox()
        Me.lblDifficulty = New System.Windows.Forms.Label()
        Me.btnSaveGame = New System.Windows.Forms.Button()
        Me.btnLoadGame = New System.Windows.Forms.Button()
        Me.btnRevealPuzzle = New System.Windows.Forms.Button()
        Me.btnRedo = New System.Windows.Forms.Button()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.btnAIAssistant = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pnlBoard
        '
        Me.pnlBoard.Location = New System.Drawing.Point(12, 12)
        Me.pnlBoard.Name = "pnlBoard"
        Me.pnlBoard.Size = New System.Drawing.Size(489, 518)
        Me.pnlBoard.TabIndex = 0
        '
        'btnHint
        '
        Me.btnHint.AutoSize = True
        Me.btnHint.Location = New System.Drawing.Point(82, 516)
        Me.btnHint.Name = "btnHint"
        Me.btnHint.Size = New System.Drawing.Size(55, 30)
        Me.btnHint.TabIndex = 3
        Me.btnHint.Text = "Hint"
        Me.btnHint.UseVisualStyleBackColor = True
        '
        'btnScoring
        '
        Me.btnScoring.AutoSize = True
        Me.btnScoring.Location = New System.Drawing.Point(145, 516)
        Me.btnScoring.Name = "btnScoring"
        Me.btnScoring.Size = New System.Drawing.Size(82, 30)
        Me.btnScoring.TabIndex = 16
        Me.btnScoring.Text = "Scoring"
        Me.btnScoring.UseVisualStyleBackColor = True
        '
        'btnCheck
        '
        Me.btnCheck.AutoSize = True
        Me.btnCheck.Location = New System.Drawing.Point(12, 516)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(64, 30)
        Me.btnCheck.TabIndex = 1
        Me.btnCheck.Text = "Check"
        Me.btnCheck.UseVisualStyleBackColor = True
        '
        'lstClues
        '
        Me.lstClues.FormattingEnabled = True
        Me.lstClues.HorizontalScrollbar = True
        Me.lstClues.ItemHeight = 20
        Me.lstClues.Location = New System.Drawing.Point(504, 12)
        Me.lstClues.Name = "lstClues"
        Me.lstClues.ScrollAlwaysVisible = True
        Me.lstClues.Size = New System.Drawing.Size(330, 484)
        Me.lstClues.TabIndex = 2
        '
        'btnWordHint
        '
        Me.btnWordHint.AutoSize = True
        Me.btnWordHint.Location = New System.Drawing.Point(537, 552)
        Me.btnWordHint.Name = "btnWordHint"
        Me.btnWordHint.Size = New System.Drawing.Size(118, 30)
        Me.btnWordHint.TabIndex = 4
        Me.btnWordHint.Text = "Reveal Word"
        Me.btnWordHint.UseVisualStyleBackColor = True
        '
        'btnCheckWord
        '
        Me.btnCheckWord.AutoSize = True
        Me.btnCheckWord.Location = New System.Drawing.Point(661, 552)
        Me.btnCheckWord.Name = "btnCheckWord"
        Me.btnCheckWord.Size = New System.Drawing.Size(109, 30)
        Me.btnCheckWord.TabIndex = 6
        Me.btnCheckWord.Text = "Check Word"
        Me.btnCheckWord.UseVisualStyleBackColor = True
        '
        'lblScore
        '
        Me.lblScore.AutoSize = True
        Me.lblScore.Location = New System.Drawing.Point(857, 187)
        Me.lblScore.Name = "lblScore"
        Me.lblScore.Size = New System.Drawing.Size(63, 20)
        Me.lblScore.TabIndex = 5
        Me.lblScore.Text = "Label1"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(857, 205)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(63, 20)
        Me.lblMode.TabIndex = 7
        Me.lblMode.Text = "Label1"
        '
        'btnLoadPuzzle
        '
        Me.btnLoadPuzzle.AutoSize = True
        Me.btnLoadPuzzle.Location = New System.Drawing.Point(776, 552)
        Me.btnLoadPuzzle.Name = "btnLoadPuzzle"
        Me.btnLoadPuzzle.Size = New System.Drawing.Size(118, 30)
        Me.btnLoadPuzzle.TabIndex = 8
        Me.btnLoadPuzzle.Text = "Load Puzzle"
        Me.btnLoadPuzzle.UseVisualStyleBackColor = True
        '
        'cmbCategory
        '
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(851, 117)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(151, 28)
        Me.cmbCategory.TabIndex = 9
        '
        'btnRandomPuzzle
        '
        Me.btnRandomPuzzle.AutoSize = True
        Me.btnRandomPuzzle.Location = New System.Drawing.Point(851, 43)
        Me.btnRandomPuzzle.Name = "btnRandomPuzzle"
        Me.btnRandomPuzzle.Size = New System.Drawing.Size(154, 30)
        Me.btnRandomPuzzle.TabIndex = 10
        Me.btnRandomPuzzle.Text = "Random Puzzle"
        Me.btnRandomPuzzle.UseVisualStyleBackColor = True
        '
        'BtnBuilderMode
        '
        Me.BtnBuilderMode.AutoSize = True
        Me.BtnBuilderMode.Location = New System.Drawing.Point(12, 588)
        Me.BtnBuilderMode.Name = "BtnBuilderMode"
        Me.BtnBuilderMode.Size = New System.Drawing.Size(127, 30)
        Me.BtnBuilderMode.TabIndex = 11
        Me.BtnBuilderMode.Text = "Builder Mode"
        Me.BtnBuilderMode.UseVisualStyleBackColor = True
        '
        'btnAddWord
        '
        Me.btnAddWord.AutoSize = True
        Me.btnAddWord.Location = New System.Drawing.Point(409, 552)
        Me.btnAddWord.Name = "btnAddWord"
        Me.btnAddWord.Size = New System.Drawing.Size(122, 30)
        Me.btnAddWord.TabIndex = 12
        Me.btnAddWord.Text = "Add Word"
        Me.btnAddWord.UseVisualStyleBackColor = True
        '
        'btnSavePuzzle
        '
        Me.btnSavePuzzle.AutoSize = True
        Me.btnSavePuzzle.Location = New System.Drawing.Point(251, 588)
        Me.btnSavePuzzle.Name = "btnSavePuzzle"
        Me.btnSavePuzzle.Size = New System.Drawing.Size(118, 30)
        Me.btnSavePuzzle.TabIndex = 13
        Me.btnSavePuzzle.Text = "Save Puzzle"
        Me.btnSavePuzzle.UseVisualStyleBackColor = True
        '
        'btnImportPuzzle
        '
        Me.btnImportPuzzle.AutoSize = True
        Me.btnImportPuzzle.Location = New System.Drawing.Point(588, 516)
        Me.btnImportPuzzle.Name = "btnImportPuzzle"
        Me.btnImportPuzzle.Size = New System.Drawing.Size(136, 30)
        Me.btnImportPuzzle.TabIndex = 14
        Me.btnImportPuzzle.Text = "Import Puzzle"
        Me.btnImportPuzzle.UseVisualStyleBackColor = True
        '
        'btnExportPuzzle
        '
        Me.btnExportPuzzle.AutoSize = True
        Me.btnExportPuzzle.Location = New System.Drawing.Point(446, 516)
        Me.btnExportPuzzle.Name = "btnExportPuzzle"
        Me.btnExportPuzzle.Size = New System.Drawing.Size(136, 30)
        Me.btnExportPuzzle.TabIndex = 15
        Me.btnExportPuzzle.Text = "Export Puzzle"
        Me.btnExportPuzzle.UseVisualStyleBackColor = True
        '
        'lblStars
        '
        Me.lblStars.AutoSize = True
        Me.lblStars.Location = New System.Drawing.Point(857, 223)
        Me.lblStars.Name = "lblStars"
        Me.lblStars.Size = New System.Drawing.Size(63, 20)
        Me.lblStars.TabIndex = 17
        Me.lblStars.Text = "Label1"
        '
        'lblHighScore
        '
        Me.lblHighScore.AutoSize = True
        Me.lblHighScore.Location = New System.Drawing.Point(857, 241)
        Me.lblHighScore.Name = "lblHighScore"
        Me.lblHighScore.Size = New System.Drawing.Size(126, 20)
        Me.lblHighScore.TabIndex = 18
        Me.lblHighScore.Text = "High Score: 0"
        '
        'lblTimer
        '
        Me.lblTimer.AutoSize = True
        Me.lblTimer.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimer.Location = New System.Drawing.Point(857, 403)
        Me.lblTimer.Name = "lblTimer"
        Me.lblTimer.Size = New System.Drawing.Size(99, 19)
        Me.lblTimer.TabIndex = 19
        Me.lblTimer.Text = "Time: 00:00"
        '
        'btnBestTimes
        '
        Me.btnBestTimes.AutoSize = True
        Me.btnBestTimes.Location = New System.Drawing.Point(375, 588)
        Me.btnBestTimes.Name = "btnBestTimes"
        Me.btnBestTimes.Size = New System.Drawing.Size(109, 30)
        Me.btnBestTimes.TabIndex = 20
        Me.btnBestTimes.Text = "Best Times"
        Me.btnBestTimes.UseVisualStyleBackColor = True
        '
        'btnDailyChallenge
        '
        Me.btnDailyChallenge.AutoSize = True
        Me.btnDailyChallenge.Location = New System.Drawing.Point(490, 588)
        Me.btnDailyChallenge.Name = "btnDailyChallenge"
        Me.btnDailyChallenge.Size = New System.Drawing.Size(154, 30)
        Me.btnDailyChallenge.TabIndex = 21
        Me.btnDailyChallenge.Text = "Daily Challenge"
        Me.btnDailyChallenge.UseVisualStyleBackColor = True
        '
        'lblDailyTimer
        '
        Me.lblDailyTimer.AutoSize = True
        Me.lblDailyTimer.Location = New System.Drawing.Point(857, 333)
        Me.lblDailyTimer.Name = "lblDailyTimer"
        Me.lblDailyTimer.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyTimer.TabIndex = 22
        '
        'lblPlayer
        '
        Me.lblPlayer.AutoSize = True
        Me.lblPlayer.Location = New System.Drawing.Point(857, 259)
        Me.lblPlayer.Name = "lblPlayer"
        Me.lblPlayer.Size = New System.Drawing.Size(126, 20)
        Me.lblPlayer.TabIndex = 23
        Me.lblPlayer.Text = "Player: Guest"
        '
        'btnProfile
        '
        Me.btnProfile.AutoSize = True
        Me.btnProfile.Location = New System.Drawing.Point(233, 516)
        Me.btnProfile.Name = "btnProfile"
        Me.btnProfile.Size = New System.Drawing.Size(82, 30)
        Me.btnProfile.TabIndex = 24
        Me.btnProfile.Text = "Profile"
        Me.btnProfile.UseVisualStyleBackColor = True
        '
        'btnLeaderBoard
        '
        Me.btnLeaderBoard.AutoSize = True
        Me.btnLeaderBoard.Location = New System.Drawing.Point(322, 516)
        Me.btnLeaderBoard.Name = "btnLeaderBoard"
        Me.btnLeaderBoard.Size = New System.Drawing.Size(118, 30)
        Me.btnLeaderBoard.TabIndex = 25
        Me.btnLeaderBoard.Text = "LeaderBoard"
        Me.btnLeaderBoard.UseVisualStyleBackColor = True
        '
        'btnStatistics
        '
        Me.btnStatistics.AutoSize = True
        Me.btnStatistics.Location = New System.Drawing.Point(730, 516)
        Me.btnStatistics.Name = "btnStatistics"
        Me.btnStatistics.Size = New System.Drawing.Size(109, 30)
        Me.btnStatistics.TabIndex = 26
        Me.btnStatistics.Text = "Statistics"
        Me.btnStatistics.UseVisualStyleBackColor = True
        '
        'btnAchievements
        '
        Me.btnAchievements.AutoSize = True
        Me.btnAchievements.Location = New System.Drawing.Point(845, 516)
        Me.btnAchievements.Name = "btnAchievements"
        Me.btnAchievements.Size = New System.Drawing.Size(127, 30)
        Me.btnAchievements.TabIndex = 27
        Me.btnAchievements.Text = "Achievements"
        Me.btnAchievements.UseVisualStyleBackColor = True
        '
        'cmbDifficulty
        '
        Me.cmbDifficulty.FormattingEnabled = True
        Me.cmbDifficulty.Location = New System.Drawing.Point(851, 12)
        Me.cmbDifficulty.Name = "cmbDifficulty"
        Me.cmbDifficulty.Size = New System.Drawing.Size(154, 28)
        Me.cmbDifficulty.TabIndex = 28
        '
        'lblDifficulty
        '
        Me.lblDifficulty.AutoSize = True
        Me.lblDifficulty.Location = New System.Drawing.Point(857, 277)
        Me.lblDifficulty.Name = "lblDifficulty"
        Me.lblDifficulty.Size = New System.Drawing.Size(126, 20)
        Me.lblDifficulty.TabIndex = 29
        Me.lblDifficulty.Text = "Player: Guest"
        '
        'btnSaveGame
        '
        Me.btnSaveGame.AutoSize = True
        Me.btnSaveGame.Location = New System.Drawing.Point(650, 588)
        Me.btnSaveGame.Name = "btnSaveGame"
        Me.btnSaveGame.Size = New System.Drawing.Size(100, 30)
        Me.btnSaveGame.TabIndex = 30
        Me.btnSaveGame.Text = "Save Game"
        Me.btnSaveGame.UseVisualStyleBackColor = True
        '
        'btnLoadGame
        '
        Me.btnLoadGame.AutoSize = True
        Me.btnLoadGame.Location = New System.Drawing.Point(145, 588)
        Me.btnLoadGame.Name = "btnLoadGame"
        Me.btnLoadGame.Size = New System.Drawing.Size(100, 30)
        Me.btnLoadGame.TabIndex = 31
        Me.btnLoadGame.Text = "Load Game"
        Me.btnLoadGame.UseVisualStyleBackColor = True
        '
        'btnRevealPuzzle
        '
        Me.btnRevealPuzzle.AutoSize = True
        Me.btnRevealPuzzle.Location = New System.Drawing.Point(267, 552)
        Me.btnRevealPuzzle.Name = "btnRevealPuzzle"
        Me.btnRevealPuzzle.Size = New System.Drawing.Size(136, 30)
        Me.btnRevealPuzzle.TabIndex = 32
        Me.btnRevealPuzzle.Text = "Reveal Puzzle"
        Me.btnRevealPuzzle.UseVisualStyleBackColor = True
        '
        'btnRedo
        '
        Me.btnRedo.AutoSize = True
        Me.btnRedo.Location = New System.Drawing.Point(12, 552)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(55, 30)
        Me.btnRedo.TabIndex = 33
        Me.btnRedo.Text = "Redo"
        Me.btnRedo.UseVisualStyleBackColor = True
        '
        'btnUndo
        '
        Me.btnUndo.AutoSize = True
        Me.btnUndo.Location = New System.Drawing.Point(73, 552)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(55, 30)
        Me.btnUndo.TabIndex = 34
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'btnAIAssistant
        '
        Me.btnAIAssistant.AutoSize = True
        Me.btnAIAssistant.Location = New System.Drawing.Point(134, 552)
        Me.btnAIAssistant.Name = "btnAIAssistant"
        Me.btnAIAssistant.Size = New System.Drawing.Size(127, 30)
        Me.btnAIAssistant.TabIndex = 35
        Me.btnAIAssistant.Text = "AI Assistant"
        Me.btnAIAssistant.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1018, 639)
        Me.Controls.Add(Me.btnHint)
        Me.Controls.Add(Me.btnScoring)
        Me.Controls.Add(Me.btnAIAssistant)
        Me.Controls.Add(Me.btnUndo)
        Me.Controls.Add(Me.btnRedo)
        Me.Controls.Add(Me.btnRevealPuzzle)
        Me.Controls.Add(Me.btnLoadGame)
        Me.Controls.Add(Me.btnSaveGame)
        Me.Controls.Add(Me.lblDifficulty)
        Me.Controls.Add(Me.cmbDifficulty)
        Me.Controls.Add(Me.btnAchievements)
        Me.Controls.Add(Me.btnStatistics)
        Me.Controls.Add(Me.btnLeaderBoard)
        Me.Controls.Add(Me.btnProfile)
        Me.Controls.Add(Me.lblPlayer)
        Me.Controls.Add(Me.lblDailyTimer)
        Me.Controls.Add(Me.btnDailyChallenge)
        Me.Controls.Add(Me.btnBestTimes)
        Me.Controls.Add(Me.lblTimer)
        Me.Controls.Add(Me.lblHighScore)
        Me.Controls.Add(Me.lblStars)
        Me.Controls.Add(Me.btnExportPuzzle)
        Me.Controls.Add(Me.btnImportPuzzle)
        Me.Controls.Add(Me.btnSavePuzzle)
        Me.Controls.Add(Me.btnAddWord)
        Me.Controls.Add(Me.BtnBuilderMode)
        Me.Controls.Add(Me.btnRandomPuzzle)
        Me.Controls.Add(Me.cmbCategory)
        Me.Controls.Add(Me.btnLoadPuzzle)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnCheckWord)
        Me.Controls.Add(Me.lblScore)
        Me.Controls.Add(Me.btnWordHint)
        Me.Controls.Add(Me.lstClues)
        Me.Controls.Add(Me.btnCheck)
        Me.Controls.Add(Me.pnlBoard)
        Me.Font = New System.Drawing.Font("Consolas", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Crossword Puzzle Generator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlBoard As Panel
    Friend WithEvents btnCheck As Button
    Friend WithEvents lstClues As ListBox
    Friend WithEvents btnHint As Button
    Friend WithEvents btnWordHint As Button
    Friend WithEvents btnCheckWord As Button
    Friend WithEvents lblScore As Label
    Friend WithEvents lblMode As Label
    Friend WithEvents btnLoadPuzzle As Button
    Friend WithEvents cmbCategory As ComboBox
    Friend WithEvents btnRandomPuzzle As Button
    Friend WithEvents BtnBuilderMode As Button
    Friend WithEvents btnAddWord As Button
    Friend WithEvents btnSavePuzzle As Button
    Friend WithEvents btnImportPuzzle As Button
    Friend WithEvents btnExportPuzzle As Button
    Friend WithEvents btnScoring As Button
    Friend WithEvents lblStars As Label
    Friend WithEvents lblHighScore As Label
    Friend WithEvents lblTimer As Label
    Friend WithEvents btnBestTimes As Button
    Friend WithEvents btnDailyChallenge As Button
    Friend WithEvents lblDailyTimer As Label
    Friend WithEvents lblPlayer As Label
    Friend WithEvents btnProfile As Button
    Friend WithEvents btnLeaderBoard As Button
    Friend WithEvents btnStatistics As Button
    Friend WithEvents btnAchievements As Button
    Friend WithEvents cmbDifficulty As ComboBox
    Friend WithEvents lblDifficulty As Label
    Friend WithEvents btnSaveGame As Button
    Friend WithEvents btnLoadGame As Button
    Friend WithEvents btnRevealPuzzle As Button
    Friend WithEvents btnRedo As Button
    Friend WithEvents btnUndo As Button
    Friend WithEvents btnAIAssistant As Button
End Class
