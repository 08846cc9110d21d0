' Stand-in for System.Data.OleDb, compiled into the library off Windows only: Mono's OleDb is not
' implemented and the Access engine cannot be had here. It hands the Access SQL of modAddDatabase
' and modGetDatabase to SQLite through Mono.Data.Sqlite; the connection string's Data Source is the
' database file and its Provider is left aside, so the same string suits Access.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend mvarConnection As SqliteConnection
        Friend mvarTransaction As OleDbTransaction
        Public Sub New(ByVal connectionString As String)
            Dim objSource As New Common.DbConnectionStringBuilder
            Dim objTarget As New Common.DbConnectionStringBuilder
            objSource.ConnectionString = connectionString
            objTarget("Data Source") = objSource("Data Source")
            mvarConnection = New SqliteConnection(objTarget.ConnectionString)
        End Sub
        Public Sub Open()
            mvarConnection.Open()
        End Sub
        Public Sub Close()
            mvarConnection.Close()
        End Sub
        Public Function BeginTransaction() As OleDbTransaction
            mvarTransaction = New OleDbTransaction With {.mvarConnection = Me, .mvarTransaction = mvarConnection.BeginTransaction()}
            Return mvarTransaction
        End Function
    End Class

    Public Class OleDbTransaction
        Friend mvarConnection As OleDbConnection
        Friend mvarTransaction As SqliteTransaction
        Public Sub Commit()
            mvarTransaction.Commit()
            mvarConnection.mvarTransaction = Nothing
        End Sub
        Public Sub Rollback()
            mvarTransaction.Rollback()
            mvarConnection.mvarTransaction = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' As in OLE DB, the names are not used: values bind to the ? marks in the order they were added.
    ''' </summary>
    Public Class OleDbParameterCollection
        Friend mvarValues As New Generic.List(Of Object)
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            mvarValues.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Private mvarParameters As New OleDbParameterCollection
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public Sub New()
        End Sub
        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Me.CommandText = cmdText
            Me.Connection = connection
        End Sub
        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mvarParameters
            End Get
        End Property
        Friend Function CreateSqliteCommand() As SqliteCommand
            ' As in OLE DB, a command on a connection with a pending transaction must carry it.
            If Transaction IsNot Connection.mvarTransaction Then Throw New InvalidOperationException("The command's Transaction is not the connection's pending transaction.")
            ' "Delete * from" is Access's form of "Delete from".
            Dim strSql As String = Text.RegularExpressions.Regex.Replace(CommandText, "^\s*Delete\s+\*\s+from\b", "Delete from", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim objCommand As New SqliteCommand(strSql, Connection.mvarConnection)
            For Each objValue As Object In mvarParameters.mvarValues
                Dim objParameter As New SqliteParameter
                objParameter.Value = If(objValue, DBNull.Value)
                objCommand.Parameters.Add(objParameter)
            Next
            Return objCommand
        End Function
        Public Function ExecuteNonQuery() As Integer
            Using objCommand As SqliteCommand = CreateSqliteCommand()
                Return objCommand.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private mvarCommand As OleDbCommand
        Public Sub New(ByVal selectCommand As OleDbCommand)
            mvarCommand = selectCommand
        End Sub
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using objAdapter As New SqliteDataAdapter(mvarCommand.CreateSqliteCommand())
                Return objAdapter.Fill(dataSet)
            End Using
        End Function
    End Class
End Namespace
