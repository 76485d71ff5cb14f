' The jobs of tab 異動, through Form1 with both stand-ins: the registry's changes of today.
Public Class ChangeTests

    ''' <summary>
    ''' Empties the register and change tables in both databases before each test. It leaves three
    ''' register rows and four change rows dated 2026-12-10 to 2026-12-13, then opens the window on
    ''' its second tab.
    ''' </summary>
    Private Shared Function Prepare() As Form1
        Pg("senkyo", "DELETE FROM 選挙人台帳; DELETE FROM 選挙人異動情報;" &
           "INSERT INTO 選挙人台帳 (個人番号, 名簿区分, 執行日, 異動先自治体コード, 異動先住所１) VALUES" &
           " (1000000001, '0', '2027-07-25', NULL, NULL), (1000000002, '0', '2027-07-25', '482011', 'x'), (1000000003, '0', '2027-07-25', NULL, NULL)")
        ' Address number 4 maps to 1000000009, which has no register row. The address parts are
        ' stored as UTF-8 bytes rather than text.
        Pg("SAMPLEDB", "DELETE FROM ZT001_ATENA; DELETE FROM ZT003_ATENA_IDO; DELETE FROM ZT011_JYUKI_NEW;" &
           "INSERT INTO ZT001_ATENA VALUES (1, 1000000001), (2, 1000000002), (3, 1000000003), (4, 1000000009);" &
           "INSERT INTO ZT003_ATENA_IDO (ZT003_ATENA_NO, ZT003_KAISI_RNO, ZT003_RNO, ZT003_JKDJU_NO, ZT003_IDO_YMD, ZT003_TENKK_JTITAI_CD," &
           " ZT003_TENKK_ADDR_KEN, ZT003_TENKK_ADDR_CITY, ZT003_TENKK_ADDR_BANTI, ZT003_TENKK_ADDR_KTGK, ZT003_DEL_F, ZT003_UPDAT) VALUES" &
           " (1, 1, 1, '03', '20261210', '011002', convert_to('東京都', 'UTF8'), convert_to('千代田区', 'UTF8'), convert_to('1-1', 'UTF8'), convert_to('ビル', 'UTF8'), '0', localtimestamp)," &
           " (2, 1, 1, '09', '20261211', NULL, NULL, NULL, NULL, NULL, '0', localtimestamp)," &
           " (3, 1, 1, '04', '20261212', NULL, NULL, NULL, NULL, NULL, '0', localtimestamp)," &
           " (4, 1, 1, '04', '20261213', NULL, NULL, NULL, NULL, NULL, '0', localtimestamp);" &
           "INSERT INTO ZT011_JYUKI_NEW VALUES (1000000001, 1, 1, 1, '0', localtimestamp)")
        ' The keys are padded with spaces, as INF_Get trims them before comparing.
        IO.File.WriteAllLines(Dir & "異動ﾛｸﾞ.txt", {"ZenLog   =" & Dir & "ZenErr.txt", "IdoLog   =" & Dir & "IdoErr.txt"})
        Dim f As Form1 = Start()
        f.TabControl1.SelectedIndex = 1
        Return f
    End Function

    <Fact>
    Public Sub ChangeImportUpdatesTheRegisterAndRecordsTheRun()
        Dim f As Form1 = Prepare()
        ' Two earlier change rows for 1000000001 with codes 12 and 41. The expected table below
        ' shows the code 12 row carrying the new date, while the code 41 row keeps 20200101.
        Pg("senkyo", "INSERT INTO 選挙人異動情報 VALUES (1000000001, '0', '2027-07-25', 0, 12, 0, '20200101', now(), 0, now(), 'X')," &
           " (1000000001, '0', '2027-07-25', 0, 41, 0, '20200101', now(), 0, now(), 'X')")
        Dim said As List(Of String) = Answer(Sub() f.ButtonExi2.PerformClick())
        Assert.Equal({"完了通知|4 件 更新されました。"}, said)
        ' concat_ws skips NULLs, so the three trailing spaces for 1000000002 mean its 482011 and
        ' 'x' were replaced by empty strings. 1000000003, with no change address, keeps NULLs.
        Assert.Equal({"1000000001 011002 東京都千代田区1-1 ビル", "1000000002   ", "1000000003"},
                     Pg("senkyo", "SELECT concat_ws(' ', 個人番号, 異動先自治体コード, 異動先住所１, 異動先住所２) FROM 選挙人台帳 ORDER BY 1"))
        ' The expected codes show change kind 03 written as 12, 09 as 14 and 04 as 41, each with
        ' its change date.
        Assert.Equal({"1000000001 12 20261210", "1000000001 41 20200101", "1000000002 14 20261211", "1000000003 41 20261212"},
                     Pg("senkyo", "SELECT concat_ws(' ', 個人番号, 異動事由コード, 異動日) FROM 選挙人異動情報 ORDER BY 1"))
        ' The person with no register row is written to the change error log together with the
        ' query that found nothing.
        Assert.Equal({"3        : 【選挙人台帳】書込み対象者が居ません。", "select * from 選挙人台帳 where 個人番号 = 1000000009"},
                     IO.File.ReadAllLines(Dir & "IdoErr.txt"))
        Dim today As String = Now.ToString("yyyyMMdd")
        ' The run is appended as the date and HH:mm, followed by a range from today to today, the
        ' same form that FormTests reads back as the previous work.
        Assert.Matches("^" & today & "\d\d:\d\d," & today & "-" & today & "$", IO.File.ReadAllLines(Dir & "異動ﾛｸﾞ.txt").Last)
    End Sub

    <Fact>
    Public Sub ChangeImportStopsWithoutDatesOrLog()
        Dim f As Form1 = Prepare()
        f.TextBoxEx2.Text = ""
        Assert.Equal({"異動の日付を指定して下さい。|日付の範囲指定を行って下さい。"}, Answer(Sub() f.ButtonExi2.PerformClick()))
        ' The start date is restored from the end-date box so that only the missing log path is
        ' tested next.
        f.TextBoxEx2.Text = f.TextBoxEx27.Text
        f.TextBoxEx3.Text = ""
        Assert.Equal({"ファイルを指定して下さい。|エラーログ ファイルを指定して下さい。"}, Answer(Sub() f.ButtonExi3.PerformClick()))
    End Sub

    <Fact>
    Public Sub CountWritesEachChangeDecoded()
        Dim f As Form1 = Prepare()
        ' This button only counts the changes and writes each decoded one to the change log; the
        ' register's change table stays empty.
        Assert.Equal({"完了通知|4 件 有ります。"}, Answer(Sub() f.ButtonExi3.PerformClick()))
        Assert.Equal("1000000001,03,20261210,011002,東京都,千代田区,,,1-1,ビル,0|1000000002,09,20261211,,,,,,,,0|" &
                     "1000000003,04,20261212,,,,,,,,0|1000000009,04,20261213,,,,,,,,0",
                     String.Join("|", IO.File.ReadAllLines(Dir & "IdoErr.txt").OrderBy(Function(l) l)))
        Assert.Empty(Pg("senkyo", "SELECT 個人番号 FROM 選挙人異動情報"))
    End Sub

    <Fact>
    Public Sub ConnectionTestReadsTodaysChangeOrShowsTheError()
        Dim f As Form1 = Prepare()
        Assert.Equal({"1000000001|接続成功です。"}, Answer(Sub() f.ButtonExi4.PerformClick()))
        ' Changing the role's password makes the next connection fail. Pools are cleared so an
        ' open pooled connection is not reused, and Finally restores the password so later tests
        ' can connect.
        Pg("SAMPLEDB", "ALTER ROLE ""USER_ID"" PASSWORD 'changed'")
        Try
            Npgsql.NpgsqlConnection.ClearAllPools()
            Assert.StartsWith("接続エラー|", Answer(Sub() f.ButtonExi4.PerformClick()).Single)
        Finally
            Pg("SAMPLEDB", "ALTER ROLE ""USER_ID"" PASSWORD 'PASSWORD'", "changed")
        End Try
    End Sub

    <Fact>
    Public Sub Utf8HexIsDecodedWithNothingAfterIt()
        ' Three UTF-8 bytes give あ and one byte each gives A and B, with no extra character after
        ' them.
        Assert.Equal("あAB", UTF8_Uni("E381824142"))
    End Sub

End Class
