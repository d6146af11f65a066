''' <summary>
''' UI tests for the FT form. Each test writes a System.ini with a chosen STARTDATE and VIEW flags
''' into the program folder, opens FT and then processes window messages through Pump, so the form's
''' timer has run before Label, geometry, menu checks or tray icons are asserted. Any action that
''' changes the display also needs a later Pump. The overlay test also needs the shell stub script
''' and xdotool.
''' </summary>
Public Class FTTests

    'テスト用のSystem.iniをプログラムのフォルダに書く(viewは空白区切り)
    Private Sub WriteIni(ByVal startdate As Date, ByVal view As String)
        ' Spaces in the view string become line breaks, so each flag becomes its own key line.
        ' MHFCLASS keeps its surrounding spaces because Ini_Get returns values exactly as written.
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "System.ini"),
            "[SYSTEMDATA]" & vbCrLf & "STARTDATE=" & Format(startdate, "yyyy/MM/dd HH:mm:ss") & vbCrLf &
            "MHFCLASS= M H F " & vbCrLf & "HANSYOKU=繁殖テスト" & vbCrLf & "ONDAN=温暖料理のテストです" & vbCrLf & "KANREI=寒冷テスト" & vbCrLf &
            "[VIEW]" & vbCrLf & view.Replace(" ", vbCrLf) & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
    End Sub

    'System.iniを書いてFTを開く
    Private Function Open(ByVal startdate As Date, ByVal view As String) As FT
        WriteIni(startdate, view)
        Dim f As New FT
        f.Show()
        ' The form gets 0.3 seconds of message processing before any assertion reads it.
        Pump(0.3)
        Return f
    End Function

    'イベントを処理しながら待つ
    Private Sub Pump(ByVal sec As Double)
        ' The deadline is wall-clock time, and pending messages are handled about every 10 ms
        ' until it passes.
        Dim t As Date = Now.AddSeconds(sec)
        Do While Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    'コマンドを実行して出力を返す
    Private Function Run(ByVal file As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Output is read to the end before waiting, so the child process is never blocked on a
        ' full output pipe.
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out.Trim()
    End Function

    '代役のゲームウィンドウを開いて前面に出す(stubs/game-window.sh、640x400+100+50)
    'Timerが先に来るとwindowsetが置き直さないので、TimerWが動く間は止めておく
    Private Function GameWindow(ByVal ParamArray forms() As FT) As String
        Array.ForEach(forms, Sub(f) f.Timer.Stop())
        Dim game As String = Run("sh", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/game-window.sh") & " " &
                                 IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "System.ini"))
        Pump(0.5)
        Array.ForEach(forms, Sub(f) f.Timer.Start())
        Return game
    End Function

    'タスクトレイのアイコンのクリック
    Private Sub TrayClick(ByVal icon As NotifyIcon, ByVal button As MouseButtons)
        ' OnMouseClick is non-public, so it is called through reflection to simulate a single
        ' click with the given button.
        GetType(NotifyIcon).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(icon, {New MouseEventArgs(button, 1, 0, 0, 0)})
    End Sub

    Private Const ALLROWS As String = "FULLSCREEN=0 NOWTIME=1 DAYNIGHT=1 SEASON=1 NOWSALE=1"

    <Fact>
    Public Sub StartShowsTheRows()
        Using f As FT = Open(#6/28/2007#, ALLROWS)
            Assert.StartsWith("現在日時 " & Format(Now, "yy/MM/dd HH:mm") & " ： 現在「", f.Label.Text)
            ' With all flags on there are four rows joined by " ： ": time, day/night, season and
            ' sale.
            Assert.Equal(4, Split(f.Label.Text, " ： ").Length)
        End Using
    End Sub

    <Fact>
    Public Sub TimeRowsFollowTheStartDate()
        '2日と20分: 昼の始まり、季節の残り100分、偶数日はセール
        '5日と75分: 夜の残り25分、季節の残り225分、奇数日は翌日のセール
        For Each c In {New With {.min = 2 * 1440 + 20, .text = "現在「昼」です。昼夜交代まで50分 ： 季節交代まで01時間40分 ： 道具セール開催中@"},
                       New With {.min = 5 * 1440 + 75, .text = "現在「夜」です。昼夜交代まで25分 ： 季節交代まで03時間45分 ： 明日は調合セール@"}}
            ' The start date is Now minus c.min, so exactly c.min minutes have elapsed. For
            ' example, 2*1440+20 gives 2900 minutes.
            Using f As FT = Open(Now.AddMinutes(-c.min), "FULLSCREEN=0 NOWTIME=0 DAYNIGHT=1 SEASON=1 NOWSALE=1")
                ' The expected tail counts down to 00:01 tomorrow. At 22:30 that is 1h31m, which
                ' is written "01時間31分"; Fix truncates the hours.
                Dim left As TimeSpan = Today.AddDays(1).AddMinutes(1) - Now
                Assert.Equal(c.text & Format(Fix(left.TotalHours), "00") & "時間" & Format(left.Minutes, "00") & "分", f.Label.Text)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ViewFlagsLeaveRowsOut()
        Using f As FT = Open(#6/28/2007#, "FULLSCREEN=0 NOWTIME=0 DAYNIGHT=1 SEASON=1 NOWSALE=0")
            ' With NOWSALE=0 the sale row is gone, and "." matches the single character 昼 or 夜.
            Assert.Matches("^現在「.」です。昼夜交代まで\d\d分 ： 季節交代まで\d\d時間\d\d分$", f.Label.Text)
        End Using
        Using f As FT = Open(#6/28/2007#, "FULLSCREEN=0 NOWTIME=1 DAYNIGHT=0 SEASON=0 NOWSALE=1")
            ' Only the time and sale rows remain, and the sale row ends with "@" and a countdown.
            Assert.Matches("^現在日時 [0-9/: ]+ ： .+セール.*@\d\d時間\d\d分$", f.Label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OverlayFollowsTheGameWindow()
        '一段目は「現在日時 yy/MM/dd HH:mm」の23桁
        Dim windowed As FT = Open(#6/28/2007#, "FULLSCREEN=0 NOWTIME=1 DAYNIGHT=0 SEASON=0 NOWSALE=0")
        Dim full As FT = Open(#6/28/2007#, "FULLSCREEN=1 NOWTIME=1 DAYNIGHT=0 SEASON=0 NOWSALE=0")
        Dim game As String = GameWindow(windowed, full)
        Try
            ' The game window is at 100,50. The full-screen overlay sits on its corner and the
            ' windowed one at 103,80, and both are 140x12 for the single row.
            Assert.Equal({103, 80, 140, 12}, {windowed.Left, windowed.Top, windowed.Width, windowed.Height})
            Assert.Equal({100, 50, 140, 12}, {full.Left, full.Top, full.Width, full.Height})

            '料理の二段目(改行と「温暖：温暖料理のテストです」の28桁)があれば24の高さ
            windowed.温暖料理ToolStripMenuItem.PerformClick()
            Pump(1.2)
            ' The longer second row widens the form to 171, and the second line doubles the height
            ' to 24.
            Assert.Equal({171, 24}, {windowed.Width, windowed.Height})

            '他のウィンドウが前面になると画面外へ
            Run("xdotool", "windowfocus " & windowed.Handle.ToString)
            Pump(0.5)
            ' Focusing one form moves both overlays to -10000, not just the focused one.
            Assert.Equal({-10000, -10000}, {windowed.Left, full.Left})
        Finally
            ' This runs even after a failed assertion. game holds the output of the stub script,
            ' which is passed to windowkill as the window to kill.
            Run("xdotool", "windowkill " & game)
            windowed.Close()
            full.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RecipeItemsActLikeRadioButtons()
        Using f As FT = Open(#6/28/2007#, ALLROWS)
            Dim items = {f.繁殖料理ToolStripMenuItem, f.温暖料理ToolStripMenuItem, f.寒冷料理ToolStripMenuItem}
            f.繁殖料理ToolStripMenuItem.PerformClick()
            f.寒冷料理ToolStripMenuItem.PerformClick()
            ' Clicking one item unchecks the others, and clicking an already checked item leaves
            ' none checked.
            Assert.Equal({False, False, True}, items.Select(Function(i) i.Checked))
            f.寒冷料理ToolStripMenuItem.PerformClick()
            Assert.Equal({False, False, False}, items.Select(Function(i) i.Checked))

            '選んだ料理は次のTimerで二段目に出る
            f.繁殖料理ToolStripMenuItem.PerformClick()
            Pump(1.2)
            ' The second row is "繁殖：" followed by the HANSYOKU value written by WriteIni.
            Assert.EndsWith(vbCrLf & "繁殖：繁殖テスト", f.Label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TrayIconHidesAndShows()
        Using f As FT = Open(#6/28/2007#, ALLROWS)
            TrayClick(f.NotifyIcon, MouseButtons.Right)
            ' A right click leaves everything as it was. A left click hides the form and swaps to
            ' NotifyIcon2, and clicking NotifyIcon2 restores it.
            Assert.Equal({True, True, False}, {f.Visible, f.NotifyIcon.Visible, f.NotifyIcon2.Visible})
            TrayClick(f.NotifyIcon, MouseButtons.Left)
            Assert.Equal({False, False, True}, {f.Visible, f.NotifyIcon.Visible, f.NotifyIcon2.Visible})
            TrayClick(f.NotifyIcon2, MouseButtons.Left)
            Assert.Equal({True, True, False}, {f.Visible, f.NotifyIcon.Visible, f.NotifyIcon2.Visible})
        End Using
    End Sub

    <Fact>
    Public Sub ExitItemCloses()
        Dim f As FT = Open(#6/28/2007#, ALLROWS)
        f.終了ToolStripMenuItem.PerformClick()
        ' Exit disposes the form, so no Using block is needed here.
        Assert.True(f.IsDisposed)
    End Sub

End Class
