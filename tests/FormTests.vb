Imports System.IO

' The jobs of tab 全件 and of the window itself, through Form1 against the SQL Server stand-in.
Public Class FormTests

    Private Shared Sub WriteLog(ByVal ParamArray work() As String)
        ' Writes the two log-path keys, then each previous-work line in the form
        ' yyyyMMddHH:mm,from-to.
        File.WriteAllLines(Dir & "異動ﾛｸﾞ.txt", {"ZenLog   =" & Dir & "ZenErr.txt", "IdoLog   =" & Dir & "IdoErr.txt"}.Concat(work))
    End Sub

    <Fact>
    Public Sub StartListsElectionDaysAndTheLastWork()
        ' ON CONFLICT DO NOTHING lets the test run again on a database that already holds the day.
        Pg("senkyo", "INSERT INTO 選挙情報 VALUES ('2025-07-20') ON CONFLICT DO NOTHING")
        WriteLog("2026120110:30,20261101-20261130")
        Dim said As List(Of String) = Nothing
        Dim f As Form1 = Start(said)
        Assert.Empty(said)
        ' Election days are listed newest first, in the 令和 long form.
        Assert.Equal({"令和09年07月25日", "令和07年07月20日"}, f.ComboBox1.Items.Cast(Of String))
        Assert.Equal(Dir & "ZenErr.txt", f.TextBoxEx5.Text)
        Assert.Equal("前回　作業日　：　令和08年12月01日  10:30", f.Label5.Text)
        Assert.Equal("前回　取得期間：　R08/11/01 - R08/11/30", f.Label6.Text)
        Assert.Equal("R08/12/01", f.TextBoxEx27.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub StartStopsWithoutItsSettings()
        ' The settings text is kept and written back in Finally, because every other test needs
        ' the file.
        Dim settings As String = File.ReadAllText(Dir & "接続.txt")
        Try
            File.Delete(Dir & "接続.txt")
            Dim said As List(Of String) = Nothing
            Dim f As Form1 = Start(said)
            Assert.Equal({"システムエラー|【接続.txt】が見つかりません。"}, said)
            Assert.False(f.ButtonExi2.Enabled)
            ' Replacing PWD breaks the password key, so the file is found but reported as wrong,
            ' and the import button stays disabled.
            File.WriteAllText(Dir & "接続.txt", settings.Replace("PWD", "#"))
            f = Start(said)
            Assert.Equal({"システムエラー|【接続.txt】の設定に誤りが有ります。"}, said)
            Assert.False(f.ButtonExi2.Enabled)
        Finally
            File.WriteAllText(Dir & "接続.txt", settings)
        End Try
    End Sub

    <Fact>
    Public Sub FullImportInsertsRowsAndLogsErrors()
        Pg("senkyo", "DELETE FROM 選挙人台帳; DELETE FROM 選挙人異動情報")
        WriteLog()
        ' A well-formed row: twelve fields followed by 63 empty ones.
        Dim row As String = "3000000001,5,12,3,1,山田太郎,ﾔﾏﾀﾞﾀﾛｳ,19800102,東京都千代田区,2,482011,20261201" & New String(","c, 63)
        File.WriteAllLines(Dir & "meibo.csv", Enumerable.Repeat("1,2,3", 1000), Text.Encoding.Unicode)
        Dim f As Form1 = Start()
        f.TextBoxEx4.Text = Dir & "meibo.csv"
        Answer(Sub() f.ButtonExi2.PerformClick(), DialogResult.Yes)
        ' The 1,000 lines of the first file are shown grouped with a comma.
        Assert.Equal("1,000", f.TextBoxEx1.Text)
        ' The four lines are a good row, the same row again, a line short of commas, and a row
        ' with x in a numeric field.
        File.WriteAllLines(Dir & "meibo.csv", {row, row, "1,2,3", row.Replace("3000000001,5,12", "3000000002,5,x")}, Text.Encoding.Unicode)
        Dim said As List(Of String) = Answer(Sub() f.ButtonExi2.PerformClick(), DialogResult.Yes)
        Assert.Equal(2, said.Count)
        Assert.StartsWith("完了通知|読込みが終了しましたが、3件 エラーが有ります。", said(1))
        ' The bar code joins 5, 12, 3 and 1 padded to 005, 0012, 003 and 1, giving 00500120031.
        Assert.Equal({"3000000001 0 005 00500120031 山田太郎 19800102 SYSLINK"},
                     Pg("senkyo", "SELECT concat_ws(' ', 個人番号, 名簿区分, 投票区コード, バーコード, 氏名, 生年月日, UpdateUser) FROM 選挙人台帳 WHERE 執行日 = '2027-07-25'"))
        Assert.Equal({"3000000001 11 20261201"}, Pg("senkyo", "SELECT DISTINCT concat_ws(' ', 個人番号, 異動事由コード, 異動日) FROM 選挙人異動情報"))
        Dim log() As String = File.ReadAllLines(Dir & "ZenErr.txt", Text.Encoding.Unicode)
        ' Each error line carries its CSV line number right-aligned in four places.
        Assert.Equal({"   1: 選挙人台帳 重複エラー", "   2: カンマ不足", "   3: 選挙人台帳 INSERTエラー"}, log.Where(Function(l) l.StartsWith("   ")))
    End Sub

    <Fact>
    Public Sub FullImportStopsOnItsCheckedMistakes()
        Pg("senkyo", "DELETE FROM 選挙人台帳")
        File.WriteAllText(Dir & "meibo.csv", "1000000001,5,12,3,1" & New String(","c, 70), Text.Encoding.Unicode)
        Dim f As Form1 = Start()
        f.TextBoxEx4.Text = Dir & "none.csv"
        Assert.Equal({"ファイルを指定して下さい。|読込みファイルが見つかりません。"}, Answer(Sub() f.ButtonExi2.PerformClick()))
        f.TextBoxEx4.Text = Dir & "meibo.csv"
        ' A path of only a space counts as no path.
        f.TextBoxEx5.Text = " "
        Assert.Equal({"ファイルを指定して下さい。|エラーログ ファイルを指定して下さい。"}, Answer(Sub() f.ButtonExi2.PerformClick()))
        f.TextBoxEx5.Text = Dir & "ZenErr.txt"
        ' Answering いいえ to the confirmation ends the job after that single question, and no rows
        ' are written.
        Assert.Single(Answer(Sub() f.ButtonExi2.PerformClick(), DialogResult.No))
        Assert.Empty(Pg("senkyo", "SELECT 個人番号 FROM 選挙人台帳"))
    End Sub

    <Fact>
    Public Sub EndWritesTheLogPathsBack()
        WriteLog("2026120110:30,20261101-20261130")
        Dim f As Form1 = Start()
        f.TextBoxEx5.Text = "/tmp/zen.txt"
        f.TextBoxEx3.Text = "/tmp/ido.txt"
        f.ButtonExi1.PerformClick()
        Assert.True(f.IsDisposed)
        ' Closing rewrites the two path keys from the boxes and keeps the previous-work lines
        ' after them.
        Assert.Equal({"ZenLog   =/tmp/zen.txt", "IdoLog   =/tmp/ido.txt", "2026120110:30,20261101-20261130"}, File.ReadAllLines(Dir & "異動ﾛｸﾞ.txt"))
    End Sub

    <Fact>
    Public Sub DatesAreWrittenInTheShortEraForm()
        Dim f As Form1 = Start()
        f.TabControl1.SelectedIndex = 1
        f.DTPicker27.Value = New Date(2026, 12, 16)
        Assert.Equal("R08/12/16", f.TextBoxEx27.Text)
        f.TextBoxEx2.Focus()
        ' 2019/04/30 was the last day of 平成, so losing focus rewrites the date as H31/04/30.
        f.TextBoxEx2.Text = "2019/04/30"
        f.TextBoxEx27.Focus()
        Assert.Equal("H31/04/30", f.TextBoxEx2.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ChoosingAFileFillsItsBoxOrAsksAgain()
        Dim f As Form1 = Start()
        Answer(Sub() Raise(f.PictureBox5, "OnClick", EventArgs.Empty))
        Assert.EndsWith("/ZenErr.txt", f.TextBoxEx5.Text)
        ' Cancelling the file dialog ends with an error message instead of filling the box.
        Assert.Equal("エラー|開くファイルを選択して下さい。", Answer(Sub() Raise(f.PictureBox4, "OnClick", EventArgs.Empty), DialogResult.Cancel).Last)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpeningAFileHandsItOnOrSaysItIsMissing()
        Dim f As Form1 = Start()
        f.TextBoxEx5.Text = Dir & "none.txt"
        Assert.Equal({Dir & "none.txt|指定のファイルが見つかりませんでした。"}, Answer(Sub() Raise(f.PictureBox6, "OnClick", EventArgs.Empty)))
        Assert.Empty(Answer(Sub() Raise(f.PictureBox1, "OnClick", EventArgs.Empty)))
        f.Close()
    End Sub

    <Fact>
    Public Sub ControlsColourFollowsTheFocusAndNumberModeTakesDigits()
        Dim f As Form1 = Start()
        f.TextBoxEx1.Focus()
        ' Gold while focused, then SystemColors.Window restored from the colour saved on focus.
        Assert.Equal(Color.Gold, f.TextBoxEx1.BackColor)
        f.ButtonExi2.Focus()
        Assert.Equal(SystemColors.Window, f.TextBoxEx1.BackColor)
        Assert.Equal(Color.Salmon, f.ButtonExi2.BackColor)
        f.TextBoxEx1.Focus()
        Assert.Equal(SystemColors.Control, f.ButtonExi2.BackColor)
        Dim digit As New KeyPressEventArgs("1"c), letter As New KeyPressEventArgs("a"c)
        Raise(f.TextBoxEx1, "OnKeyPress", digit)
        Raise(f.TextBoxEx1, "OnKeyPress", letter)
        ' The digit passes while the letter is marked handled, so TextBoxEx1 is in NumberMode.
        Assert.False(digit.Handled)
        Assert.True(letter.Handled)
        f.Close()
    End Sub

End Class
