Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives Form1 as a user would: its modal messages are answered from a timer, and the databases
' behind the two stand-ins are read and set up directly.
Module Ui

    ' Runs act while each modal message or dialog is answered in turn (OK, its accept button, when no
    ' answer is left); returns
    ' each message as "title|text".
    Public Function Answer(ByVal act As Action, ByVal ParamArray answers() As DialogResult) As List(Of String)
        Dim said As New List(Of String), left As New Queue(Of DialogResult)(answers)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If f.Modal AndAlso f.Visible Then
                                           said.Add(f.Text & "|" & Texts(f))
                                           Dim r As DialogResult = If(left.Count > 0, left.Dequeue, DialogResult.OK)
                                           If r = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = r
                                       End If
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
        Return said
    End Function

    Private Function Texts(ByVal c As Control) As String
        Return String.Concat(c.Controls.Cast(Of Control).Select(Function(x) If(TypeOf x Is Label, x.Text, "") & Texts(x)))
    End Function

    ' Form1 started as the program starts it.
    Public Function Start(Optional ByRef said As List(Of String) = Nothing) As Form1
        Dim f As New Form1
        said = Answer(Sub() f.Show())
        Return f
    End Function

    ' Raises an event of a control as a click or a key would (a PictureBox has no PerformClick).
    Public Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"

    ' Runs sql on the election database (db "senkyo") or the registry ("SAMPLEDB"); returns the first column of each row.
    Public Function Pg(ByVal db As String, ByVal sql As String, Optional ByVal pwd As String = "PASSWORD") As List(Of String)
        Dim cs As String = If(db = "SAMPLEDB", "Host=localhost;Database=SAMPLEDB;Username=USER_ID;Password=" & pwd,
                              "Host=localhost;Database=senkyo;Username=senkyo;Password=senkyo")
        Dim rows As New List(Of String)
        Using con As New NpgsqlConnection(cs), cmd As New NpgsqlCommand(sql, con)
            con.Open()
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                Do
                    Do While rdr.Read() : rows.Add(Convert.ToString(rdr.GetValue(0))) : Loop
                Loop While rdr.NextResult()
            End Using
        End Using
        Return rows
    End Function

End Module
