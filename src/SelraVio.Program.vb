' Holds process-wide state for a program identified by a short prefix: a data folder, an optional
' archive folder, a registry key, a SQLite database, a log file name and a key/value settings
' table. InitProgram fills the shared fields and must run first, because the properties,
' GetSetting, SetSetting, Logfile and WriteLog all depend on them. Settings live in a table named
' after the prefix plus "_SET", with one row per name. GetSetting reads it directly, and
' SetSetting writes it through DataBase.
Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class Program

#Region "Private Property..."

    Private Shared _myArchive As String
    Private Shared _myDbPrdConnectionString As String
    Private Shared _myDbPrdName As String
    Private Shared _myInitials As String
    Private Shared _myLogFilePattern As String
    Private Shared _myPath As String
    Private Shared _myRegistryKey As String

#End Region

#Region "Public Property..."

    Public Shared ReadOnly Property Archive As String
        Get
            Return _myArchive
        End Get
    End Property

    Public Shared ReadOnly Property DbPrdConnectionString As String
        Get
            Return _myDbPrdConnectionString
        End Get
    End Property

    Public Shared ReadOnly Property DbPrdName As String
        Get
            Return _myDbPrdName
        End Get
    End Property

    Public Shared Property Initials As String
        Set(value As String)
            ' The setter upper-cases the value, but InitProgram writes the field directly, so the
            ' prefix keeps the case it was given.
            _myInitials = UCase(value)
        End Set
        Get
            Return _myInitials
        End Get
    End Property

    Public Shared ReadOnly Property LogfilePattern As String
        Get
            Return _myLogFilePattern
        End Get
    End Property

    Public Shared ReadOnly Property Path As String
        Get
            Return _myPath
        End Get
    End Property

    Public Shared ReadOnly Property RegistryKey As String
        Get
            Return _myRegistryKey
        End Get
    End Property

#End Region

#Region "Public Functions..."

    Public Shared Function GetSetting(ByVal KName As String, ByVal KValue As String) As String

        'Default Value
        GetSetting = KValue
        ' With prefix MRQB the table is MRQB_SET. KName is its primary key, so at most one row
        ' matches, and if none does the passed-in default is returned.
        Dim tablename As String = $"{Initials}_SET"

        'Open DataBase Connection
        Dim conn As New SQLiteConnection()
        Dim cmd As New SQLiteCommand()
        conn.ConnectionString = DbPrdConnectionString
        conn.Open()

        'Define Command
        cmd.Connection = conn
        cmd.CommandText = $"SELECT * FROM `{tablename}` WHERE `KName` = @KName;"
        cmd.Parameters.AddWithValue("@KName", KName)

        'Read
        Dim rdr As SQLiteDataReader = cmd.ExecuteReader
        If rdr.HasRows Then

            While rdr.Read()

                GetSetting = rdr("KValue").ToString
                Exit While

            End While

        End If
        rdr.Close()
        cmd.Dispose()

        'Close DataBase Connection
        conn.Close()

    End Function

    Public Shared Sub InitProgram(ByVal ProgramPrefix As String, ByVal UseArchive As Boolean, ByVal UseProgramRegistryKey As Boolean, ByVal UseDatabase As Boolean)

        _myInitials = ProgramPrefix
        ' One data folder per prefix, for example "...\MRQB Data" under the local application data
        ' directory, created if absent.
        _myPath = Environment.GetEnvironmentVariable("localappdata") & "\Pro Deo Welnedor 1986\" & _myInitials & " Data"
        If Not My.Computer.FileSystem.DirectoryExists(_myPath) Then
            My.Computer.FileSystem.CreateDirectory(_myPath)
        End If

        _myLogFilePattern = String.Format("{0}_LOG_", _myInitials)

        If UseArchive Then

            _myArchive = _myPath & "\Archive"
            If Not My.Computer.FileSystem.DirectoryExists(_myArchive) Then
                My.Computer.FileSystem.CreateDirectory(_myArchive)
            End If

        End If

        If UseProgramRegistryKey Then

            'Registry Key
            _myRegistryKey = "Software\Pro Deo Welnedor 1986\" & _myInitials
            ' Make sure that our key is present in The Windows Register
            Dim SubKey_Ref As RegistryKey = Registry.CurrentUser.OpenSubKey(_myRegistryKey, True)
            If SubKey_Ref Is Nothing Then SubKey_Ref = Registry.CurrentUser.CreateSubKey(_myRegistryKey)
            SubKey_Ref.Close()

        End If

        If UseDatabase Then

            _myDbPrdName = $"{_myInitials}.sqlite"
            ' Pooling lets the many short connections opened by DataBase reuse physical
            ' connections. Journal Mode=Off turns off the rollback journal.
            _myDbPrdConnectionString = $"Data Source={_myPath}\{_myDbPrdName};Journal Mode=Off;Compress=True;Pooling=True;Max Pool Size=100;version=3"

            'Create New DataBase If not present
            Dim conn As New SQLiteConnection(_myDbPrdConnectionString)
            conn.Close()

            'Create SETTINGS Table if not Exists
            Dim tablename As String = $"{Initials}_SET"
            ' IsTable's Open creates the database file if it does not exist yet, since SQLite
            ' creates a missing data source on open. The settings table is then created only once.
            If Not DataBase.IsTable(tablename) Then

                DataBase.DbSQLExecuteSingle($"CREATE TABLE `{tablename}`" & vbCrLf &
                                   "(" & vbCrLf &
                                   "`KName` VARCHAR(255) PRIMARY KEY," & vbCrLf &
                                   "`KValue` VARCHAR(255)" & vbCrLf &
                                   ");")

            End If

        End If

    End Sub

    Public Shared Function IsApplicationAlreadyRunning() As Boolean

        ' The current process counts itself, so more than one process with the same name means
        ' another instance is running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then

            IsApplicationAlreadyRunning = True

        Else

            IsApplicationAlreadyRunning = False

        End If

    End Function

    Public Shared Function Logfile() As String

        Static myToday As Date
        Static myLogfileName As String

        ' The Static values persist across calls. myToday starts at the default date, so the first
        ' call always builds the name, and the name is rebuilt whenever the day changes, for
        ' example {Path}\MRQB_LOG_yyyyMMdd.log with that day's date.
        If myToday <> Today Then

            myToday = Today
            myLogfileName = $"{_myPath}\{_myLogFilePattern}{Today:yyyyMMdd}.log"

        End If

        Return myLogfileName

    End Function

    Public Shared Sub RestartProgram()

        ' Start New Instance
        Process.Start(New ProcessStartInfo With {.Arguments = "", .FileName = Application.ExecutablePath, .WindowStyle = ProcessWindowStyle.Normal})

    End Sub

    Public Shared Sub SetSetting(ByVal KName As String, ByVal KValue As String)

        Dim tablename As String = $"{Initials}_SET"

        ' Upserts in two steps on separate connections: an existing name is updated, otherwise a
        ' row is inserted, with both name and value escaped. Because IsRecord returns False on any
        ' error, a failed check leads to an insert attempt.
        If DataBase.IsRecord($"SELECT * FROM `{tablename}` WHERE `KName` = '{DataBase.Escape(KName)}';") Then

            DataBase.DbSQLExecuteSingle($"UPDATE `{tablename}` SET `KValue` = '{DataBase.Escape(KValue)}' WHERE `KName` = '{DataBase.Escape(KName)}';")

        Else

            DataBase.DbSQLExecuteSingle($"INSERT INTO `{tablename}` (`KName`, `KValue`) VALUES('{DataBase.Escape(KName)}', '{DataBase.Escape(KValue)}');")

        End If

    End Sub

    Public Shared Sub WriteLog(ByVal Message As String)

        ' File.AppendText creates the day's log file if it is missing, and each line starts with a
        ' millisecond timestamp.
        Using sw As StreamWriter = File.AppendText(Logfile)

            Message = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}", Now, Message)
            sw.WriteLine(Message)

        End Using

    End Sub

#End Region

End Class
