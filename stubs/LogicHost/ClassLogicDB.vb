' Stand-in for the host's database object (the one behind PropLogicDB and DbLogicDb): it works on
' a SQLite file through Mono.Data.Sqlite in place of the company's SQL Server database.
Imports Mono.Data.Sqlite

Namespace LogicADONET

    Public Class ClassLogicDB
        Private VarConnection As SqliteConnection
        ' Every command joins the open transaction, if any.
        Private VarTransaction As SqliteTransaction
        ' The record that InsertRecord or InsertOrEditRecord starts and Update writes; a blank
        ' VarWhere inserts, any other edits the rows it selects.
        Private VarTable As String
        Private VarWhere As String
        Private VarFields As New Dictionary(Of String, Object)

        ''' <summary>SQLite runs the SQL Server branch of the callers' SQL.</summary>
        Public ReadOnly Property IsSqlDatabase As Boolean = True
        Public ReadOnly Property Parse As New ClassDBParse

        Public Sub New(ByVal paraFileName As String)
            VarConnection = New SqliteConnection("Data Source=" & paraFileName)
            VarConnection.Open()
        End Sub

        Private Function NewCommand(ByVal paraSQL As String) As SqliteCommand
            Dim cmd As SqliteCommand = VarConnection.CreateCommand()
            cmd.CommandText = paraSQL
            cmd.Transaction = VarTransaction
            Return cmd
        End Function

        ''' <summary>Returns the rows of a query; a statement such as UPDATE runs and returns none.</summary>
        Public Function ExecuteQuery(ByVal paraSQL As String) As DataTable
            Dim dt As New DataTable
            Using adapter As New SqliteDataAdapter(NewCommand(paraSQL))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function ExecuteScaler(ByVal paraSQL As String) As Object
            Using cmd As SqliteCommand = NewCommand(paraSQL)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Sub BeginTransaction()
            VarTransaction = VarConnection.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            VarTransaction.Commit()
            VarTransaction = Nothing
        End Sub

        Public Sub RollBackTransaction()
            VarTransaction.Rollback()
            VarTransaction = Nothing
        End Sub

        Public Sub InsertRecord(ByVal paraTable As String)
            VarTable = paraTable
            VarWhere = ""
            VarFields.Clear()
        End Sub

        ''' <summary>Edits the rows that paraWhere selects, or inserts a row when there are none.</summary>
        Public Sub InsertOrEditRecord(ByVal paraTable As String, ByVal paraWhere As String)
            InsertRecord(paraTable)
            If ExecuteQuery("SELECT * FROM " & paraTable & " " & paraWhere).Rows.Count > 0 Then VarWhere = paraWhere
        End Sub

        Public Sub SetFieldValue(ByVal paraField As String, ByVal paraValue As Object)
            VarFields(paraField) = paraValue
        End Sub

        ''' <summary>Writes the record; after an insert, paraNewCode gets the new identity.</summary>
        Public Sub Update(Optional ByRef paraNewCode As Integer = 0)
            Dim names As List(Of String) = VarFields.Keys.ToList()
            Using cmd As SqliteCommand = NewCommand("")
                If VarWhere = "" Then
                    cmd.CommandText = "INSERT INTO " & VarTable & " (" & String.Join(",", names) & ") VALUES (" & String.Join(",", names.Select(Function(n, i) "@p" & i)) & ")"
                Else
                    cmd.CommandText = "UPDATE " & VarTable & " SET " & String.Join(",", names.Select(Function(n, i) n & " = @p" & i)) & " " & VarWhere
                End If
                For i As Integer = 0 To names.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, VarFields(names(i)))
                Next
                cmd.ExecuteNonQuery()
            End Using
            If VarWhere = "" Then paraNewCode = ExecuteScaler("SELECT last_insert_rowid()")
        End Sub
    End Class

    ''' <summary>Conditions in the SQL Server dialect, which SQLite also runs.</summary>
    Public Class ClassDBParse
        Public Function ToBoolean(ByVal paraField As String, ByVal paraValue As Boolean) As String
            Return paraField & " = " & If(paraValue, "1", "0")
        End Function
    End Class

End Namespace
