''' <summary>
''' Builds T-SQL scripts as strings for a caller to run against the server. The one builder returns
''' a batch that opens a cursor over the named database and uses dynamic SQL to open a second cursor
''' over that database's base tables. For each table it rebuilds all indexes with a fill factor of
''' 90. It picks ALTER INDEX or DBCC DBREINDEX from the server's version number.
''' </summary>
Public Class SqlQueries
    ''' <summary>
    ''' Line breaks are required because the script contains "--" comments, which run to the end of
    ''' a line; without them the comment would swallow every statement after it.
    ''' </summary>
    Private nl As String = Environment.NewLine

    ''' <summary>
    ''' Single quotes in strDb are doubled so the name stays inside the literal, e.g. Sales'01
    ''' becomes 'Sales''01'. The WHERE clause is an equality test, so the cursor yields at most one
    ''' row; if no database has that name, the outer loop body never runs and the batch changes
    ''' nothing.
    ''' </summary>
    Public Function setDefragQuery(strDb As String) As String
        ' Integer division of @@MICROSOFTVERSION by 2^24 keeps only its top byte, and the script
        ' compares that byte to 9 to choose the rebuild statement.
        setDefragQuery = "DECLARE @Database VARCHAR(255)   " & nl &
            "DECLARE @Table VARCHAR(255)  " & nl &
            "DECLARE @cmd NVARCHAR(500)  " & nl &
            "DECLARE @fillfactor INT " & nl &
            " " & nl &
            "SET @fillfactor = 90 " & nl &
            " " & nl &
            "DECLARE DatabaseCursor CURSOR FOR  " & nl &
            "SELECT name FROM master.dbo.sysdatabases   " & nl &
            "WHERE name = '" & Replace(strDb, "'", "''") & "'   " & nl &
            "ORDER BY 1  " & nl &
            " " & nl &
            "OPEN DatabaseCursor  " & nl &
            " " & nl &
            "FETCH NEXT FROM DatabaseCursor INTO @Database  " & nl &
            "WHILE @@FETCH_STATUS = 0  " & nl &
            "BEGIN " & nl & _
            " " & nl & _
            "   SET @cmd = 'DECLARE TableCursor CURSOR FOR SELECT ''['' + table_catalog + ''].['' + table_schema + ''].['' + " & nl & _
            "  table_name + '']'' as tableName FROM [' + @Database + '].INFORMATION_SCHEMA.TABLES " & nl & _
            "  WHERE table_type = ''BASE TABLE'''   " & nl & _
            " " & nl & _
            "   -- create table cursor  " & nl & _
            "   EXEC (@cmd)  " & nl & _
            "   OPEN TableCursor   " & nl & _
            " " & nl & _
            "   FETCH NEXT FROM TableCursor INTO @Table   " & nl & _
            "   WHILE @@FETCH_STATUS = 0   " & nl & _
            "   BEGIN   " & nl & _
            " " & nl & _
            "       IF (@@MICROSOFTVERSION / POWER(2, 24) >= 9) " & nl & _
            "       BEGIN " & nl & _
            "           -- SQL 2005 or higher command " & nl & _
            "           SET @cmd = 'ALTER INDEX ALL ON ' + @Table + ' REBUILD WITH (FILLFACTOR = ' + CONVERT(VARCHAR(3),@fillfactor) + ')' " & nl & _
            "           EXEC (@cmd) " & nl & _
            "       END " & nl & _
            "       ELSE " & nl & _
            "       BEGIN " & nl & _
            "          -- SQL 2000 command " & nl & _
            "          DBCC DBREINDEX(@Table,' ',@fillfactor)  " & nl & _
            "       END " & nl & _
            " " & nl & _
            "       FETCH NEXT FROM TableCursor INTO @Table   " & nl & _
            "   END   " & nl & _
            " " & nl & _
            "   CLOSE TableCursor   " & nl & _
            "   DEALLOCATE TableCursor  " & nl & _
            " " & nl & _
            "   FETCH NEXT FROM DatabaseCursor INTO @Database  " & nl & _
            "END  " & nl & _
            "CLOSE DatabaseCursor   " & nl & _
            "DEALLOCATE DatabaseCursor"
    End Function
End Class
