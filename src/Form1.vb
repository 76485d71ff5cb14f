Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports iClassLibrary


Public Class Form1

    ''' <summary>
    ''' Shared scratch for the result of each iMsg, db_read, db_put, Open_ddc and ORA_* call. Every
    ''' call overwrites it, so a value must be tested before the next call.
    ''' </summary>
    Dim ret As Integer                              '//

    ''' <summary>
    ''' Default name offered by the open-file dialog. PictureBox5 and PictureBox3 set it before
    ''' calling Open_File, while PictureBox4 reuses whatever value was left from the last pick.
    ''' </summary>
    Private FileName As String

    ''' <summary>
    ''' Late-bound COM session created in ORA_Open and released in ORA_Close. It must stay alive
    ''' while obj_Db is in use.
    ''' </summary>
    Private obj_Ses As Object                       'オブジェクト変数
    ''' <summary>
    ''' Database object opened through obj_Ses. ORA_Sample and IdoGo call CreateDynaset on it, so
    ''' ORA_Open has to succeed before either one runs.
    ''' </summary>
    Private obj_Db As Object                       'オブジェクト変数

    'オープンパラメータ
    Const ORADB_DBNAME As String = "SAMPLEDB"         'DB名
    Const ORADB_CONNECT As String = "USER_ID/PASSWORD"      'ユーザ名/パスワード
    Const ORADB_NOWAIT As Short = 2             'リクエスト拒否
    Const ORADB_DEFAULT As Short = 0            'デフォルト

    'ダイナセットオプション
    Const ORADYN_READONLY As Short = 4          '更新禁止
    Const ORADYN_NOCACHE As Short = 8           'キャッシュなし

    ''' <summary>
    ''' Startup runs in a fixed order. It checks the connection file, parses it, opens the SQL
    ''' connection, reads the SENCOM settings, fills the execution-date list and then restores the
    ''' log paths and the last period. Any failure disables ButtonExi2 and returns early, which
    ''' leaves the later controls unset.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Col = System.Drawing.SystemColors.Control

        App = Application.StartupPath
        ' Guarantees a trailing backslash, so App & "name" always forms a path inside the startup
        ' folder.
        If App.EndsWith("\") = False Then App += "\"

        If System.IO.File.Exists(App & "接続.txt") = False Then
            ret = iMsg("【接続.txt】が見つかりません。", 10, "システムエラー", "DOK", Col, Me)
            ' Disabling the run button keeps ZenGo2 and IdoGo from running without a usable
            ' connection file.
            ButtonExi2.Enabled = False
            Exit Sub
        End If

        ' A result of 0 means the connection file could not be used. Only after success is MyCon
        ' assigned to the connection below.
        ret = Open_ddc()
        If ret = 0 Then
            ret = iMsg("【接続.txt】の設定に誤りが有ります。", 10, "システムエラー", "DOK", Col, Me)
            ButtonExi2.Enabled = False
            Exit Sub
        End If

        con.ConnectionString = MyCon

        Dim Wkari() As String
        '//  データベース 接続
        con.Open()
        ' TextBoxEx1 serves as both the record limit read by ZenGo2 and the progress counter, so
        ' it is cleared here to start with no limit.
        TextBoxEx4.Text = ""
        TextBoxEx1.Text = ""
        '// ******************************************************
        '//  名簿番号 情報取得(SENCOM)
        '// ******************************************************
        MySql = "select c_data from sencom where c_id = '80' and c_key = '3'"
        ' db_read takes its query from the shared MySql field. A result of 0 is treated as "no
        ' row"; otherwise the code reads idr(1) directly, relying on it already sitting on the
        ' first row.
        ret = db_read(cmd, 1)
        If ret = 0 Then
            ret = iMsg("先に【名簿番号】桁数の設定を行って下さい。", 30, "手順エラー", "DOK", Col, Me)
            ButtonExi2.Enabled = False
            Exit Sub
        End If
        ' c_data must hold at least four "+"-separated parts. They are assigned in order, so for
        ' "a+b+c+d" part 0 goes to BCD.tk and part 3 to BCD.gy; fewer parts throw here.
        Wkari = idr(1).Item("c_data").ToString.Split("+"c)
        BCD.tk = Wkari(0)              ' 投票区コードの文字数
        BCD.bo = Wkari(1)
        BCD.pj = Wkari(2)              ' 名簿イメージ頁の文字数
        BCD.gy = Wkari(3)              ' 名簿イメージ行番号の文字数

        ' The reader has to be closed before the next db_read reuses idr(1).
        idr(1).Close()
        '// ******************************************************
        '//  個人番号 情報取得(SENCOM)
        '// ******************************************************
        MySql = "select c_data from sencom where c_id = '35' and c_key = '1'"
        ret = db_read(cmd, 1)
        If ret = 0 Then
            ret = iMsg("先に【個人番号】桁数の設定を行って下さい。", 30, "手順エラー", "DOK", Col, Me)
            ButtonExi2.Enabled = False
            Exit Sub
        End If
        ' Integer.Parse throws if the stored value is empty or not a plain integer.
        BCD.個人番号 = Integer.Parse(idr(1).Item("c_data").ToString)
        idr(1).Close()
        '// ******************************************************
        '//  執行日 情報取得(選挙情報)
        '// ******************************************************
        MySql = "select distinct 執行日 from 選挙情報 group by 執行日 order by 執行日 DESC"
        ret = db_read(cmd, 1)
        If ret <> 0 Then
            ComboBox1.Items.Clear()
            ' This is a Do...Loop While because the first row is already current after db_read.
            ' Adding it before calling Read keeps that row from being skipped.
            Do
                ComboBox1.Items.Add(Day_Conv(CStr(idr(1).Item("執行日")), "W"))
            Loop While idr(1).Read
            idr(1).Close()
            ComboBox1.SelectedIndex = 0
        Else
            ret = iMsg("執行日が１つも登録されておりません。", 10, "手順エラー", "DOK", Col, Me)
            ButtonExi2.Enabled = False
            idr(1).Close()
            Exit Sub
        End If

        ' Both keys are read from the same file that ButtonExi1 rewrites in the "key   =value"
        ' layout.
        TextBoxEx5.Text = INF_Get(App & "異動ﾛｸﾞ.txt", "ZenLog")
        TextBoxEx3.Text = INF_Get(App & "異動ﾛｸﾞ.txt", "IdoLog")


        Dim strDr As String
        Dim LastWork As String
        Dim stmSr As System.IO.FileStream
        Dim STMr As System.IO.StreamReader

        strDr = ""
        LastWork = ""
        ' The file is opened without an existence check, so it must already exist when the form
        ' loads.
        stmSr = New System.IO.FileStream(App & "異動ﾛｸﾞ.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        STMr = New System.IO.StreamReader(stmSr, System.Text.Encoding.Default)
        ' The first line is read and then discarded without being tested. The loop keeps only the
        ' last non-blank line that starts with a digit, which is where Ido_Day appends its run
        ' record. The "" & prefix turns the final Nothing into an empty string.
        strDr = STMr.ReadLine
        Do While Not (strDr Is Nothing)
            strDr = STMr.ReadLine()
            If IsNumeric(iLeft("" & strDr, 1)) And ("" & strDr).Trim <> "" Then
                LastWork = strDr
            End If
        Loop
        STMr.Close()
        stmSr.Close()

        If LastWork <> "" Then
            ' The record is split into two parts at the comma. The first is an 8-character date
            ' followed by the time; the second is start(8) & "-" & end, so Substring(9) skips the
            ' start date and the dash.
            Wkari = LastWork.Split(","c)
            Label5.Text = "前回　作業日　：　" & Day_Conv(iLeft(Wkari(0), 8), "W") + "  " & Wkari(0).Substring(8)
            If Wkari.Length = 2 Then Label6.Text = "前回　取得期間：　" + Day_Conv(Wkari(1).Substring(0, 8), "G/") + " - " + Day_Conv(Wkari(1).Substring(9), "G/")
            ' The new start date is the day after the previous end date, so successive periods
            ' join without a gap. The end date defaults to today.
            TextBoxEx27.Text = Day_Conv(DateAdd(DateInterval.Day, 1, CDate(Day_Conv(Wkari(1).Substring(9), "S/"))), "G/")
            TextBoxEx2.Text = Day_Conv(Now(), "G/")
        Else
            Label5.Text = "前回　作業日　：　"
            Label6.Text = "前回　取得期間：　"
            TextBoxEx27.Text = Day_Conv(Now(), "G/")
            TextBoxEx2.Text = Day_Conv(Now(), "G/")
        End If

        ' Index 0 maps to 名簿区分 "0" in ZenGo2, and any other index maps to "9".
        cmb_kbn.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' This handles both Leave and FormClosed. Both closes share one Try, so an exception from
    ''' con.Close skips ORcon.Close, and the exception itself is ignored.
    ''' </summary>
    Private Sub Form1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave, MyBase.FormClosed
        Try
            con.Close()                 '//  データベース 使用終了
            ORcon.Close()               '//ORC
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rewrites 異動ﾛｸﾞ.txt so it holds the current ZenLog and IdoLog paths, going through a
    ''' temporary NEW file, and then closes the form.
    ''' </summary>
    Private Sub ButtonExi1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExi1.Click
        Dim Wkari() As String
        Dim strLin As String
        Dim stmSr As System.IO.FileStream, stmSw As System.IO.FileStream
        Dim STMr As System.IO.StreamReader, STMw As System.IO.StreamWriter
        Dim MaxB As Byte

        ' MaxB counts the keys replaced so far. Once both have been replaced (MaxB = 2), any later
        ' line is copied unchanged, even if it repeats a key.
        MaxB = 0
        stmSr = New System.IO.FileStream(App & "異動ﾛｸﾞ.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        STMr = New System.IO.StreamReader(stmSr, System.Text.Encoding.Default)
        stmSw = System.IO.File.OpenWrite(App & "異動ﾛｸﾞNEW.txt")
        STMw = New System.IO.StreamWriter(stmSw, System.Text.Encoding.Default)


        strLin = STMr.ReadLine
        Do While Not (strLin Is Nothing)
            ' Only a line with exactly one "=" can be replaced. A path containing "=" would split
            ' into more parts and be copied as is.
            Wkari = strLin.Split("="c)
            If Wkari.Length = 2 And MaxB < 2 Then
                If Wkari(0).Trim = "IdoLog" Then
                    STMw.WriteLine("IdoLog   =" + TextBoxEx3.Text.Trim)
                    MaxB += 1
                ElseIf Wkari(0).Trim = "ZenLog" Then
                    STMw.WriteLine("ZenLog   =" + TextBoxEx5.Text.Trim)
                    MaxB += 1
                Else
                    STMw.WriteLine(strLin)
                End If

            Else
                STMw.WriteLine(strLin)
            End If
            strLin = STMr.ReadLine
        Loop
        ' The reader must be closed before Kill can delete the file it holds open.
        stmSr.Close()
        STMw.Flush()
        STMw.Close()
        stmSw.Close()
        ' The swap runs in three steps: delete the original, copy NEW into its place, then delete
        ' NEW. The last step leaves no leftover for the next OpenWrite.
        Kill(App + "異動ﾛｸﾞ.txt")
        System.IO.File.Copy(App + "異動ﾛｸﾞNEW.txt", App + "異動ﾛｸﾞ.txt")
        Kill(App + "異動ﾛｸﾞNEW.txt")

        Me.Close()
    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        ' Selects the CSV file that ZenGo2 imports.
        Open_File(TextBoxEx4, "csv")
    End Sub

    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        FileName = "ZenErr.txt"
        Open_File(TextBoxEx5, "txt")
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        FileName = "IdoErr.txt"
        Open_File(TextBoxEx3, "txt")
    End Sub

    ''' <summary>
    ''' Shows the open dialog and copies the chosen path into txt. Kaku sets the second filter, and
    ''' FilterIndex 2 (1-based) preselects it. CheckFileExists is off so a new log name can be
    ''' typed. Cancelling shows a message and leaves txt unchanged.
    ''' </summary>
    Private Sub Open_File(ByVal txt As System.Windows.Forms.TextBox, ByVal Kaku As String)

        With OpenFileDialog1
            .CheckFileExists = False    '//  ファイルの存在をチェックしない
            .RestoreDirectory = True    '//  ディレクトリを復元する
            .ReadOnlyChecked = True     '//  読み取り専用チェック表示
            .ShowReadOnly = True        '//  読み取り専用ボタン表示
            .FileName = FileName
            .Filter = "すべてのファイル(*.*)|*.*|" +
                      "ﾃｷｽﾄ形式(*." + Kaku + ")|*." + Kaku
            .FilterIndex = 2
            If .ShowDialog() = DialogResult.OK Then   '//  ダイアログ表示
                txt.Text = .FileName
            Else
                ret = iMsg("開くファイルを選択して下さい。", 30, "エラー", "DOK", Col, Me)    '//
                Exit Sub
            End If
        End With

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' Hands the connection file path to GO_exe2.
        GO_exe2(App & "接続.txt")
    End Sub

    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        'ログ読込
        If Dir(TextBoxEx5.Text) <> "" Then
            GO_exe2(TextBoxEx5.Text)
        Else
            ret = iMsg("指定のファイルが見つかりませんでした。", 30, TextBoxEx5.Text, "DOK", Col, Me)
        End If
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        'エラーログ
        If Dir(TextBoxEx3.Text) <> "" Then
            GO_exe2(TextBoxEx3.Text)
        Else
            ret = iMsg("指定のファイルが見つかりませんでした。", 30, TextBoxEx3.Text, "DOK", Col, Me)
        End If
    End Sub


    Private Sub DTPicker27_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker27.ValueChanged
        ' The date boxes are kept in Day_Conv "G/" form, because IdoGo and Ido_Day convert them
        ' again from that text.
        TextBoxEx27.Text = Day_Conv(DTPicker27.Text, "G/")
    End Sub

    Private Sub DTPicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker2.ValueChanged
        TextBoxEx2.Text = Day_Conv(DTPicker2.Text, "G/")
    End Sub

    Private Sub TextBoxEx27_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEx27.Leave
        ' Reformats typed text when focus leaves, so a hand-entered date gets the same form as a
        ' picked one.
        TextBoxEx27.Text = Day_Conv(TextBoxEx27.Text, "G/")
    End Sub

    Private Sub TextBoxEx2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEx2.Leave
        TextBoxEx2.Text = Day_Conv(TextBoxEx2.Text, "G/")
    End Sub

    ''' <summary>
    ''' Dispatches on the selected tab: tab 0 runs the CSV import and tab 1 runs the update. Any
    ''' other tab does nothing.
    ''' </summary>
    Private Sub ButtonExi2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExi2.Click
        If ComboBox1.SelectedIndex = -1 Then
            ret = iMsg("【執行日】が選択されておりません。", 30, "処理中断", "DOK", Col, Me)
            Exit Sub
        End If

        If TabControl1.SelectedIndex = 0 Then
            ZenGo2()
        ElseIf TabControl1.SelectedIndex = 1 Then
            IdoGo(True)
        End If

    End Sub

    Private Sub ButtonExi3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExi3.Click
        ' With False, IdoGo only exports the selected records to the log file. It writes to
        ' neither SQL table and leaves the run record alone.
        IdoGo(False)
    End Sub

    ''' <summary>
    ''' Imports a UTF-16 CSV into 選挙人台帳. Column mapping comes from the "f" lines of 接続.txt and
    ''' change-record columns from the "i" lines. Each bad line is written to the error log with its
    ''' 0-based line number, and a 選挙人異動情報 row is added when the change-reason field is filled.
    ''' </summary>
    Private Sub ZenGo2()
        If TextBoxEx4.Text.Trim = "" Or Dir(TextBoxEx4.Text) = "" Then
            ret = iMsg("読込みファイルが見つかりません。", 10, "ファイルを指定して下さい。", "DOK", Col, Me)
            Exit Sub
        End If

        If TextBoxEx5.Text.Trim = "" Then
            ret = iMsg("エラーログ ファイルを指定して下さい。", 10, "ファイルを指定して下さい。", "DOK", Col, Me)
            Exit Sub
        End If

        ' Style 24 asks a yes/no question, and the import continues unless the answer is No.
        ret = iMsg("読込みを開始します。" + vbCrLf + "宜しいですか？", 24, "開始？", "DOK", Col, Me)
        If ret = vbNo Then Exit Sub

        Dim strLin As String
        Dim Wkari() As String
        Dim ZTcd As String, Area1 As String
        Dim nRno As Integer, sLin As Integer, nCnt As Integer, Ksw As Integer
        Dim dfs As System.IO.FileStream, STMw As System.IO.StreamWriter
        ' sMTask rows 1 to 80 hold one mapping each, because Task starts at 1. Column 0 is the
        ' table column, column 1 the 1-based CSV field number and column 2 the type code. An 81st
        ' "f" line would overflow the array.
        Dim sMTask(80, 2) As String, Task As Integer = 1, stm As System.IO.FileStream
        Dim STMr As System.IO.StreamReader
        Dim ZT013_SIKAKU_DATA2 As Long
        Dim s選挙人区分 As String

        '// ******************************************************
        '//  接続.txt の取込項目定義を取得
        '// ******************************************************
        stm = New System.IO.FileStream(App & "接続.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        STMr = New System.IO.StreamReader(stm, System.Text.Encoding.Default)
        strLin = STMr.ReadLine
        Do While Not (strLin Is Nothing)
            ' Example: "f氏名=5=Z" gives sMTask(Task,0) = "氏名", (Task,1) = "5" and (Task,2) = "Z". A
            ' line with fewer than three "="-separated parts throws here.
            If iLeft(strLin, 1) = "f" Then
                Wkari = strLin.Split("="c)
                sMTask(Task, 0) = Mid(Wkari(0).Trim, 2)
                sMTask(Task, 1) = Wkari(1).Trim
                sMTask(Task, 2) = Wkari(2).Trim
                Task += 1
            End If
            ' Each "i" line stores a 1-based CSV field number. CInt("0" + value) turns an empty
            ' value into 0 and "70" into 70. An unknown key aborts the import before any file is
            ' opened.
            If iLeft(strLin, 1) = "i" Then
                Wkari = strLin.Split("="c)
                Select Case Wkari(0).Trim
                    Case "i異動事由コード"
                        UF.d_異動事由 = CInt("0" + Wkari(1).Trim)
                    Case "i転出確定自治体"
                        UF.d_転確自 = CInt("0" + Wkari(1).Trim)
                    Case "i転出確定日"
                        UF.d_転確日 = CInt("0" + Wkari(1).Trim)
                    Case "i転出予定自治体"
                        UF.d_転予自 = CInt("0" + Wkari(1).Trim)
                    Case "i転出予定郵便"
                        UF.d_転予郵便 = CInt("0" + Wkari(1).Trim)
                    Case "i転出予定日"
                        UF.d_転予日 = CInt("0" + Wkari(1).Trim)
                    Case "i転出予定場所1"
                        UF.d_転予場1 = CInt("0" + Wkari(1).Trim)
                    Case "i転出予定場所2"
                        UF.d_転予場2 = CInt("0" + Wkari(1).Trim)
                    Case Else
                        ret = iMsg("データベース取得の【i】項目に、予定されてない文字が有ります。" + vbCrLf + Wkari(0), 10, "設定エラー", "DOK", Col, Me)
                        STMr.Close()
                        stm.Close()
                        Exit Sub
                End Select
            End If
            strLin = STMr.ReadLine
        Loop

        STMr.Close()
        stm.Close()

        sLin = 0
        nCnt = 0
        '//  読込件数をセットします。
        nRno = Integer.Parse("0" + TextBoxEx1.Text, Globalization.NumberStyles.AllowThousands)
        ' The old log is deleted first because File.OpenWrite does not truncate an existing file.
        If System.IO.File.Exists(TextBoxEx5.Text) Then Kill(TextBoxEx5.Text)
        dfs = System.IO.File.OpenWrite(TextBoxEx5.Text)
        STMw = New System.IO.StreamWriter(dfs, System.Text.Encoding.Unicode)

        stm = New System.IO.FileStream(TextBoxEx4.Text, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        STMr = New System.IO.StreamReader(stm, System.Text.Encoding.Unicode)
        strLin = STMr.ReadLine
        Do While Not (strLin Is Nothing)
            Wkari = strLin.Split(","c)
            ' Only lines of 74 or 75 fields are imported. Any other count is logged as カンマ不足,
            ' whether fields are missing or extra.
            If Wkari.Length <> 74 And Wkari.Length <> 75 Then
                STMw.WriteLine("   " & Format(sLin, "###,##0") & ": カンマ不足")
                STMw.WriteLine(strLin)
                STMw.Flush()
                nCnt += 1
            Else
                ' The column list takes the non-empty sMTask names in slot order 1 to 80, and the
                ' trailing ", " is cut off with Len - 2. The value loop walks the same order, so
                ' each value lines up with its column.
                MySql = "INSERT INTO 選挙人台帳("
                For Ksw = 1 To 80
                    If sMTask(Ksw, 0) <> "" Then
                        MySql = MySql + sMTask(Ksw, 0) + ", "
                    End If
                Next
                MySql = iLeft(MySql, Len(MySql) - 2)
                MySql = MySql + ") VALUES("
                Try
                    For Ksw = 1 To 80   '//   項目数_最大SET
                        If sMTask(Ksw, 0) <> "" Then
                            Select Case sMTask(Ksw, 0)
                                Case "執行日"
                                    MySql = MySql + "'" + Day_Conv(ComboBox1.SelectedItem, "S/") + "',"
                                Case "名簿区分"
                                    ' s選挙人区分 is a String, so the integer assignment stores "0" or
                                    ' "9". The same value is reused in the change record below.
                                    If cmb_kbn.SelectedIndex = 0 Then s選挙人区分 = 0 Else s選挙人区分 = 9
                                    MySql = MySql + "'" + s選挙人区分 + "',"
                                Case "バーコード"
                                    ' Area1 is built further down from 投票区コード, 頁番号, 行番号 and 性別,
                                    ' but only those columns that come before バーコード in slot order.
                                    ' Area1 is not reset per row; 投票区コード restarts it. The result
                                    ' is padded with "00000" and cut to 11 characters.
                                    MySql = MySql + "'" + Replace(iLeft(Area1 + "00000", 11), "'", "''") + "',"
                                Case "国籍区分"
                                    MySql = MySql + "'0',"
                                Case "選挙人属性"
                                    MySql = MySql + "'1',"
                                Case "特定外字フラグ"
                                    MySql = MySql + "'0',"
                                Case "UpdateTime"
                                    MySql = MySql + "'" + Day_Conv(Now(), "S/") + "',"
                                Case "UpdateUser"
                                    ' This value closes the VALUES list with ")", so UpdateUser
                                    ' has to be the last mapped column.
                                    MySql = MySql + "'SYSLINK')"
                                Case "投票区コード"
                                    ' The code is zero-padded with iString and trimmed with iRight
                                    ' to the width given by BCD.tk, the same way Area1 is built
                                    ' below.
                                    ZTcd = iRight(iString(BCD.tk, "0") & Wkari(CInt(sMTask(Ksw, 1)) - 1), BCD.tk)
                                    MySql = MySql + "'" + Replace(ZTcd, "'", "''") + "',"
                                Case Else
                                    ' Type N inserts a number, and "0" + "" becomes 0. H inserts
                                    ' quoted text with quotes doubled. D inserts a Day_Conv "S"
                                    ' date. Z inserts an N'' Unicode literal. Any other code adds
                                    ' no value, so the column and value counts would no longer
                                    ' match.
                                    Select Case sMTask(Ksw, 2)
                                        Case "N"
                                            ZTcd = "0" + Wkari(CInt(sMTask(Ksw, 1)) - 1)
                                            MySql = MySql + CLng(ZTcd).ToString + ","
                                        Case "H"
                                            MySql = MySql + "'" + Replace(Wkari(CInt(sMTask(Ksw, 1)) - 1), "'", "''") + "',"
                                        Case "D"
                                            MySql = MySql + "'" + Replace(Day_Conv(Wkari(CInt(sMTask(Ksw, 1)) - 1), "S"), "'", "''") + "',"
                                        Case "Z"
                                            MySql = MySql + " N'" + Replace(Wkari(sMTask(Ksw, 1) - 1), "'", "''") + "',"
                                    End Select
                            End Select

                            ' These values are kept for the change record and the barcode. 個人番号
                            ' must parse as a Long, or the Catch skips the whole row.
                            If sMTask(Ksw, 0) = "個人番号" Then
                                ZT013_SIKAKU_DATA2 = CLng(Wkari(CInt(sMTask(Ksw, 1)) - 1))
                            ElseIf sMTask(Ksw, 0) = "投票区コード" Then
                                Area1 = iRight(iString(BCD.tk, "0") & Wkari(CInt(sMTask(Ksw, 1)) - 1), BCD.tk)
                            ElseIf sMTask(Ksw, 0) = "頁番号" Then
                                Area1 = Area1 + iRight(iString(BCD.pj, "0") & Wkari(CInt(sMTask(Ksw, 1)) - 1), BCD.pj)
                            ElseIf sMTask(Ksw, 0) = "行番号" Then
                                Area1 = Area1 + iRight(iString(BCD.gy, "0") & Wkari(CInt(sMTask(Ksw, 1)) - 1), BCD.gy)
                            ElseIf sMTask(Ksw, 0) = "性別" Then
                                Area1 = Area1 + Wkari(CInt(sMTask(Ksw, 1)) - 1)
                            End If
                        End If
                    Next Ksw
                Catch ex As Exception
                    STMw.WriteLine("   " & Format(sLin, "###,##0") & ": 選挙人台帳 INSERTエラー") '//
                    STMw.WriteLine(strLin)
                    STMw.Flush()
                    nCnt += 1
                    GoTo ZNEXT
                End Try
                Try
                    ret = db_put(cmd, 1)
                    ' A result of 0 from db_put is logged as a duplicate. The row counts as an
                    ' error, but the change record below is still attempted.
                    If ret = 0 Then
                        STMw.WriteLine("   " & Format(sLin, "###,##0") & ": 選挙人台帳 重複エラー")  '//
                        STMw.WriteLine(MySql)  '//
                        STMw.WriteLine(strLin)
                        STMw.Flush()
                        nCnt += 1
                    End If
                Catch ex As Exception
                    STMw.WriteLine("   " & Format(sLin, "###,##0") & ": 選挙人台帳 INSERTエラー") '//
                    STMw.WriteLine(MySql)  '//
                    STMw.WriteLine(strLin)
                    STMw.Flush()
                    nCnt += 1
                End Try

                '// ******************************************************
                If Wkari(UF.d_異動事由 - 1) <> "" Then
                    MySql = "insert into 選挙人異動情報 values("
                    ' ZT013_SIKAKU_DATA2 and s選挙人区分 come from this row's INSERT build. If a column
                    ' was not mapped, the previous row's value remains.
                    MySql = MySql + CStr(ZT013_SIKAKU_DATA2) + ","   '//  選挙人台帳_個人管理コード
                    MySql = MySql + "'" + s選挙人区分 + "',"          '//  選挙人台帳_名簿区分
                    MySql = MySql + "'" + Day_Conv(ComboBox1.SelectedItem, "S/") + "',"      '//  選挙人台帳_執行日
                    MySql = MySql + "0,"                             '//  選挙人異動_一連番号
                    ' Reason mapping works as follows: "1" gives 13; "2" gives 11 when the
                    ' destination code starts with "48" and 12 otherwise; any other value gives
                    ' 12.
                    If Wkari(UF.d_異動事由 - 1) = "1" Then
                        MySql = MySql + "13,"                   '//  選挙人異動_異動事由
                    ElseIf Wkari(UF.d_異動事由 - 1) = "2" Then
                        ' IIf evaluates both branches, so both the confirmed and planned
                        ' municipality field numbers must be valid for the row. The confirmed
                        ' value wins when it is non-empty.
                        ZTcd = IIf(Wkari(UF.d_転確自 - 1) <> "", Wkari(UF.d_転確自 - 1), Wkari(UF.d_転予自 - 1))          '//  選挙人異動_異動先自治体コード
                        If iLeft(ZTcd, 2) = "48" Then
                            MySql = MySql + "11,"                   '//  選挙人異動_異動事由
                        Else
                            MySql = MySql + "12,"                   '//  選挙人異動_異動事由
                        End If
                    Else
                        MySql = MySql + "12,"                   '//  選挙人異動_異動事由
                    End If
                    MySql = MySql + "0,"
                    '// 日付/時刻　変換  IIf(条件,真,偽)     条件が真の場合は“真”の値を、偽の場合は“偽”の値を返す
                    MySql = MySql + "'" + Replace(Day_Conv(IIf(Wkari(UF.d_転確日 - 1) <> "", Wkari(UF.d_転確日 - 1), Wkari(UF.d_転予日 - 1)), "S"), "'", "''") + "',"  '// 選挙人異動_異動日
                    MySql = MySql + "'" + Day_Conv(Now, "S/") + "',"  '// 選挙人異動_異動処理日
                    MySql = MySql + "0,"                   '//  選挙人異動_特定外字フラグ
                    MySql = MySql + "'" + Day_Conv(Now, "S/") + "',"  '// 選挙人異動_UpdateTime
                    MySql = MySql + "'SYSLINK')"                       '// 選挙人異動_UpdateUser
                    Try
                        ret = db_put(cmd, 1)
                    Catch ex As Exception
                        STMw.WriteLine("   " & Format(sLin, "###,##0") & ": 選挙人台帳 INSERTエラー") '//
                        STMw.WriteLine(MySql)  '//
                        STMw.WriteLine(strLin) '//
                        STMw.Flush()
                        nCnt += 1
                    End Try
                End If

            End If
ZNEXT:
            ' sLin counts every line read, including failed ones, so the log numbers and the limit
            ' check share one 0-based counter.
            sLin += 1
            TextBoxEx1.Text = Format(sLin, "###,##0")
            TextBoxEx1.Refresh()
            If nRno <> 0 Then
                ' With a limit of 500, the loop exits right after the 500th line and never reads
                ' the 501st.
                If nRno = sLin Then Exit Do
            End If
            strLin = STMr.ReadLine
            ' Yields to the message loop every 1000 lines so the window keeps repainting during
            ' long imports.
            If sLin Mod 1000 = 0 Then System.Windows.Forms.Application.DoEvents()
        Loop
        STMr.Close()
        stm.Close()
        STMw.Flush()
        STMw.Close()
        dfs.Close()

        If nCnt <> 0 Then
            ' nCnt counts logged problems. A single row can add more than one when both of its
            ' inserts fail.
            ret = iMsg("読込みが終了しましたが、" + Format(nCnt, "###,##0") + "件 エラーが有ります。" + vbCrLf + CStr(Now()), 30, "完了通知", "DOK", Col, Me)
        Else
            ret = iMsg("読込みが完了しました。" + vbCrLf + CStr(Now()), 40, "完了通知", "DOK", Col, Me)
        End If

    End Sub
    '//  オープン
    Public Function ORA_Open() As Integer

        ' 0 means failure and is changed to 1 only after both COM calls succeed.
        ORA_Open = 0                                'オープン結果　失敗

        Try
            obj_Db = Nothing                        'DBクラス
            obj_Ses = Nothing                       'セションクラス
        Catch ex As Exception
        End Try

        Try
            'セションオブジェクト生成
            obj_Ses = CreateObject("OracleInProcServer.XOraSession")

            'データベースオブジェクト取得
            obj_Db = obj_Ses.OpenDatabase(ORADB_DBNAME, _
                                          ORADB_CONNECT, ORADB_DEFAULT)

            ORA_Open = 1                            'オープン結果　成功

        Catch ex As Exception
            ' Err.Description carries the text of the COM or .NET error that stopped the open.
            ret = iMsg(Err.Description, 10, "接続エラー", "DOK", Col, Me)
        End Try

    End Function
    '//  クロース
    Public Function ORA_Close() As Integer

        ' Releases both references. The function never assigns its result, so it always returns 0,
        ' and callers ignore it.
        obj_Db = Nothing                        'DBクラス
        obj_Ses = Nothing                       'セションクラス

    End Function

    Private Sub ButtonExi4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExi4.Click
        '//
        ret = ORA_Open()
        If ret = 0 Then Exit Sub
        ret = ORA_Sample()
        ret = ORA_Close()
    End Sub

    '//  参照
    Public Function ORA_Sample() As Integer

        ' Selects the 個人管理 numbers of records updated today, using a SYSDATE range from 00:00:00
        ' to 23:59:59. The ZT011 and ZT003 rows are joined on three keys.
        MySql = "SELECT ZT011.ZT011_ZTKJN_NO, "
        MySql += "ZT003.ZT003_NAME_KJ, ZT003.ZT003_UMARE_YMD,"
        MySql += "ZT003.ZT003_SEX_NO"
        MySql += " FROM (SELECT ZT011_ZTKJN_NO, ZT011_ATENA_NO,"
        MySql += "ZT011_KAISI_RNO, ZT011_ATEIDO_RNO "
        MySql += "FROM ZT011_JYUKI_NEW WHERE (ZT011_DEL_F =  '0') "
        MySql += "AND (ZT011_UPDAT BETWEEN TO_DATE(TO_CHAR(SYSDATE, 'YYYY/MM/DD') || ' 00:00:00','YYYY/MM/DD HH24:MI:SS') "
        MySql += "AND TO_DATE(TO_CHAR(SYSDATE, 'YYYY/MM/DD') || ' 23:59:59','YYYY/MM/DD HH24:MI:SS'))) ZT011,"
        MySql += "ZT003_ATENA_IDO ZT003"
        MySql += " WHERE (ZT011.ZT011_ATENA_NO = ZT003.ZT003_ATENA_NO) AND (ZT011.ZT011_KAISI_RNO  =  ZT003.ZT003_KAISI_RNO)"
        MySql += " AND (ZT011.ZT011_ATEIDO_RNO =  ZT003.ZT003_RNO)"

        Dim ORreco As Object                        'データセット
        Dim data As String

        ' Option 4 opens a read-only dynaset.
        ORreco = obj_Db.CreateDynaset(MySql, ORADYN_READONLY)

        'レコードセットレコード有り
        Do While Not ORreco.EOF

            '個人管理コード
            data = ORreco.Fields("ZT011_ZTKJN_NO").ToString
            ' Only the first row is examined. Both branches leave the loop, so a non-empty key
            ' reports success, an empty one reports failure, and no rows shows nothing.
            If data <> "" Then
                ret = iMsg("接続成功です。", 40, data, "DOK", Col, Me)
                Exit Do
            End If

            ret = iMsg("接続が駄目っぽいです。", 10, "", "DOK", Col, Me)
            Exit Do

        Loop

    End Function

    ''' <summary>
    ''' With sw True, each selected change updates 選挙人台帳, adds or updates 選挙人異動情報 and records the
    ''' period in the run log. With sw False, the same rows are only written as CSV to the IdoLog
    ''' file.
    ''' </summary>
    Private Sub IdoGo(ByVal sw As Boolean)
        Dim iCount As Integer, s異動日 As String, mRS As Object, Wrk As String = ""
        Dim s異動先住所１ As String, s異動先住所２ As String
        Dim sMeibo() As String, ix As Integer
        Dim dfs As System.IO.FileStream, STMw As System.IO.StreamWriter, t_code As String


        If TextBoxEx27.Text.Trim = "" Or TextBoxEx2.Text.Trim = "" Then
            ret = iMsg("日付の範囲指定を行って下さい。", 10, "異動の日付を指定して下さい。", "DOK", Col, Me)
            Exit Sub
        End If

        If TextBoxEx3.Text.Trim = "" Then
            ret = iMsg("エラーログ ファイルを指定して下さい。", 10, "ファイルを指定して下さい。", "DOK", Col, Me)
            Exit Sub
        End If

        '//  Oracle 接続
        ret = ORA_Open()
        If ret = 0 Then Exit Sub

        iCount = 0     '// 件数カウント

        '/// 異動情報（住所・自治体コード）をセレクト ！！！

        '// 今回の取得期間（異動日） TextBoxEx27.Text TextBoxEx2.Text

        MySql = "SELECT B.ZT001_ZTKJN_NO, A.ZT003_JKDJU_NO, A.ZT003_IDO_YMD, A.ZT003_TENKK_JTITAI_CD, "
        ' RAWTOHEX returns the raw address columns as hex text, which UTF8_Uni turns back into
        ' strings below.
        MySql += " RAWTOHEX(A.ZT003_TENKK_ADDR_KEN) AS GAD1, RAWTOHEX(A.ZT003_TENKK_ADDR_CITY) AS GAD2, RAWTOHEX(A.ZT003_TENKK_ADDR_MATI) AS GAD3,"
        MySql += " RAWTOHEX(A.ZT003_TENKK_ADDR_MEISYO) AS GAD4, RAWTOHEX(A.ZT003_TENKK_ADDR_BANTI) AS GAD5, RAWTOHEX(A.ZT003_TENKK_ADDR_KTGK) AS GAD6,"
        MySql += " A.ZT003_DEL_F "
        MySql += " FROM ZT003_ATENA_IDO A LEFT JOIN ZT001_ATENA B ON A.ZT003_ATENA_NO = B.ZT001_NO"
        ' Every code in this list maps to a reason in the If chain below, so Wrk is set for each
        ' row.
        MySql += " WHERE A.ZT003_JKDJU_NO IN ('03','04','05','06','07','08','09','10','12','22')"
        MySql += " AND ZT003_UPDAT >= '" + Day_Conv(TextBoxEx27.Text, "S/") + "'"
        ' The range runs from the start date inclusive to the day after the later of the two
        ' dates, exclusive. If the end date is earlier than the start date, only the start day is
        ' covered.
        If CDate(TextBoxEx27.Text) > CDate(TextBoxEx2.Text) Then
            s異動日 = DateAdd(DateInterval.Day, 1, CDate(Day_Conv(TextBoxEx27.Text, "S/")))
            MySql += " AND ZT003_UPDAT < '" + Day_Conv(s異動日, "S/") + "'"
        Else
            s異動日 = DateAdd(DateInterval.Day, 1, CDate(Day_Conv(TextBoxEx2.Text, "S/")))
            MySql += " AND ZT003_UPDAT < '" + Day_Conv(s異動日, "S/") + "'"
        End If

        Try
            mRS = obj_Db.CreateDynaset(MySql, ORADYN_READONLY)
        Catch ex As Exception
            ' On failure the SQL text itself is shown as the message, for diagnosis.
            ret = iMsg(MySql, 10, "ＳＱＬエラー", "DOK", Col, Me)
            Exit Sub
        End Try

        ' The old file is deleted before OpenWrite so no stale tail from a longer earlier file
        ' remains.
        If System.IO.File.Exists(TextBoxEx3.Text.Trim) Then Kill(TextBoxEx3.Text.Trim)
        dfs = System.IO.File.OpenWrite(TextBoxEx3.Text.Trim)
        STMw = New System.IO.StreamWriter(dfs, System.Text.Encoding.Default)

        ' Export mode skips all SQL Server work and the run record.
        If sw = False Then GoTo kariroc

        Do While Not mRS.EOF
            Try
                s異動日 = "" : idr(1).Close()

                MySql = "select * from 選挙人台帳"
                ' CLng throws on a null key; the Catch below logs it and moves on to the next
                ' record.
                MySql = MySql & " where 個人番号 = " & CLng(mRS.Fields("ZT001_ZTKJN_NO").value)     '異動_個人管理コード
                ret = db_read(cmd, 1)
                ' With no ledger row, the record is logged and skipped, and no change record is
                ' written for it.
                If ret = 0 Then
                    STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": 【選挙人台帳】書込み対象者が居ません。")
                    STMw.WriteLine(MySql)
                    idr(1).Close()
                    GoTo ZIDO
                End If

                ' ret is used as the row count, so sMeibo gets one 名簿区分 per ledger row of this
                ' person. A ret of 2 gives slots 0 and 1.
                ReDim sMeibo(ret - 1)
                ix = 0
                Do
                    sMeibo(ix) = idr(1).Item("名簿区分")    '管理コード別に取得
                    ix += 1
                Loop While idr(1).Read
                idr(1).Close()

                ' Pads to two digits, so "3" becomes "003" and then "03".
                t_code = iRight("00" & mRS.Fields("ZT003_JKDJU_NO").value, 2)   '//    資格コード
                ' Address changes update the destination fields. GAD1 to GAD5 are joined and
                ' decoded together into address 1, GAD6 becomes address 2, and each is trimmed at
                ' the end and cut to 30 characters.
                If t_code = "03" OrElse t_code = "10" Then
                    s異動先住所１ = "" : s異動先住所２ = ""

                    s異動日 = "" & mRS.Fields("GAD1").value
                    s異動日 &= "" & mRS.Fields("GAD2").value
                    s異動日 &= "" & mRS.Fields("GAD3").value
                    s異動日 &= "" & mRS.Fields("GAD4").value
                    s異動日 &= "" & mRS.Fields("GAD5").value
                    s異動日 = UTF8_Uni(s異動日)
                    s異動日 = s異動日.TrimEnd(" "c)
                    s異動先住所１ = iLeft(s異動日, 30)

                    s異動日 = "" & mRS.Fields("GAD6").value
                    s異動日 = UTF8_Uni(s異動日)
                    s異動日 = s異動日.TrimEnd(" "c)
                    s異動先住所２ = iLeft(s異動日, 30)

                    idr(1).Close()

                    ' The WHERE clause names only the person, so every ledger row of that person
                    ' is updated.
                    MySql = "UPDATE 選挙人台帳 SET"
                    MySql = MySql & " 異動先自治体コード = '" & Replace("" & mRS.Fields("ZT003_TENKK_JTITAI_CD").value, "'", "''") & "',"
                    MySql = MySql + " 異動先住所１ = N'" + Replace(s異動先住所１, "'", "''") + "',"
                    MySql = MySql + " 異動先住所２ = N'" + Replace(s異動先住所２, "'", "''") + "',"
                    MySql = MySql + " 修正日 = '" + Day_Conv(Now, "S/") + "'"     '異動_UpdateTime
                    MySql = MySql & " WHERE 個人番号 = " & CLng(mRS.Fields("ZT001_ZTKJN_NO").value)
                    ret = db_put(cmd, 1)
                    If ret = 0 Then
                        STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": 【選挙人台帳】書込み対象者が居ません。")
                        STMw.WriteLine(MySql)
                    End If

                    ' Appending "00" gives every code at least two characters, so an empty code
                    ' becomes "00" and yields 12. Codes starting "11" give 13 and codes starting
                    ' "48" give 11.
                    If iLeft(mRS.Fields("ZT003_TENKK_JTITAI_CD").value & "00", 2) = "11" Then
                        Wrk = "13"
                    ElseIf iLeft(mRS.Fields("ZT003_TENKK_JTITAI_CD").value & "00", 2) = "48" Then
                        Wrk = "11"
                    Else
                        Wrk = "12"
                    End If
                ElseIf t_code = "09" Then

                    '//    「住所廃止」は住所の全クリア
                    idr(1).Close()

                    ' Code 09 clears all three destination fields and uses reason 14.
                    MySql = "UPDATE 選挙人台帳 SET"
                    MySql = MySql + " 異動先自治体コード = '',"
                    MySql = MySql + " 異動先住所１ = '',"
                    MySql = MySql + " 異動先住所２ = '',"
                    MySql = MySql + " 修正日 = '" + Day_Conv(Now, "S/") + "'"     '異動_UpdateTime
                    MySql = MySql & " WHERE 個人番号 = " & CLng(mRS.Fields("ZT001_ZTKJN_NO").value)
                    ret = db_put(cmd, 1)
                    If ret = 0 Then
                        STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": 【選挙人台帳】書込み対象者が居ません。")
                        STMw.WriteLine(MySql)
                    End If
                    Wrk = "14"   '住所廃止

                ElseIf t_code = "04" OrElse t_code = "05" Then
                    Wrk = "41"
                ElseIf t_code = "22" Then
                    Wrk = "42"
                ElseIf t_code = "06" Then
                    Wrk = "43"
                ElseIf t_code = "07" Then
                    Wrk = "51"
                ElseIf t_code = "08" OrElse t_code = "12" Then
                    Wrk = "52"
                End If

                '// ***************************************************************************************************************
                idr(1).Close()
                ' Looks for an existing change record with the same person and reason. If one is
                ' found, its dates are refreshed instead of adding a duplicate.
                MySql = "SELECT * FROM 選挙人異動情報"
                MySql = MySql & " WHERE 個人番号 = " & CLng(mRS.Fields("ZT001_ZTKJN_NO").value)
                MySql = MySql + " AND 異動事由コード = " + Wrk
                ret = db_read(cmd, 1)
                idr(1).Close()
                If ret > 0 Then   '// 同一理由があった
                    MySql = "UPDATE 選挙人異動情報 SET"
                    MySql = MySql + " 異動事由コード = " + Wrk + ","
                    MySql = MySql + " 異動日 = " + Day_Conv(CStr(mRS.Fields("ZT003_IDO_YMD").value), "S") + ","             '//  異動日　で更新
                    MySql = MySql + " 異動処理日 = GETDATE()"
                    MySql = MySql & " WHERE 個人番号 = " & CLng(mRS.Fields("ZT001_ZTKJN_NO").value)
                    MySql = MySql + " AND 異動事由コード = " + Wrk
                    ret = db_put(cmd, 1)
                    idr(1).Close()
                    If ret = 0 Then
                        STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": 【選挙人異動情報】書込み対象者が居ません。")
                        STMw.WriteLine(MySql)
                    End If
                Else
                    If ret = 0 Then   'Data無し

                        ' One change record is inserted per 名簿区分 found for the person, all tagged
                        ' with the execution date chosen in ComboBox1.
                        For ix = 0 To sMeibo.Length - 1
                            '// ********************************************************************************************************
                            '通知
                            idr(1).Close()
                            MySql = "insert into 選挙人異動情報 values("
                            MySql = MySql & CLng(mRS.Fields("ZT001_ZTKJN_NO").value) & ","   '選挙人異動_個人管理コード
                            MySql = MySql + "'" + sMeibo(ix) + "',"                                                      '選挙人異動_名簿区分
                            MySql = MySql + "'" + Day_Conv(ComboBox1.SelectedItem, "S/") + "',"                         '選挙人異動_執行日
                            MySql = MySql + "0,"                                                                '選挙人異動_一連番号
                            MySql = MySql + Wrk + ","                                                                   '選挙人異動_異動事由
                            MySql = MySql + "0,"
                            MySql = MySql + Day_Conv(CStr(mRS.Fields("ZT003_IDO_YMD").value), "S") + ","                  '//  異動日
                            MySql = MySql + "GETDATE(),"                                                                '//  異動処理日
                            MySql = MySql + "0,"                   '//  選挙人異動_特定外字フラグ
                            MySql = MySql + "GETDATE(),"  '// 選挙人異動_UpdateTime
                            MySql = MySql + "'SYSLINK')"                       '// 選挙人異動_UpdateUser
                            ret = db_put(cmd, 1)
                            If ret = 0 Then  'データなし
                                STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": 【選挙人異動情報】書込み対象者が居ません。")
                                STMw.WriteLine(MySql)
                            End If
                        Next
                    End If
                End If

            Catch ex As Exception
                ' Any exception for this record writes its message and the last SQL to the log,
                ' and processing continues with the next record.
                STMw.WriteLine(iLeft(iCount.ToString + Space(9), 9) + ": " + ex.Message)
                STMw.WriteLine(MySql)

            End Try

ZIDO:
            ' The count includes records that were skipped or failed, so the final message reports
            ' records processed.
            iCount += 1
            TextBoxEx1.Text = Format(iCount, "###,##0")
            TextBoxEx1.Refresh()

            ' The dynaset is advanced before the loop test, so reaching EOF ends the loop.
            mRS.DbMoveNext()
            idr(1).Close()
        Loop

        STMw.Close()
        dfs.Close()

        ' The run record is appended only in update mode, so the next load starts the day after
        ' this period's end.
        Ido_Day()
        ret = ORA_Close()
        ret = iMsg(Format(iCount, "###,##0") + " 件 更新されました。", 40, "完了通知", "DOK", Col, Me)

        Exit Sub

kariroc:
        Do While Not mRS.EOF
            ' One CSV line per record: key, code, change date, municipality, six decoded address
            ' parts and the delete flag. s異動日 is only used here as a scratch string.
            s異動日 = mRS.Fields("ZT001_ZTKJN_NO").value & "," & _
                      mRS.Fields("ZT003_JKDJU_NO").value & "," & _
                      mRS.Fields("ZT003_IDO_YMD").value & "," & _
                      mRS.Fields("ZT003_TENKK_JTITAI_CD").value & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD1").value) & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD2").value) & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD3").value) & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD4").value) & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD5").value) & "," & _
                      UTF8_Uni("" & mRS.Fields("GAD6").value) & "," & _
                      mRS.Fields("ZT003_DEL_F").value

            STMw.WriteLine(s異動日)
            iCount += 1

            mRS.DbMoveNext()
        Loop
        STMw.Close()
        dfs.Close()

        ret = ORA_Close()
        ret = iMsg(Format(iCount, "###,##0") + " 件 有ります。", 40, "完了通知", "DOK", Col, Me)
    End Sub

    ''' <summary>
    ''' Copies 異動ﾛｸﾞ.txt line by line into a NEW file, appends one run record and swaps the files.
    ''' The record is what Form1_Load reads back as the last digit-led line.
    ''' </summary>
    Private Sub Ido_Day()
        Dim stmSr As System.IO.FileStream, stmSw As System.IO.FileStream
        Dim STMr As System.IO.StreamReader, STMw As System.IO.StreamWriter

        Dim strLin As String

        stmSr = New System.IO.FileStream(App & "異動ﾛｸﾞ.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        STMr = New System.IO.StreamReader(stmSr, System.Text.Encoding.Default)
        stmSw = System.IO.File.OpenWrite(App & "異動ﾛｸﾞNEW.txt")
        STMw = New System.IO.StreamWriter(stmSw, System.Text.Encoding.Default)


        strLin = STMr.ReadLine
        Do While Not (strLin Is Nothing)
            STMw.WriteLine(strLin)
            strLin = STMr.ReadLine
        Loop
        ' An upper bound of 5 gives six slots, 0 to 5.
        Dim lastWk(5) As String
        lastWk(0) = Day_Conv(Now(), "S")             ' //  ｼｽﾃﾑ  今日の日付
        lastWk(1) = TimeNow("S:", 0)      ' //  ｼｽﾃﾑ  現在の時刻
        lastWk(2) = ","
        lastWk(3) = Day_Conv(TextBoxEx27.Text, "S")       ' //  取得期間 開始日
        lastWk(4) = "-"
        lastWk(5) = Day_Conv(TextBoxEx2.Text, "S")       ' //  取得期間 終了日
        ' Concat adds no separators, so the record is date & time & "," & start & "-" & end.
        ' Form1_Load splits on the comma and expects an 8-character start date before the dash.
        strLin = String.Concat(lastWk)
        STMw.WriteLine(strLin)

        ' The reader is closed before Kill so the original file can be deleted.
        stmSr.Close()
        STMw.Flush()
        STMw.Close()
        stmSw.Close()
        Kill(App + "異動ﾛｸﾞ.txt")
        System.IO.File.Copy(App + "異動ﾛｸﾞNEW.txt", App + "異動ﾛｸﾞ.txt")
        Kill(App + "異動ﾛｸﾞNEW.txt")
    End Sub

End Class
