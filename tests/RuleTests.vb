Imports System.Data.SqlClient
Imports iClassLibrary

' The rules the jobs rest on: dates, settings, and reading and writing through the SQL Server stand-in.
Public Class RuleTests

    ''' <summary>
    ''' 1989/01/07 is the day before 平成 began, so it stays 昭和 1989 - 1926 + 1 = 64. H99/99/99 has no
    ''' valid month or day, so it gives "".
    ''' </summary>
    <Theory>
    <InlineData("20261216", "S", "20261216")>
    <InlineData("2026/12/16", "G/", "R08/12/16")>
    <InlineData("2026-12-16 10:20:30", "W", "令和08年12月16日")>
    <InlineData("R08/12/16", "S/", "2026/12/16")>
    <InlineData("令和08年12月16日", "S", "20261216")>
    <InlineData("2019/04/30", "W", "平成31年04月30日")>
    <InlineData("1989/01/07", "G/", "S64/01/07")>
    <InlineData("H99/99/99", "S", "")>
    Public Sub DayConvReadsEachFormAndWritesEachKind(ByVal value As String, ByVal kind As String, ByVal expected As String)
        Assert.Equal(expected, Day_Conv(value, kind))
    End Sub

    <Fact>
    Public Sub InfGetFindsPaddedKeysOnly()
        Dim file As String = Dir & "inf.txt"
        ' Spaces on both sides of the key and value are ignored, and a value may hold a colon and
        ' backslash.
        IO.File.WriteAllLines(file, {"  SV   =  host  ", "IdoLog   =C:\x.txt"})
        Assert.Equal("host", INF_Get(file, "SV"))
        Assert.Equal("C:\x.txt", INF_Get(file, "IdoLog"))
        Assert.Equal("", INF_Get(file, "DB"))
        Assert.Equal("", INF_Get(Dir & "none.txt", "SV"))
    End Sub

    <Fact>
    Public Sub DbReadCountsAndDbPutGivesZeroOnADuplicate()
        App = Dir
        Assert.Equal(1, Open_ddc())
        Using con As New SqlConnection(MyCon), cmd As New SqlCommand With {.Connection = con}
            con.Open()
            MySql = "select c_key from sencom order by c_id"
            ' Two rows are counted, and the reader is already on the first, so Item works without
            ' calling Read.
            Assert.Equal(2, db_read(cmd, 1))
            Assert.Equal("1", idr(1).Item("c_key"))
            ' Each reader is closed before the next command, as db_read leaves it open.
            idr(1).Close()
            MySql = "select c_key from sencom where c_id = 'no'"
            Assert.Equal(0, db_read(cmd, 1))
            idr(1).Close()
            MySql = "insert into sencom values ('35', '1', '10')"
            ' The duplicate key is reported as 2627 and returned as 0. An update that matches one
            ' row returns 1, and a missing table still throws.
            Assert.Equal(0, db_put(cmd, 1))
            MySql = "update sencom set c_data = c_data where c_id = '35'"
            Assert.Equal(1, db_put(cmd, 1))
            MySql = "insert into nosuchtable values (1)"
            Assert.Throws(Of SqlException)(Function() db_put(cmd, 1))
        End Using
    End Sub

End Class
