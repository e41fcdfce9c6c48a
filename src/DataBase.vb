Imports System.Data.SQLite

''' <summary>
''' The program's SQLite database in Path: its settings table and the vendors table of FrmSET.
''' </summary>
Module DataBase

    ''' <summary>
    ''' Set only by InitDataBase; every helper opens a new connection with it, so InitProgram must
    ''' have set Path and strPGM, and InitDataBase must have run, before any other call here.
    ''' </summary>
    Public DbPrdConnectionString As String

    ''' <summary>
    ''' Sets the connection string to the database file in Path and creates the settings table.
    ''' </summary>
    Public Sub InitDataBase()
        ' For strPGM "DSS" this names DSS.db in the data folder.
        DbPrdConnectionString = $"Data Source={IO.Path.Combine(Path, strPGM & ".db")}"
        ' IF NOT EXISTS lets this run at every start without failing on an existing table.
        DbSQLExecuteSingle("CREATE TABLE IF NOT EXISTS `settings` (`Key` VARCHAR(255) PRIMARY KEY, `Value` VARCHAR(255));")
    End Sub

    Private Function DbSQLExecute(strSQL As String, Optional strKEY As String = Nothing, Optional strVAL As String = Nothing) As Object
        Using SQLCon As New SQLiteConnection(DbPrdConnectionString)
            SQLCon.Open()
            Using SQLCmd As New SQLiteCommand(strSQL, SQLCon)
                SQLCmd.Parameters.AddWithValue("@key", strKEY)
                SQLCmd.Parameters.AddWithValue("@value", strVAL)
                Return SQLCmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub DbSQLExecuteSingle(strSQL As String)
        DbSQLExecute(strSQL)
    End Sub

    Public Function IsTable(strName As String) As Boolean
        ' The count comes back as an Object and is compared with 0.
        Return DbSQLExecute("SELECT COUNT(*) FROM `sqlite_master` WHERE `type` = 'table' AND `name` = @key;", strName) > 0
    End Function

    Public Function GetSetting(strKEY As String, strDEF As String) As String
        Dim objVAL As Object = DbSQLExecute("SELECT `Value` FROM `settings` WHERE `Key` = @key;", strKEY)
        ' Nothing means no row for the key, DBNull a row whose Value is NULL; both give strDEF.
        If objVAL Is Nothing OrElse IsDBNull(objVAL) Then Return strDEF
        Return objVAL.ToString
    End Function

    Public Sub SetSetting(strKEY As String, strVAL As String)
        ' Key is the primary key, so an existing row is replaced rather than duplicated.
        DbSQLExecute("INSERT OR REPLACE INTO `settings` (`Key`, `Value`) VALUES (@key, @value);", strKEY, strVAL)
    End Sub

    Public Sub Reorganize()
        DbSQLExecute("VACUUM;")
    End Sub
End Module
