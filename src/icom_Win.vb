Imports System.Text.RegularExpressions

Namespace Global.iClassLibrary

    '// 共通関数（設定ファイル・文字列・日付・メッセージ・外部起動）
    Public Module icom_Win

        Public Col As Color                             '// メッセージの背景色

        ''' <summary>
        ''' The three arrays are read by the same index, and EraStarts must stay in ascending order
        ''' because Day_Conv takes the last start on or before the date.
        ''' </summary>
        Private ReadOnly Eras() As String = {"M", "T", "S", "H", "R"}
        Private ReadOnly EraNames() As String = {"明治", "大正", "昭和", "平成", "令和"}
        Private ReadOnly EraStarts() As Date = {#1/25/1868#, #7/30/1912#, #12/25/1926#, #1/8/1989#, #5/1/2019#}

        '// 設定ファイルの「key = value」から value を返します。無ければ ""。
        Public Function INF_Get(ByVal file As String, ByVal key As String) As String
            ' A missing file gives the same "" as a missing key, so callers cannot tell the two
            ' apart.
            If Not System.IO.File.Exists(file) Then Return ""
            For Each strLin As String In System.IO.File.ReadAllLines(file, System.Text.Encoding.Default)
                Dim ix As Integer = strLin.IndexOf("="c)
                ' A line with no "=" (ix = -1) or with "=" first (empty key) is skipped. The split
                ' is at the first "=", so a value may contain "=". The key match is exact after
                ' trimming, and the first match wins: "  SV   =  host  " gives "host".
                If ix > 0 AndAlso strLin.Substring(0, ix).Trim = key Then Return strLin.Substring(ix + 1).Trim
            Next
            Return ""
        End Function

        Public Function iNull(ByVal v As Object) As String
            ' Both Nothing and DBNull from a data reader become "", so database fields can be used
            ' as strings directly.
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return v.ToString
        End Function

        Public Function iLeft(ByVal s As String, ByVal n As Integer) As String
            ' Concatenating with "" turns a Nothing argument into an empty string before Left or
            ' Right cuts it.
            Return Left("" & s, n)
        End Function

        Public Function iRight(ByVal s As String, ByVal n As Integer) As String
            Return Right("" & s, n)
        End Function

        Public Function iString(ByVal n As Integer, ByVal c As String) As String
            ' Only the first character of c is used, repeated n times.
            Return New String(CChar(c), n)
        End Function

        '// 日付を kind の形式で返します。S:yyyyMMdd  S/:yyyy/MM/dd  G/:R08/12/16  W:令和08年12月16日
        Public Function Day_Conv(ByVal value As Object, ByVal kind As String) As String
            Dim d As Date
            If Not ToDate(value, d) Then Return ""
            ' Example: 2019/04/30 is on or after the 平成 start of 1989/01/08 but before 2019/05/01,
            ' so era is 3 and yy is 2019 - 1989 + 1 = 31, giving "H31/04/30". A date before
            ' 1868/01/25 finds no era (-1) and is counted from 明治.
            Dim era As Integer = Array.FindLastIndex(EraStarts, Function(s) s <= d)
            If era < 0 Then era = 0
            Dim yy As String = (d.Year - EraStarts(era).Year + 1).ToString("00")
            Select Case kind
                Case "S"
                    Return d.ToString("yyyyMMdd")
                Case "S/"
                    ' The backslashes make the slashes literal, so the output does not follow the
                    ' current culture's date separator.
                    Return d.ToString("yyyy\/MM\/dd")
                Case "G/"
                    Return Eras(era) & yy & d.ToString("\/MM\/dd")
                Case "W"
                    Return EraNames(era) & yy & d.ToString("年MM月dd日")
            End Select
            ' An unknown kind gives "", the same as an unreadable date.
            Return ""
        End Function

        Private Function ToDate(ByVal value As Object, ByRef d As Date) As Boolean
            If TypeOf value Is Date Then d = value : Return True
            Dim s As String = iNull(value).Trim
            ' Accepts an era letter or era name, a one- or two-digit year, month and day,
            ' separated by "/" or 年 and 月, with an optional 日 at the end.
            Dim m As Match = Regex.Match(s, "^(?:([MTSHR])|(明治|大正|昭和|平成|令和))(\d{1,2})[/年](\d{1,2})[/月](\d{1,2})日?$")
            If m.Success Then
                Dim era As Integer = If(m.Groups(1).Success, Array.IndexOf(Eras, m.Groups(1).Value), Array.IndexOf(EraNames, m.Groups(2).Value))
                ' Turns the era year into a Western year. "R08/12/16" gives 2019 + 8 - 1 = 2026,
                ' so the string becomes "2026/12/16". The year is not checked against the era's
                ' end, and the month and day are only checked by TryParse below, so "H99/99/99"
                ' fails there.
                s = (EraStarts(era).Year + CInt(m.Groups(3).Value) - 1) & "/" & m.Groups(4).Value & "/" & m.Groups(5).Value
            ElseIf Regex.IsMatch(s, "^\d{8}$") Then
                ' Eight digits are read as yyyyMMdd. Any other text, such as "2026-12-16
                ' 10:20:30", goes to TryParse unchanged.
                s = s.Substring(0, 4) & "/" & s.Substring(4, 2) & "/" & s.Substring(6, 2)
            End If
            Return Date.TryParse(s, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d)
        End Function

        Public Function TimeNow(ByVal kind As String, ByVal n As Integer) As String
            ' Gives the current local time as HH:mm; neither kind nor n changes the result.
            Return Now.ToString("HH:mm")
        End Function

        '// 色付きのメッセージ。kind の十の位はアイコン（1 エラー 2 質問 3 警告 4 情報）、一の位はボタン（0 OK 4 はい/いいえ）。
        Public Function iMsg(ByVal text As String, ByVal kind As Integer, ByVal title As String, ByVal dflt As String, ByVal back As Color, ByVal owner As IWin32Window) As Integer
            ' Index 0 holds Nothing, so a tens digit of 0 shows no icon. Digits above 4 fail the
            ' length check on the next line.
            Dim icons() As Icon = {Nothing, SystemIcons.Error, SystemIcons.Question, SystemIcons.Warning, SystemIcons.Information}
            Dim frm As New Form With {.Text = title, .BackColor = back, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                                      .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            Dim pnl As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(12)}
            Dim row As New FlowLayoutPanel With {.AutoSize = True}
            ' \ binds tighter than Mod, so this is (kind \ 10) Mod 10. For example, kind 44 gives
            ' 4, the Information icon.
            If kind \ 10 Mod 10 < icons.Length AndAlso icons(kind \ 10 Mod 10) IsNot Nothing Then
                row.Controls.Add(New PictureBox With {.Image = icons(kind \ 10 Mod 10).ToBitmap, .Size = New Size(32, 32)})
            End If
            row.Controls.Add(New Label With {.Text = text, .AutoSize = True, .Padding = New Padding(8)})
            Dim btns As New FlowLayoutPanel With {.AutoSize = True, .Anchor = AnchorStyles.Right}
            ' Only a ones digit of 4 gives はい/いいえ; every other value gives a single OK.
            Dim results() As DialogResult = If(kind Mod 10 = 4, {DialogResult.Yes, DialogResult.No}, {DialogResult.OK})
            For Each r As DialogResult In results
                Dim btn As New Button With {.Text = If(r = DialogResult.Yes, "はい", If(r = DialogResult.No, "いいえ", "OK")), .DialogResult = r}
                btns.Controls.Add(btn)
                ' The first button added becomes the AcceptButton, so Enter chooses はい or OK. No
                ' CancelButton is set, so closing the window returns Cancel.
                If frm.AcceptButton Is Nothing Then frm.AcceptButton = btn
            Next
            pnl.Controls.Add(row)
            pnl.Controls.Add(btns)
            frm.Controls.Add(pnl)
            Using frm
                ' The DialogResult comes back as its integer value (OK 1, Yes 6, No 7), and Using
                ' disposes the form after it closes.
                Return frm.ShowDialog(owner)
            End Using
        End Function

        '// ファイルを関連付けられたプログラムで開きます。Unix では xdg-open が開きます。
        Public Sub GO_exe2(ByVal path As String)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' On Unix the backslashes in a Windows-style path become slashes, and the path is
                ' quoted so spaces survive as one argument.
                Process.Start("xdg-open", """" & path.Replace("\"c, "/"c) & """")
            Else
                Process.Start(path)
            End If
        End Sub

    End Module

End Namespace
