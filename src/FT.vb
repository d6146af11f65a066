' Shows a borderless overlay, hidden from the taskbar, that pins a one- or two-line status label
' to a game window found by class name, but only while that window is in the foreground. Settings
' come from System.ini once at load: a start date, the window class, three food texts and display
' toggles. timecalc derives day/night, season and sale state from the minutes and days elapsed
' since the start date, rewrites the label and sizes the form. It also stores the line widths that
' windowset reuses. Timer drives timecalc and TimerW drives windowset, while the tray icons and
' menu items change what is shown.
Option Explicit On

Imports System.Runtime.InteropServices

Public Class FT

    ''' <summary>
    ''' Field order matches the Win32 RECT layout, so GetWindowRect can fill it ByRef with screen
    ''' coordinates.
    ''' </summary>
    Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public Declare Function GetWindowRect Lib "user32.dll" _
            (ByVal hWnd As Integer, _
             ByRef lpRect As RECT) As Integer

    ''' <summary>
    ''' FindWindowA is the ANSI variant; passing Nothing as the window name matches any title, and
    ''' the result is 0 when no window has the class.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" _
    (ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function GetForegroundWindow Lib "user32.dll" _
        Alias "GetForegroundWindow" () As Integer

    'フォームに対するグローバル定数(初期化)
    Dim FULLSCREEN As Boolean = False   'フルスクリーンモード
    Dim NOWTIME As Boolean = True       '現在時刻表示
    Dim DAYNIGHT As Boolean = True      '昼夜表示
    Dim SEASON As Boolean = True        '季節表示
    Dim NOWSALE As Boolean = True       '現在のセール状況表示
    ''' <summary>
    ''' Holds the LenB count of the status line, and cntwidth2 holds what the food line adds;
    ''' windowset multiplies the larger count by 6.1 to get a pixel width.
    ''' </summary>
    Dim cntwidth1 As Integer = 0        '一段目の表示文字数記憶
    Dim cntwidth2 As Integer = 0        '二段目の表示文字数記憶
    Private STARTDATE As Date = #6/28/2007#      'ゲーム開始日
    Private MHFCLASS As String = " M H F "    '親ウィンドウのクラス名
    Private HANSYOKU As String = ""     '繁殖料理
    Private KANREI As String = ""       '寒冷料理
    Private ONDAN As String = ""        '温暖料理
    ''' <summary>
    ''' Time of the previous timecalc call; it starts at the Date default, so the first call
    ''' compares against minute 0.
    ''' </summary>
    Private dteChangeTime As Date

    ''' <summary>
    ''' Shared by both tray icon handlers so either icon toggles the same hidden state.
    ''' </summary>
    Private mehide As Boolean = False
    Private Sub FT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts the form off-screen until windowset moves it onto the game window.
        Me.Top = -500
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ShowInTaskbar = False
        Refresh()

        'ゲーム基礎情報取得
        STARTDATE = CDate(Ini_Get("SYSTEMDATA", "STARTDATE", "System.ini", False))
        MHFCLASS = Ini_Get("SYSTEMDATA", "MHFCLASS", "System.ini", False)
        HANSYOKU = Ini_Get("SYSTEMDATA", "HANSYOKU", "System.ini", False)
        ONDAN = Ini_Get("SYSTEMDATA", "ONDAN", "System.ini", False)
        KANREI = Ini_Get("SYSTEMDATA", "KANREI", "System.ini", False)

        'ディスプレイ設定取得
        If Ini_Get("VIEW", "FULLSCREEN", "System.ini", False) = 1 Then
            FULLSCREEN = True
        End If
        If Ini_Get("VIEW", "NOWTIME", "System.ini", False) = 0 Then
            NOWTIME = False
        End If
        If Ini_Get("VIEW", "DAYNIGHT", "System.ini", False) = 0 Then
            DAYNIGHT = False
        End If
        If Ini_Get("VIEW", "SEASON", "System.ini", False) = 0 Then
            SEASON = False
        End If
        If Ini_Get("VIEW", "NOWSALE", "System.ini", False) = 0 Then
            NOWSALE = False
        End If

        '表示文字列を作成して書き込み
        textrefresh(timecalc())
    End Sub
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        '表示文字列作成
        timecalc()
    End Sub

    Private Sub windowset()
        Dim rec As RECT
        Dim hWnd As Integer
        ' Bitwise And of the handle with the Boolean comparison (True is -1) gives the handle
        ' itself when the window is foreground and 0 otherwise; a missing window also gives 0.
        If (FindWindow(MHFCLASS, Nothing) And (FindWindow(MHFCLASS, Nothing) = GetForegroundWindow)) Then
            ' Repositioning runs only while Width equals 2, and any other width leaves the
            ' position unchanged.
            If (Me.Width = 2) Then
                hWnd = FindWindow(MHFCLASS, Nothing)
                GetWindowRect(hWnd, rec)
                If FULLSCREEN Then
                    Me.Left = rec.Left
                    Me.Top = rec.Top
                Else
                    ' In windowed mode the label is offset 3 px right and 30 px down from the
                    ' window's outer corner, while full-screen uses the corner directly.
                    Me.Left = rec.Left + 3
                    Me.Top = rec.Top + 30
                End If

                ' Height 12 or 24 is set by timecalc; the width is the larger count times 6.1,
                ' e.g. 41 becomes 250.1 and is rounded to 250 on assignment.
                If Me.Height = 12 Then '一段表示
                    If cntwidth1 > cntwidth2 Then
                        Me.Width = cntwidth1 * 6.1
                    Else
                        Me.Width = cntwidth2 * 6.1
                    End If
                    Label.Width = Me.Width
                ElseIf Me.Height = 24 Then '二段表示
                    If cntwidth1 > cntwidth2 Then
                        Me.Width = cntwidth1 * 6.1
                    Else
                        Me.Width = cntwidth2 * 6.1
                    End If
                    Label.Width = Me.Width
                End If
                textrefresh(timecalc)
            End If
        Else
            ' When the game window is absent or not in front, the form is collapsed and pushed far
            ' left instead of being hidden.
            Me.Width = 0
            Me.Left = -10000
        End If
    End Sub




    Private Function timecalc() As String
        Dim data_count As Integer = 0  '表示するデータ

        Dim dtl As Date = Now     '現在時刻
        Dim dto As Date = STARTDATE   '開始時刻

        Dim str_min As String       '現在時刻－開始時刻 分単位
        Dim str_day As String       '現在時刻－開始時刻 日単位
        Dim str_min_ampm As String  '分単位の分秒＋AM/PM
        Dim str_min_season As String    '分単位の季節分＋季節内部共通
        Dim str_salestate As String    'セールの状態

        Dim dteSaleTime As Date     '次の日付
        Dim SALENEXTHOUR As String  'デイリーセールまでの時間
        Dim SALENEXTMIN As String   'デイリーセールまでの分


        ' DateDiff counts minute and day boundaries crossed since STARTDATE; the results are
        ' stored as strings and converted back to numbers by Mod.
        str_min = DateDiff(DateInterval.Minute, dto, dtl)           '分を取得
        str_day = DateDiff(DateInterval.Day, dto, dtl)              '日を取得

        ' A 100-minute cycle: 0–49 is day and 50–99 is night, e.g. 1234 minutes gives 34, so it is
        ' day with 16 minutes left.
        str_min_ampm = str_min Mod 100                      '分秒 100で割った余りを取得
        ' A 1500-minute season cycle, e.g. a remainder of 1000 leaves 500 minutes, shown as
        ' 08時間20分.
        str_min_season = str_min Mod (60 * 25)              '季節内部分秒段分秒 1500で割った余りを取得
        ' An 8-day sale rotation in which even days show the running sale and odd days announce
        ' the next day's sale.
        str_salestate = str_day Mod 8                       'デイリーセールの状態を取得

        ' The countdown target is 00:01 tomorrow; the hours value counts hour boundaries crossed
        ' and the minutes value is the minute-boundary count Mod 60.
        dteSaleTime = Today.AddDays(1).AddMinutes(1)            'デイリーセールの日付を取得
        SALENEXTHOUR = DateDiff(DateInterval.Hour, dtl, dteSaleTime)          'デイリーセールまでの時間を取得
        SALENEXTMIN = DateDiff(DateInterval.Minute, dtl, dteSaleTime) Mod 60   'デイリーセールまでの時間を取得

        '表示文字の生成
        Dim strDisp As String = ""
        ' Reset on every call so that a disabled section leaves no stale width.
        cntwidth1 = 0
        cntwidth2 = 0

        If NOWTIME Then
            strDisp &= "現在日時 " & Format(Now, "yy/MM/dd HH:mm")
            data_count += 1
        End If
        If DAYNIGHT Then
            ' A nonzero count acts as True, so the separator goes only between items and never
            ' before the first.
            If data_count Then
                strDisp &= " ： "
            End If
            If str_min_ampm < 50 Then
                strDisp &= "現在「昼」です。昼夜交代まで" & Format(50 - str_min_ampm, "00") & "分"
            Else
                strDisp &= "現在「夜」です。昼夜交代まで" & Format(100 - str_min_ampm, "00") & "分"
            End If
            data_count += 1
        End If
        If SEASON Then
            If data_count Then
                strDisp &= " ： "
            End If
            strDisp &= "季節交代まで" & Format(Math.Floor((1500 - str_min_season) / 60), "00") & "時間" & Format((1500 - str_min_season) Mod 60, "00") & "分"
            data_count += 1
        End If
        If NOWSALE Then
            If data_count Then
                strDisp &= " ： "
            End If
            Select Case str_salestate
                Case 0
                    strDisp &= "半額セール開催中"
                Case 2
                    strDisp &= "道具セール開催中"
                Case 4
                    strDisp &= "食材セール開催中"
                Case 6
                    strDisp &= "調合セール開催中"
                Case 1
                    strDisp &= "明日は道具セール"
                Case 3
                    strDisp &= "明日は食材セール"
                Case 5
                    strDisp &= "明日は調合セール"
                Case 7
                    strDisp &= "明日は半額セール"
            End Select
            strDisp &= "@" & Format(CInt(SALENEXTHOUR), "00") & "時間" & Format(CInt(SALENEXTMIN), "00") & "分"
            data_count += 1
        End If

        cntwidth1 = LenB(strDisp)

        ' The click handlers keep at most one of these items checked, and the food line is not
        ' counted in data_count.
        If 繁殖料理ToolStripMenuItem.Checked Then
            If data_count Then
                strDisp &= vbCrLf
            End If
            strDisp &= "繁殖：" & HANSYOKU
        ElseIf 温暖料理ToolStripMenuItem.Checked Then
            If data_count Then
                strDisp &= vbCrLf
            End If
            strDisp &= "温暖：" & ONDAN
        ElseIf 寒冷料理ToolStripMenuItem.Checked Then
            If data_count Then
                strDisp &= vbCrLf
            End If
            strDisp &= "寒冷：" & KANREI
        End If
        ' If no food item is checked this stays 0, which selects the one-line layout below.
        cntwidth2 = LenB(strDisp) - cntwidth1

        ' Rewrites the label when the minute differs from the previous call or the text has changed.
        If dteChangeTime.Minute <> dtl.Minute Or Label.Text <> strDisp Then
            textrefresh(strDisp)
        End If

        If (FindWindow(MHFCLASS, Nothing) And (FindWindow(MHFCLASS, Nothing) = GetForegroundWindow)) Then
            ' With only a food line selected data_count is 0, so the form collapses to zero width.
            If data_count = 0 Then '表示するデータ数
                Me.Width = 0
            Else
                ' The larger of the two counts sets the width so the longer line fits.
                If cntwidth2 = 0 Then '一段表示
                    If cntwidth1 > cntwidth2 Then
                        Me.Width = cntwidth1 * 6.1
                    Else
                        Me.Width = cntwidth2 * 6.1
                    End If
                    Label.Width = Me.Width
                    Me.Height = 12
                    Label.Height = Me.Height
                Else '二段表示
                    If cntwidth1 > cntwidth2 Then
                        Me.Width = cntwidth1 * 6.1
                    Else
                        Me.Width = cntwidth2 * 6.1
                    End If
                    Label.Width = Me.Width
                    Me.Height = 24
                    Label.Height = Me.Height
                End If
            End If
        End If

        ' Saved for the next call's minute comparison.
        dteChangeTime = dtl

        ' Timer_Tick discards this result, while FT_Load and windowset pass it to textrefresh.
        timecalc = strDisp

    End Function

    Private Sub textrefresh(ByVal text As String)
        Label.Text = text
    End Sub

    ''' <summary>
    ''' Only a left click toggles; the two tray icons are swapped so that one shows the form and the
    ''' other hides it, with the same logic as NotifyIcon2_MouseClick.
    ''' </summary>
    Private Sub NotifyIcon_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If mehide = False Then
                Me.Hide()
                mehide = True
                NotifyIcon.Visible = False
                NotifyIcon2.Visible = True
            Else
                Me.Show()
                mehide = False
                NotifyIcon.Visible = True
                NotifyIcon2.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repositioning is driven by its own timer, separate from the text refresh.
    ''' </summary>
    Private Sub TimerW_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerW.Tick
        windowset()
    End Sub


    ''' <summary>
    ''' The three food items behave like radio buttons that can all be cleared: clicking a checked
    ''' item unchecks it, and checking one clears the others; timecalc picks up the change on the
    ''' next Timer tick.
    ''' </summary>
    Private Sub 繁殖料理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 繁殖料理ToolStripMenuItem.Click
        If 繁殖料理ToolStripMenuItem.Checked Then
            繁殖料理ToolStripMenuItem.Checked = False
        Else
            繁殖料理ToolStripMenuItem.Checked = True
            温暖料理ToolStripMenuItem.Checked = False
            寒冷料理ToolStripMenuItem.Checked = False
        End If
        ContextMenu.Show()
    End Sub

    Private Sub 温暖料理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 温暖料理ToolStripMenuItem.Click
        If 温暖料理ToolStripMenuItem.Checked Then
            温暖料理ToolStripMenuItem.Checked = False
        Else
            繁殖料理ToolStripMenuItem.Checked = False
            温暖料理ToolStripMenuItem.Checked = True
            寒冷料理ToolStripMenuItem.Checked = False
        End If
        ContextMenu.Show()
    End Sub

    Private Sub 寒冷料理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 寒冷料理ToolStripMenuItem.Click
        If 寒冷料理ToolStripMenuItem.Checked Then
            寒冷料理ToolStripMenuItem.Checked = False
        Else
            繁殖料理ToolStripMenuItem.Checked = False
            温暖料理ToolStripMenuItem.Checked = False
            寒冷料理ToolStripMenuItem.Checked = True
        End If
        ContextMenu.Show()
    End Sub

    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub NotifyIcon2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon2.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If mehide = False Then
                Me.Hide()
                mehide = True
                NotifyIcon.Visible = False
                NotifyIcon2.Visible = True
            Else
                Me.Show()
                mehide = False
                NotifyIcon.Visible = True
                NotifyIcon2.Visible = False
            End If
        End If
    End Sub
End Class
