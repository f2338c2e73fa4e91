' The parts that need no database: the log file, the type converter and prepData.
Public Class CoreTests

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
        Assert.Matches("^\S.* - .* = first$", sLines(0))
        Assert.EndsWith(" = second", sLines(1))
    End Sub

    <Fact>
    Public Sub ConvertTypeMapsMSSqlNamesOnly()
        Dim xConverter As New rdDataScript.rdDBTypeConverter
        Dim eMSSQL As rdAdoDB.rdDatabaseType = rdAdoDB.rdDatabaseType.MSSQLServer
        Assert.Equal("varchar", xConverter.convertType(eMSSQL, "varchar", eMSSQL))
        Assert.Null(xConverter.convertType(eMSSQL, "nosuchtype", eMSSQL))
        Assert.Null(xConverter.convertType(rdAdoDB.rdDatabaseType.mysql, "varchar", eMSSQL))
        Assert.Null(xConverter.convertType(eMSSQL, "varchar", rdAdoDB.rdDatabaseType.Oracle))
    End Sub

    <Fact>
    Public Sub PrepDataQuotesByType()
        Dim xQuery As New rdAdoDB.rdQuery
        Assert.Equal("42", xQuery.prepData(42))
        Assert.Equal("2.5", xQuery.prepData(2.5))
        Assert.Equal("'it''s'", xQuery.prepData("it's"))
        Assert.Equal("0x00FF10", xQuery.prepData(New Byte() {0, 255, 16}))
    End Sub

End Class
