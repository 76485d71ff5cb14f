' Oracle Objects for OLE stand-in: not Oracle. The session class that CreateObject("OracleInProcServer.XOraSession")
' makes; it opens the PostgreSQL database of the given name with the given "user/password" and runs the
' program's Oracle SQL there through Npgsql (SYSDATE rewritten; RAWTOHEX and TO_DATE are functions
' of that database). Only the members the program calls.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Npgsql

<ProgId("OracleInProcServer.XOraSession")>
Public Class XOraSession

    Public Function OpenDatabase(ByVal name As String, ByVal connect As String, ByVal options As Object) As OraDatabase
        Dim up() As String = connect.Split("/"c)
        Dim cs As New NpgsqlConnectionStringBuilder With {.Host = "localhost", .Database = name, .Username = up(0), .Password = If(up.Length > 1, up(1), "")}
        Dim con As New NpgsqlConnection(cs.ToString)
        con.Open()
        Return New OraDatabase(con)
    End Function

End Class

Public Class OraDatabase

    Private ReadOnly con As NpgsqlConnection

    Public Sub New(ByVal con As NpgsqlConnection)
        Me.con = con
    End Sub

    Public Function CreateDynaset(ByVal sql As String, ByVal options As Object) As OraDynaset
        Dim table As New DataTable
        Using cmd As New NpgsqlCommand(Regex.Replace(sql, "\bSYSDATE\b", "LOCALTIMESTAMP", RegexOptions.IgnoreCase), con),
              rdr As NpgsqlDataReader = cmd.ExecuteReader()
            table.Load(rdr)
        End Using
        Return New OraDynaset(table)
    End Function

End Class

Public Class OraDynaset

    Private ReadOnly table As DataTable
    Private row As Integer

    Public Sub New(ByVal table As DataTable)
        Me.table = table
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return row >= table.Rows.Count
        End Get
    End Property

    Public Function Fields(ByVal name As String) As OraField
        Return New OraField(table.Rows(row)(name))
    End Function

    Public Sub DbMoveNext()
        row += 1
    End Sub

End Class

Public Class OraField

    Public ReadOnly Property Value As Object

    Public Sub New(ByVal value As Object)
        Me.Value = value
    End Sub

    Public Overrides Function ToString() As String
        Return Convert.ToString(Value)
    End Function

End Class
