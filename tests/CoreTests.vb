' The parts below the editor: the log file, the type converter, prepData and the connection
' wrapper's transactions.
Public Class CoreTests

    ''' <summary>
    ''' The log is opened on a file that GetTempFileName has already created empty, so the two lines
    ''' counted below are all it holds, and the debug message is kept alongside the error one.
    ''' </summary>
    <Fact>
    Public Sub MessageFileLogWritesTimestampedLinesToTheFileItOpened()
        Dim sFile As String = Path.GetTempFileName()
        Dim xLog As New rdMessageLog.rdMessageFileLog
        Assert.True(xLog.open(sFile))
        xLog.setTimeStampFormat(rdMessageLog.rdTimeStampFormat.rdTimeStampShortFormat)
        xLog.addMessage("first", rdMessageLog.rdLogLevel.rdLogLevelError)
        xLog.addMessage("second", rdMessageLog.rdLogLevel.rdLogLevelDebug)
        Dim sLines() As String = ReadShared(sFile)
        Assert.Equal(2, sLines.Length)
        ' The first line must start with a non-space character and then carry " - " before " =
        ' first"; the short timestamp format set above is what fills the front.
        Assert.Matches("^\S.* - .* = first$", sLines(0))
        Assert.EndsWith(" = second", sLines(1))
        ' A log whose file cannot be made drops its messages.
        Directory.CreateDirectory(Path.Combine(NewWorkDir(), "messageLog.log"))
        ' A directory already sits at messageLog.log in the fresh work directory, so no file of
        ' that name can be made; this log is never opened, and addMessage must simply return
        ' without throwing.
        Dim xNoFile As New rdMessageLog.rdMessageFileLog
        xNoFile.addMessage("lost", rdMessageLog.rdLogLevel.rdLogLevelError)
    End Sub

    <Fact>
    Public Sub ConvertTypeMapsMSSqlNamesOnly()
        Dim xConverter As New rdDataScript.rdDBTypeConverter
        Dim eMSSQL As rdAdoDB.rdDatabaseType = rdAdoDB.rdDatabaseType.MSSQLServer
        ' convertType takes the source type, the type name and the target type; an MSSQLServer
        ' source maps to both the plain and the _NET target and gives the same name.
        Assert.Equal("varchar", xConverter.convertType(eMSSQL, "varchar", eMSSQL))
        Assert.Equal("varchar", xConverter.convertType(eMSSQL, "varchar", rdAdoDB.rdDatabaseType.MSSQLServer_NET))
        ' Nothing comes back, not an exception, for an unknown name, a non-MSSQL source or a
        ' non-MSSQL target.
        Assert.Null(xConverter.convertType(eMSSQL, "nosuchtype", eMSSQL))
        Assert.Null(xConverter.convertType(rdAdoDB.rdDatabaseType.mysql, "varchar", eMSSQL))
        Assert.Null(xConverter.convertType(eMSSQL, "varchar", rdAdoDB.rdDatabaseType.Oracle))
    End Sub

    <Fact>
    Public Sub PrepDataQuotesByType()
        Dim xQuery As New rdAdoDB.rdQuery
        ' Numbers stay unquoted, a string is quoted with its inner quote doubled, bytes become 0x
        ' and two hex digits each (0, 255, 16 give 00FF10), and DBNull becomes NULL.
        Assert.Equal("42", xQuery.prepData(42))
        Assert.Equal("2.5", xQuery.prepData(2.5))
        Assert.Equal("'it''s'", xQuery.prepData("it's"))
        Assert.Equal("0x00FF10", xQuery.prepData(New Byte() {0, 255, 16}))
        Assert.Equal("NULL", xQuery.prepData(DBNull.Value))
        ' The date is formatted under a culture with a different date pattern to show that
        ' prepData uses a fixed year-month-day layout; the Finally block puts the thread's culture
        ' back for later tests.
        Dim xCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal("'2024-01-31 13:05:00'", xQuery.prepData(New Date(2024, 1, 31, 13, 5, 0)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = xCulture
        End Try
    End Sub

    <Fact>
    Public Sub DBConnStartsANewTransactionAfterACloseOrAFailedCommit()
        Dim sConnect As String = SQLiteFile(Path.Combine(NewWorkDir(), "rdDataManager.mdb"))
        Dim xConn As New rdAdoDB.rdDBConn
        Dim xQuery As New rdAdoDB.rdQuery
        Assert.True(xConn.open(sConnect, rdAdoDB.rdDatabaseType.UNKNOWN))
        ' This transaction is left open by close; the second open must still let beginTransaction
        ' return True, so close has to drop it.
        xConn.beginTransaction()
        xConn.close()
        Assert.True(xConn.open(sConnect, rdAdoDB.rdDatabaseType.UNKNOWN))
        Assert.True(xConn.beginTransaction())
        xQuery.executeAction(xConn, "INSERT INTO tbl_scripts VALUES ('kept', 1, 'Remark', '')")
        Assert.True(xConn.commitTransaction())
        ' A commit that fails leaves no transaction behind either.
        xConn.beginTransaction()
        ' Committing the underlying transaction directly makes the wrapper's own commit fail, and
        ' the wrapper must still clear it so the next begin succeeds.
        xConn.dbTransaction.Commit()
        Assert.False(xConn.commitTransaction())
        Assert.True(xConn.beginTransaction())
        xQuery.executeAction(xConn, "INSERT INTO tbl_scripts VALUES ('gone', 1, 'Remark', '')")
        ' The rollback removes the row inserted after the begin, so only the committed row is left
        ' in the final read.
        Assert.True(xConn.rollbackTransaction())
        xConn.close()
        Assert.Equal({"kept"}, Rows(sConnect, "SELECT script_name FROM tbl_scripts"))
    End Sub

End Class
