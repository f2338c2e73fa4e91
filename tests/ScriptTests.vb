' Every script command, run by the editor's Execute button (processScript) on a loaded script,
' against MariaDB through ODBC and the OleDb/Jet stand-in.
Imports System.Windows.Forms

Public Class ScriptTests

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own working
    ''' directory, which NewWorkDir also makes current. Field initializers run in declaration order,
    ''' so m_sDir is set before the editor below is pointed at it.
    ''' </summary>
    Private ReadOnly m_sDir As String = NewWorkDir()
    Private ReadOnly m_xEdit As rdDataScript.rdDataScript = NewEditor(m_sDir)
    ''' <summary>
    ''' StoreScript splits each step at its first "|". This step's script binds the variable m to
    ''' MariaDB under the type code MYSQL.
    ''' </summary>
    Private Const Connect As String = "Connect|m, MYSQL, " & MariaDB

    ''' <summary>
    ''' Stores and loads the script, runs it with Execute answering its dialogs, and returns the
    ''' last progress message.
    ''' </summary>
    Private Function execute(ByVal xAnswers As DialogAnswerer, ByVal sName As String, ParamArray sSteps() As String) As String
        ' With no steps, nothing new is stored and the script already stored under that name runs
        ' again. The second runs in the Goto and copy tests rely on this.
        If sSteps.Length > 0 Then StoreScript(m_sDir, sName, sSteps)
        Assert.True(m_xEdit.loadScript(sName))
        ' Toolbar button 14 is Execute. Any dialog the run opens is answered by xAnswers, whose
        ' timer ticks on this thread while the modal loop pumps messages.
        ClickTool(m_xEdit, 14)
        ' This is the last progress message. After a successful run it is "Done executing script";
        ' after a failed step it is "Closing all open connections".
        Return m_xEdit.tbMsg.Text
    End Function

    <Fact>
    Public Sub RunsSqlInTransactionsBetweenConnectAndDisconnect()
        ' The script's CREATE TABLE would fail on a table left by an earlier run.
        Exec(MariaDB, "DROP TABLE IF EXISTS t_tx")
        Using xAnswers As New DialogAnswerer(DialogResult.OK)
            ' Row 1 is inserted and then rolled back, while row 2 is committed. That is why the
            ' final query sees only "2|kept".
            Assert.Equal("Done executing script", execute(xAnswers, "s", Connect,
                "SQL|m, CREATE TABLE t_tx (id INT, name VARCHAR(20))",
                "Begin Transaction|m", "SQL|m, INSERT INTO t_tx VALUES (1, 'gone')", "Rollback Transaction|m",
                "Begin Transaction|m", "SQL|m, INSERT INTO t_tx VALUES (2, 'kept')", "Commit Transaction|m",
                "Disconnect|m", "Message|done, all"))
            ' The Message step is the only one that opens a dialog, and its whole script, comma
            ' included, becomes the text.
            Assert.Equal({"done, all"}, xAnswers.Shown)
        End Using
        Assert.Equal({"2|kept"}, Rows(MariaDB, "SELECT * FROM t_tx"))
    End Sub

    <Fact>
    Public Sub GotoAndPromptRunTheirTargetStepNext()
        Using xAnswers As New DialogAnswerer(DialogResult.Yes, DialogResult.OK)
            ' Goto|3 skips "skipped". The prompt answered Yes takes its first target, step 5, so
            ' only two dialogs appear.
            execute(xAnswers, "s", "Goto|3", "Message|skipped", "Prompt|Go on?, 5, 4", "Message|no", "Message|yes")
            Assert.Equal({"Go on?", "yes"}, xAnswers.Shown)
        End Using
        Using xAnswers As New DialogAnswerer(DialogResult.No, DialogResult.OK, DialogResult.OK)
            ' The answer No takes the second target, step 4, and the run then continues into step
            ' 5.
            execute(xAnswers, "s")
            Assert.Equal({"Go on?", "no", "yes"}, xAnswers.Shown)
        End Using
        ' A jump back from the last step is taken too; here it leads to a step that fails.
        Using xAnswers As New DialogAnswerer(DialogResult.Yes, DialogResult.OK)
            ' Yes jumps back to step 2, which uses the unopened variable x. Its error dialog gets
            ' the OK, and the run stops there rather than looping.
            execute(xAnswers, "back", "Goto|3", "SQL|x, SELECT 1", "Prompt|Back?, 2, 3")
            Assert.Equal({"Back?", "There is no open connection named: x"}, xAnswers.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub OutXmlWritesTheRowsAndTheirSchema()
        Exec(MariaDB, "DROP TABLE IF EXISTS t_xml")
        Exec(MariaDB, "CREATE TABLE t_xml (id INT, name VARCHAR(20))")
        Exec(MariaDB, "INSERT INTO t_xml VALUES (1, 'a'), (2, 'b')")
        Dim sFile As String = Path.Combine(m_sDir, "t_xml.xml")
        ' No answers are given, so any dialog would be cancelled; none is expected.
        Using xAnswers As New DialogAnswerer()
            Assert.Equal("Done executing script", execute(xAnswers, "s", Connect, "Out XML|m, t_xml, " & sFile, "Disconnect|m"))
        End Using
        Dim xData As New Data.DataSet
        ' The schema is read before the data, so the columns take the written types. The Integer
        ' check below therefore tests the .xsd file.
        xData.ReadXmlSchema(sFile & ".xsd")
        xData.ReadXml(sFile)
        Assert.Equal(GetType(Integer), xData.Tables("t_xml").Columns("id").DataType)
        Assert.Equal({"1|a", "2|b"}, xData.Tables("t_xml").Rows.Cast(Of Data.DataRow)().Select(Function(r) r(0) & "|" & r(1)))
    End Sub

    <Fact>
    Public Sub CreatesAndDropsDatabasesAndTables()
        Exec(MariaDB, "DROP DATABASE IF EXISTS rd_newdb")
        ' The same step is used twice: the first creates the table and the second finds it.
        Dim sCreate As String = "Create Table|m, rd_newdb.t_ct, CREATE TABLE rd_newdb.t_ct (id INT, v VARCHAR(10))"
        Using xAnswers As New DialogAnswerer()
            ' The second Create Table finds the table and skips it.
            Assert.Equal("Done executing script", execute(xAnswers, "make", Connect, "Create Database|m, rd_newdb",
                sCreate, "SQL|m, INSERT INTO rd_newdb.t_ct VALUES (1, 'x')", sCreate, "Disconnect|m"))
            Assert.Equal({"1|x"}, Rows(MariaDB, "SELECT * FROM rd_newdb.t_ct"))
            ' Dropping a table that is gone counts as done.
            Assert.Equal("Done executing script", execute(xAnswers, "drop", Connect, "Drop Table|m, rd_newdb.t_ct",
                "Drop Table|m, rd_newdb.t_ct", "Drop Database|m, rd_newdb", "Disconnect|m"))
            ' Shown collects dialogs from both runs, so an empty list means neither run showed
            ' one.
            Assert.Empty(xAnswers.Shown)
        End Using
        Assert.Empty(Rows(MariaDB, "SHOW DATABASES LIKE 'rd_newdb'"))
    End Sub

    <Fact>
    Public Sub CopiesTableDataToTheAccessStandInAndBack()
        Exec(MariaDB, "DROP TABLE IF EXISTS t_copy")
        Exec(MariaDB, "CREATE TABLE t_copy (id INT, name VARCHAR(20), price DOUBLE)")
        ' The doubled quote stores O'Brien. This checks that a quote inside text survives both
        ' copies.
        Exec(MariaDB, "INSERT INTO t_copy VALUES (1, 'O''Brien', 2.5), (2, 'plain', 10)")
        Dim sAccess As String = m_sDir & "\copy.mdb"
        Dim sSteps() As String = {Connect, "Connect|a, MSACCESS, " & JetConnectString(sAccess),
            "Create Table|a, t_copy, CREATE TABLE t_copy (id INTEGER, name VARCHAR(20), price DOUBLE)",
            "Copy Table Data|m, t_copy, a", "SQL|m, DELETE FROM t_copy", "Copy Table Data|a, t_copy, m",
            "Disconnect|a", "Disconnect|m"}
        Dim sRows() As String = {"1|O'Brien|2.5", "2|plain|10"}
        Using xAnswers As New DialogAnswerer(DialogResult.Yes)
            Assert.Equal("Done executing script", execute(xAnswers, "s", sSteps))
            ' NoCreat=1 makes the read fail unless the run left copy.mdb behind.
            Assert.Equal(sRows, Rows(SQLiteFile(Path.Combine(m_sDir, "copy.mdb")), "SELECT * FROM t_copy"))
            ' Again: the file exists, and Yes to the overwrite question starts from the empty template.
            Assert.Equal("Done executing script", execute(xAnswers, "s"))
            Assert.Equal({"The file already exists. Do you want to overwrite it?"}, xAnswers.Shown)
        End Using
        ' The data came back to MariaDB after the DELETE. ORDER BY id fixes the order for the
        ' comparison.
        Assert.Equal(sRows, Rows(MariaDB, "SELECT * FROM t_copy ORDER BY id"))
    End Sub

    <Fact>
    Public Sub AFailingStepStopsTheRunAndExecuteRollsBack()
        Exec(MariaDB, "DROP TABLE IF EXISTS t_fail")
        Exec(MariaDB, "CREATE TABLE t_fail (id INT)")
        Using xAnswers As New DialogAnswerer(DialogResult.OK)
            ' The fourth step fails, its error dialog gets the OK, and Execute rolls back and
            ' closes the connection. "not reached" is never shown.
            Assert.Equal("Closing all open connections", execute(xAnswers, "s", Connect, "Begin Transaction|m",
                "SQL|m, INSERT INTO t_fail VALUES (1)", "SQL|m, INSERT INTO no_such_table VALUES (1)", "Message|not reached"))
            Assert.Equal(1, xAnswers.Shown.Count)
            Assert.StartsWith("Database error: ", xAnswers.Shown(0))
        End Using
        ' Row 1 was inserted inside the open transaction, so the rollback removed it.
        Assert.Empty(Rows(MariaDB, "SELECT * FROM t_fail"))
        ' With no run yet there is nothing to roll back or close.
        Dim xLoader As New rdDataScript.rdScriptLoader
        Assert.True(xLoader.rollbackOpenTrans())
        Assert.True(xLoader.closeOpenConnections())
    End Sub

    <Fact>
    Public Sub ConnectFailsOnAnUnknownCodeAVariableInUseAndAMissingServer()
        ' Each of the three runs shows one error dialog, so each gets one OK.
        Using xAnswers As New DialogAnswerer(DialogResult.OK, DialogResult.OK, DialogResult.OK)
            execute(xAnswers, "code", "Connect|x, NOSUCH, Driver=none")
            execute(xAnswers, "twice", Connect, Connect)
            ' With a two-second timeout, the missing server fails quickly.
            execute(xAnswers, "mssql", "Connect|s, MSSQL, Server=localhost;Database=master;User Id=sa;Password=none;Connect Timeout=2")
            Assert.Equal({"Unknown database type code: NOSUCH", "The connection variable is already in use: m",
                "Unable to connect to the database."}, xAnswers.Shown)
        End Using
    End Sub

End Class
