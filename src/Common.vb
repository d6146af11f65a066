''' <summary>
''' Reads one value from a Shift_JIS ini file and measures a string's display width as its Shift_JIS
''' byte count. The two functions are independent and keep no shared state.
''' </summary>
Module Common

    'iniファイルから値を取得(fullpathがFalseならプログラムのフォルダのファイル)
    Public Function Ini_Get(ByVal section As String, ByVal key As String, ByVal filename As String, ByVal fullpath As Boolean) As String
        If Not fullpath Then
            filename = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, filename)
        End If
        Dim nowsection As String = ""
        ' Lines are scanned in order and the current section is whichever bracketed line came
        ' last. The first line in that section that starts with the key and "=" wins, and the key
        ' match is case-sensitive.
        For Each line As String In IO.File.ReadAllLines(filename, Text.Encoding.GetEncoding("shift_jis"))
            If line.StartsWith("[") Then
                ' Trim strips every leading and trailing bracket, so "[VIEW]" becomes "VIEW".
                nowsection = line.Trim("[]".ToCharArray)
            ElseIf nowsection = section And line.StartsWith(key & "=") Then
                '値は書かれたまま(空白も含む)
                Return line.Substring(key.Length + 1)
            End If
        Next
        ' An absent section or key gives an empty string, while a missing file makes ReadAllLines
        ' throw.
        Return ""
    End Function

    '表示幅(半角1・全角2、Shift_JISのバイト数)
    Public Function LenB(ByVal str As String) As Integer
        ' "ab" gives 2 and "現在" gives 4.
        Return Text.Encoding.GetEncoding("shift_jis").GetByteCount(str)
    End Function

End Module
