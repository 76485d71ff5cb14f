Imports System.Data.SqlClient

Namespace Global.iClassLibrary

    '// データベース関数（接続文字列・SQL・読込・更新）
    Public Module idb_Win

        Public App As String                            '// プログラムのフォルダ（\ で終わる）
        Public MyCon As String                          '// 接続文字列
        Public MySql As String                          '// 実行する SQL
        Public BCD As BarCode                           '// 名簿番号・個人番号の桁数
        ''' <summary>
        ''' One reader slot per n, from 0 to 9. db_read leaves its reader open in the slot, and the
        ''' caller must close it before running another command on the same connection.
        ''' </summary>
        Public idr(9) As SqlDataReader

        Structure BarCode
            Dim tk As Integer                           '// 投票区コード
            Dim bo As Integer
            Dim pj As Integer                           '// 頁番号
            Dim gy As Integer                           '// 行番号
            Dim 個人番号 As Integer
        End Structure

        '// MySql を読込み、idr(n) を先頭行に置いて件数を返します。0 件は 0。
        Public Function db_read(ByVal cmd As SqlCommand, ByVal n As Integer) As Integer
            ' The query runs twice: once to count every row, then again so the reader is left on
            ' the first row. That way a caller can read Item at once without calling Read.
            Dim cnt As Integer = 0
            cmd.CommandText = MySql
            idr(n) = cmd.ExecuteReader
            Do While idr(n).Read
                cnt += 1
            Loop
            idr(n).Close()
            ' With no rows the reader is already closed, and the second run is skipped.
            If cnt = 0 Then Return 0
            idr(n) = cmd.ExecuteReader
            idr(n).Read()
            Return cnt
        End Function

        '// MySql を実行し、更新した件数を返します。キー重複は 0。
        Public Function db_put(ByVal cmd As SqlCommand, ByVal n As Integer) As Integer
            cmd.CommandText = MySql
            Try
                Return cmd.ExecuteNonQuery
            Catch ex As SqlException When ex.Number = 2627 OrElse ex.Number = 2601
                Return 0
            End Try
        End Function

    End Module

End Namespace
