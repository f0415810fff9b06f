' Runs statements and queries against the SQLite database named by Program.DbPrdConnectionString,
' so Program.InitProgram must run before any method here. Each method opens its own connection and
' closes it before returning, so nothing is shared between calls, and a multi-statement run is not
' one transaction. It can also export a query result to a semicolon-separated file and escape text
' for SQL literals.
Imports System
Imports System.Data.SQLite
Imports System.IO
Imports System.Text

Public Class DataBase

    Public Shared ReadOnly Closed As Integer = ConnectionState.Closed
    Public Shared ReadOnly Open As Integer = ConnectionState.Open

#Region "public methods"

    ''' <summary>
    ''' Open DataBase, Exec SQL, Close DataBase
    ''' </summary>
    ''' <param name="SQLCommand">Multiple Commands Seperatedf by -;-</param>
    ''' <remarks></remarks>
    Public Shared Sub DbSQLExecuteMulti(ByRef SQLCommand As String)

        ' Splitting happens at every ";", including inside quoted text, so statements must not
        ' hold semicolons in literals. "A;B;" runs "A;" and "B;" and skips the empty tail. The
        ' ByRef argument is left empty for the caller.
        Dim strS() As String
        strS = Split(SQLCommand, ";")
        SQLCommand = ""
        For inT As Integer = 0 To UBound(strS)
            If strS(inT) <> "" Then
                Call DbSQLExecuteSingle(strS(inT) & ";")
                strS(inT) = ""
            End If
        Next
    End Sub

    Public Shared Sub DbSQLExecuteSingle(ByVal SQLCommand As String)

        Using objDbCon As New SQLiteConnection()

            objDbCon.ConnectionString = Program.DbPrdConnectionString
            objDbCon.Open()
            Using cmd As New SQLiteCommand(SQLCommand, objDbCon)
                cmd.ExecuteNonQuery()
            End Using
            objDbCon.Close()
        End Using
    End Sub

    Public Shared Sub DumpTableToCSV(ByVal TableName As String, ByVal SQLCommand As String, ByVal FilePath As String)

        Dim sql As SQLiteConnection
        Dim readSQL As SQLiteCommand
        Dim sqlAdapter As SQLiteDataAdapter
        Dim strS As New StringBuilder()
        Dim dt As New DataTable("TableName")

        'Delete Existing CSV File
        If My.Computer.FileSystem.FileExists(FilePath) Then
            My.Computer.FileSystem.DeleteFile(FilePath)
        End If

        sql = New SQLiteConnection
        'Open DB Connection
        sql.ConnectionString = Program.DbPrdConnectionString

        readSQL = New SQLiteCommand(SQLCommand, sql)
        sqlAdapter = New SQLiteDataAdapter(readSQL)
        sql.Open()

        ' Finally closes and disposes even when Fill throws, and the exception still reaches the
        ' caller.
        Try
            'Transfert Values From SQL to DataTable
            sqlAdapter.Fill(dt)
        Finally
            'Close DB Connection
            sql.Close()
            sqlAdapter.Dispose()
            readSQL.Dispose()
        End Try

        'Columns
        Dim columnNames = dt.Columns.Cast(Of DataColumn).Select(Function(column) column.ColumnName)
        ' The first line holds the column names and each row follows on its own line, with fields
        ' joined by ";". DBNull is written as empty text. A field holding ";", a double quote or a
        ' line break is put in double quotes, with its own double quotes doubled.
        strS.AppendLine(String.Join(";", columnNames.Select(AddressOf CsvField)))

        'Rows
        For Each row As DataRow In dt.Rows
            Dim fields = row.ItemArray.Select(Function(field) CsvField(field.ToString()))
            strS.AppendLine(String.Join(";", fields))
        Next

        'Write File
        File.WriteAllText(FilePath, strS.ToString())

    End Sub

    Public Shared Function Escape(ByVal strIn As String) As String

        ' Doubles single quotes for use inside a '...'-quoted SQL literal: O'Neil becomes O''Neil.
        Return Replace(strIn, "'", "''")

    End Function

    Private Shared Function CsvField(ByVal strIn As String) As String

        ' A field without ';', a quote, CR or LF passes unchanged. a"b becomes "a""b", and a;b
        ' becomes "a;b".
        If strIn.IndexOfAny({";"c, """"c, vbCr(0), vbLf(0)}) < 0 Then Return strIn
        Return """" & Replace(strIn, """", """""") & """"

    End Function

    Public Shared Function IsDataBase(ByVal DataBase As String) As Boolean

        ' Only checks that a file exists at the path, not that it is a SQLite database.
        If My.Computer.FileSystem.FileExists(DataBase) Then

            IsDataBase = True

        Else

            IsDataBase = False

        End If

    End Function

    Public Shared Function IsRecord(ByVal SQLCommand As String) As Boolean

        IsRecord = False
        Dim conn As SQLiteConnection = New SQLiteConnection
        Dim cmd As SQLiteCommand = New SQLiteCommand()

        ' Any error, such as bad SQL or a missing table, is swallowed and leaves the result False,
        ' so a caller cannot tell a failure from an empty result.
        Try

            conn.ConnectionString = Program.DbPrdConnectionString

            If conn.State = ConnectionState.Closed Then conn.Open()

            cmd.Connection = conn
            cmd.CommandText = SQLCommand

            Dim rdr As SQLiteDataReader

            rdr = cmd.ExecuteReader

            If rdr.HasRows Then

                IsRecord = True

            End If

            rdr.Close()

        Catch

        End Try

        cmd.Dispose()
        conn.Close()

    End Function

    Public Shared Function IsTable(ByVal TableName As String) As Boolean

        Dim conn As New SQLiteConnection()
        conn.ConnectionString = Program.DbPrdConnectionString
        conn.Open()

        Dim cmd = conn.CreateCommand()
        ' The name is bound as a parameter and matched exactly against table entries in
        ' sqlite_master. Views and indexes do not count.
        cmd.CommandText = "SELECT name FROM sqlite_master WHERE type='table' AND name=@TableName;"
        cmd.Parameters.AddWithValue("@TableName", TableName)

        Dim rdr As SQLiteDataReader

        rdr = cmd.ExecuteReader

        If rdr.HasRows Then

            IsTable = True

        Else

            IsTable = False

        End If

        rdr.Close()
        cmd.Dispose()
        conn.Close()

    End Function

    Public Shared Sub Reorganize()

        ' VACUUM rebuilds the database file to reclaim free pages, on its own connection like
        ' every other statement here.
        DbSQLExecuteSingle("VACUUM;")

    End Sub

#End Region

End Class
