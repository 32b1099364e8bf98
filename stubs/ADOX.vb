' Stand-in for ADOX (the COM library "Microsoft ADO Ext. for DDL and Security"), which the program
' uses only to create the empty settings database. With the OleDb stand-in a database is a SQLite
' file, and an empty file is an empty SQLite database.
Namespace ADOX

    Public Class Catalog
        ' Only the Data Source of the connection string counts. Like Jet, an existing file is an
        ' error.
        Public Sub Create(ByVal connectString As String)
            Dim sFile As String = Global.System.Data.OleDb.JetSql.DataSource(connectString)
            If IO.File.Exists(sFile) Then Throw New InvalidOperationException("Database already exists.")
            Mono.Data.Sqlite.SqliteConnection.CreateFile(sFile)
        End Sub
    End Class

End Namespace
