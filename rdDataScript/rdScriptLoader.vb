Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

''' <summary>
''' Holds one loaded script as ordered steps, the list of saved script names and the connections
''' opened during a run. It executes the steps in order, showing errors in message boxes.
''' </summary>
Public Class rdScriptLoader


    ''' <summary>
    ''' Raised with progress text at the start and end of a run, for each step, and for each row
    ''' copied or read.
    ''' </summary>
    Public Event messageAvailable(ByVal sMessage As String)
    ''' <summary>
    ''' Raised with the 1-based position of each step just before it executes.
    ''' </summary>
    Public Event scriptStepDisplayed(ByVal iScriptStep As Integer)

    ''' <summary>
    ''' The keys are the script names themselves, so each name can appear only once.
    ''' </summary>
    Private m_sScriptList As New Collection 'A list of the names of the scripts
    ''' <summary>
    ''' A 1-based Collection of rdScriptStep. The position, not the stored step number, is what
    ''' processScript, Goto and Prompt use.
    ''' </summary>
    Private m_sScriptSteps As New Collection 'A list of the script step for the loaded script
    Private m_sScriptName As String 'the script currently displayed
    ''' <summary>
    ''' Has 17 slots (0 to 16), of which only 0 to 15 are filled. Saved scripts store this command
    ''' text, so changing an entry makes steps saved with the old text stop matching in
    ''' processScript.
    ''' </summary>
    Private m_sScriptCommandList(rdScriptCommands.rdNumCommands) As String 'the commands in the script
    Friend m_xErrorManager As System.Resources.ResourceManager

    'A list of open database connections
    Private m_xConnList As New Collection 'The list of open connections
    ''' <summary>
    ''' Once True, every Begin, Commit and Rollback step returns success without touching any
    ''' connection.
    ''' </summary>
    Private m_bIgnoreTransactionSteps As Boolean 'sets whether transactions will be processed
    ''' <summary>
    ''' 0 means no pending jump. Otherwise it holds the 1-based position to run next.
    ''' </summary>
    Private m_iNextStep As Integer 'a step index value set by the prompt command to set the next step to execute

    'contains the codes used to access the database types.
    Private m_sDatabaseTypeCode() As String ' As rdDatabaseType

    ' ********************************************************************************
    ' custom class definitions
    Public ReadOnly Property scriptName() As String
        Get
            scriptName = m_sScriptName
        End Get
    End Property
    ' These are the values contained in the property DatabaseCodes
    ' are:
    '       codes = MSACCESS
    '       MSSQL
    '       MSSQL65
    '       MYSQL
    '       ORACLE

    Default Public ReadOnly Property DatabaseCodes(ByVal iIndex As rdAdoDB.rdDatabaseType) As String
        Get
            ' Indexes the code array directly by enum value. Slots 0, 9 and 10 hold Nothing, and
            ' values above 10 raise IndexOutOfRangeException.
            DatabaseCodes = m_sDatabaseTypeCode(iIndex)
        End Get
    End Property

    ''' <summary>
    ''' Returns the live collection. loadScriptList empties and refills this same object, so a
    ''' holder of the reference sees the new names.
    ''' </summary>
    Public ReadOnly Property scriptList() As Collection
        Get
            scriptList = m_sScriptList
        End Get
    End Property

    Public ReadOnly Property scriptSteps() As Collection
        Get
            scriptSteps = m_sScriptSteps
        End Get
    End Property

    Public ReadOnly Property scriptCommands(ByVal iIndex As Integer) As String
        Get
            ' Out-of-range indexes return Nothing, and so does index 16, which is never filled.
            If iIndex < 0 Or iIndex >= m_sScriptCommandList.Length Then
                scriptCommands = Nothing
            Else
                scriptCommands = (m_sScriptCommandList(iIndex))
            End If
        End Get
    End Property
    ' ********************************************************************************

    Public Sub New()

        MyBase.New()

        ' processScript and each processStep function select commands by these indexes, so the
        ' index of each command text must stay fixed.
        m_sScriptCommandList(rdScriptCommands.rdRemark) = "Remark"
        m_sScriptCommandList(rdScriptCommands.rdDBConnect) = "Connect"
        m_sScriptCommandList(rdScriptCommands.rdDBDisconnect) = "Disconnect"
        m_sScriptCommandList(rdScriptCommands.rdSQL) = "SQL"
        m_sScriptCommandList(rdScriptCommands.rdBeginTrans) = "Begin Transaction"
        m_sScriptCommandList(rdScriptCommands.rdCommitTrans) = "Commit Transaction"
        m_sScriptCommandList(rdScriptCommands.rdRollbackTrans) = "Rollback Transaction"
        m_sScriptCommandList(rdScriptCommands.rdGoto) = "Goto"
        m_sScriptCommandList(rdScriptCommands.rdPrompt) = "Prompt"
        m_sScriptCommandList(rdScriptCommands.rdMessage) = "Message"
        m_sScriptCommandList(rdScriptCommands.rdOutXML) = "Out XML"
        m_sScriptCommandList(rdScriptCommands.rdCreateDatabase) = "Create Database"
        m_sScriptCommandList(rdScriptCommands.rdDropDatabase) = "Drop Database"
        m_sScriptCommandList(rdScriptCommands.rdCreateTable) = "Create Table"
        m_sScriptCommandList(rdScriptCommands.rdDropTable) = "Drop Table"
        m_sScriptCommandList(rdScriptCommands.rdCopyTableData) = "Copy Table Data"

        ' Gives 11 slots (0 to 10). DatabaseCodes relies on slot numbers equalling the
        ' rdDatabaseType values.
        ReDim m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.numEntries)
        ' Define the codes that represent the database types
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.MSAccess) = "MSACCESS"  ' (Microsoft Access Database )
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.MSSQLServer) = "MSSQL"  ' (Microsoft SQL Server 7.0+ Database )
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.MSSQLServer65) = "MSSQL65"   ' (Microsoft SQL Server 6.5 Database )
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.mysql) = "MYSQL"    ' MySQL database
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.Oracle) = "ORACLE"
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.Sybase) = "SYBASE"
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.MSSQLServer_NET) = "Unknown SQL Server.NET Provider"
        m_sDatabaseTypeCode(rdAdoDB.rdDatabaseType.OLEDB) = "OLEDBProvider"

        ' Every error and prompt text is looked up from this resource by keys such as "ERROR_100".
        m_xErrorManager = New System.Resources.ResourceManager("rdDataScript.errorMessages.us", Me.GetType().Assembly)

    End Sub
    ' Reset the class
    Private Function resetScript() As Boolean
        ' Clears the steps and closes every listed connection. Only importScript calls this, and
        ' it ignores the Boolean result.
        Dim iIndex As Integer

        ' Reset the step list
        m_sScriptSteps = New Collection
        ' reset the connection list
        If IsNothing(m_xConnList) = False Then
            For iIndex = 1 To m_xConnList.Count
                Try
                    ' Close is late-bound under Option Strict Off. Any failure is ignored so that
                    ' the rest of the connections still get closed.
                    m_xConnList.Item(iIndex).close()
                Catch xException As Exception
                    ' if it can't be closed - probably was already closed.
                End Try
            Next iIndex
        End If
        ' After the reset the connection list is empty, so earlier variable names no longer
        ' resolve.
        m_xConnList = New Collection
        m_bIgnoreTransactionSteps = False
        m_iNextStep = 0

    End Function
    ' Save the script to the database
    Public Function saveScript(ByVal xConn As rdAdoDB.rdDBConn, ByVal sScriptName As String) As Boolean

        ' Replaces all stored rows for the name with the loaded steps: one DELETE, then one INSERT
        ' per step, all inside one transaction on xConn.
        Dim iIndex As Integer
        Dim sSQL As String
        Dim xQuery As rdAdoDB.rdQuery
        Dim bRet As Boolean

        Dim xScriptStep As rdScriptStep


        ' Check to make sure we have something to save
        If m_sScriptSteps.Count < 1 Then
            ' An empty step list returns before the transaction starts, so the rows already stored
            ' for the name are left untouched.
            Return False
        End If

        ' open transaction and delete the current set of steps for this script
        ' if the script does not exist, this will do nothing
        xConn.beginTransaction()
        ' Single quotes are doubled for the SQL literal, so a name such as it's is sent as
        ' 'it''s'.
        sSQL = "DELETE FROM tbl_scripts WHERE script_name = '" & Replace(sScriptName, "'", "''") & "'"
        xQuery = New rdAdoDB.rdQuery
        bRet = xQuery.executeAction(xConn, sSQL)
        If bRet = False Then
            xConn.rollbackTransaction()
            Return False
        End If

        ' loop through the steps inthe collection to save those steps
        ' The scriptStep class is an inner class. For now, this is the only class
        ' that accesses those members directly.
        For iIndex = 1 To m_sScriptSteps.Count
            xScriptStep = m_sScriptSteps.Item(iIndex)
            sSQL = "INSERT INTO tbl_scripts(script_name, step, command, script) VALUES ("
            sSQL = sSQL & "'" & Replace(sScriptName, "'", "''") & "', "
            ' The value written is the number held in the step, not its position in the
            ' collection.
            sSQL = sSQL & "" & xQuery.fixQuote(CStr(xScriptStep.m_iStepNum)) & ", "
            sSQL = sSQL & "'" & xQuery.fixQuote(xScriptStep.m_sCommand) & "', "
            sSQL = sSQL & "'" & xQuery.fixQuote(xScriptStep.m_sScript) & "') "
            bRet = xQuery.executeAction(xConn, sSQL)
            If bRet = False Then
                xConn.rollbackTransaction()
                Return False
            End If
        Next iIndex
        xConn.commitTransaction()

        saveScript = True

    End Function
    ' Delete a script from the database
    Public Function deleteScript(ByVal xconn As rdAdoDB.rdDBConn, ByVal sScriptName As String) As Boolean
        Dim sSQL As String
        Dim xQuery As rdAdoDB.rdQuery
        Dim bRet As Boolean

        ' Removes every row stored under the name. A name with no rows still succeeds.
        sSQL = "DELETE FROM tbl_scripts WHERE script_name = '" & Replace(sScriptName, "'", "''") & "'"
        xQuery = New rdAdoDB.rdQuery
        bRet = xQuery.executeAction(xconn, sSQL)
        If bRet = False Then
            deleteScript = False
            Exit Function
        End If

        ' the script was deleted. Now reload the script list
        bRet = loadScriptList(xconn)
        ' The result of the reload is not checked; success reflects only the DELETE.
        deleteScript = True

    End Function
    ' Create a new script start it off with a remark
    Public Function createNewScript(ByVal xConn As rdAdoDB.rdDBConn, ByVal sScriptName As String) As Boolean

        Dim sSQL As String
        Dim xQuery As rdAdoDB.rdQuery


        ' The new script is one row, step 1, with command 'REM' and the text "New Script: "
        ' followed by the name. 'REM' matches no entry in m_sScriptCommandList, so a run passes
        ' over it.
        sSQL = "INSERT INTO tbl_scripts(script_name, step, command, script) VALUES ('" & Replace(sScriptName, "'", "''") & "', 1, 'REM', 'New Script: " & Replace(sScriptName, "'", "''") & "')"

        ' A name already in the list is refused before anything is stored.
        If m_sScriptList.Contains(sScriptName) Then
            createNewScript = False
            Exit Function
        End If
        ' The name is added to m_sScriptList only after the insert succeeds.
        xQuery = New rdAdoDB.rdQuery
        If (xQuery.executeAction(xConn, sSQL) = False) Then
            createNewScript = False
            Exit Function
        End If

        ' add the new script to the list of scripts
        m_sScriptList.Add(sScriptName, sScriptName)
        createNewScript = True

    End Function
    'Load a script into the array
    Public Function loadScript(ByVal xConn As rdAdoDB.rdDBConn, ByVal sScriptName As String) As Boolean

        ' The steps are cleared before the query runs, so a name with no rows leaves an empty
        ' script.
        m_sScriptSteps = New Collection

        Dim sSQL As String
        Dim xRecordset As Object
        Dim xQuery As rdAdoDB.rdQuery
        Dim xSchema As rdAdoDB.rdQuerySchema
        Dim xscriptStep As rdScriptStep ' An instance of the = scriptStep class
        Dim bRet As Boolean

        'Set the name of the script
        m_sScriptName = sScriptName

        ' ORDER BY step makes collection position follow the stored step order, but gaps are not
        ' kept. Stored steps 1, 3 and 7 become positions 1, 2 and 3. processScript, Goto and
        ' Prompt all address steps by position, not by stored number.
        sSQL = "SELECT * FROM tbl_scripts WHERE script_name = '" & Replace(sScriptName, "'", "''") & "' ORDER BY step"

        xQuery = New rdAdoDB.rdQuery
        xQuery.execute(xConn, sSQL, xRecordset, xSchema)

        bRet = xRecordset.Read
        If bRet = True Then
            ' as scripts are found, add them to the script list
            Do While (bRet = True)
                ' get a new instance of scriptstep
                xscriptStep = New rdScriptStep
                ' Columns are read by position 1 to 3 of SELECT *. This relies on tbl_scripts
                ' keeping the column order script_name, step, command, script used by the INSERT
                ' statements.
                xscriptStep.m_iStepNum = xRecordset(xSchema.getColumnName(1))
                xscriptStep.m_sCommand = xRecordset(xSchema.getColumnName(2))
                xscriptStep.m_sScript = xRecordset(xSchema.getColumnName(3))
                scriptSteps.Add(xscriptStep)
                bRet = xRecordset.Read
            Loop
            xRecordset.Close()
        Else
            ' no records means no data, so just exist
            xRecordset.Close()
            Exit Function
        End If

        ' True only when at least one row was found. No rows returns False, with m_sScriptName
        ' already set to the new name.
        loadScript = True

    End Function
    ' load the list of all script names
    ' the database data is maintained in the script which passes the data to us
    Public Function loadScriptList(ByVal xConn As rdAdoDB.rdDBConn) As Boolean

        Dim sSQL As String
        Dim xRecordset As Object
        Dim xQuery As rdAdoDB.rdQuery
        Dim xSchema As rdAdoDB.rdQuerySchema
        Dim bRet As Boolean
        Dim iColCount As Integer 'Column Counter

        ' DISTINCT keeps names unique, which the collection keys require.
        sSQL = "SELECT DISTINCT script_name FROM tbl_scripts ORDER BY script_name"

        xQuery = New rdAdoDB.rdQuery
        xQuery.execute(xConn, sSQL, xRecordset, xSchema)

        iColCount = xSchema.getNumCols

        bRet = xRecordset.read
        If bRet = True Then
            ' The list is emptied in place rather than replaced, so references handed out by
            ' scriptList stay current.
            Do While scriptList.Count > 0
                scriptList.Remove(1)
            Loop
            ' as scripts are found, add them to the script list
            Do While (bRet = True)
                ' The name doubles as its own key.
                scriptList.Add(xRecordset(0), CStr(xRecordset(0)))
                bRet = xRecordset.Read
            Loop
            xRecordset.Close()
        Else
            xRecordset.Close()
            Do While scriptList.Count > 0
                scriptList.Remove(1)
            Loop
            ' no data so go back
            loadScriptList = True
            Exit Function
        End If

        loadScriptList = True

    End Function
    ' Save the new information in place of the old information.
    Public Function updateScriptStep(ByVal iScriptStep As Integer, ByVal xNewStep As rdScriptStep) As Boolean

        ' A new object is stored, so later changes to xNewStep do not reach the script.
        Dim xTempStep As New rdScriptStep

        'Basic error trapping.
        If iScriptStep < 1 Or iScriptStep > m_sScriptSteps.Count Then
            updateScriptStep = False
            Exit Function
        End If

        ' The step is renumbered to its position, and saveScript writes this number.
        xTempStep.m_iStepNum = iScriptStep
        xTempStep.m_sCommand = xNewStep.m_sCommand
        xTempStep.m_sScript = xNewStep.m_sScript
        ' Replaces the step in place without shifting the others. The new item is inserted
        ' directly after the old one, and then the old one is removed. For example, with 5 steps
        ' and iScriptStep = 3, Add puts the new item at position 4 (count 6), and Remove(3) moves
        ' it back to position 3 (count 5). Removing first would put the item at the wrong
        ' position.
        m_sScriptSteps.Add(xTempStep, , , iScriptStep)
        m_sScriptSteps.Remove(iScriptStep)

        updateScriptStep = True

    End Function
    ' Save the new information in place of the old information.
    Public Function updateScriptStep(ByVal iScriptStep As Integer, ByVal sCommand As String, ByVal sScriptStep As String) As Boolean
        Dim xTempStep As rdScriptStep

        ' Basic error trapping
        If iScriptStep < 1 Or iScriptStep > m_sScriptSteps.Count Then
            updateScriptStep = False
            Exit Function
        End If
        ' The existing object is changed in place, so anyone holding a reference to it sees the
        ' new values.
        xTempStep = CType(m_sScriptSteps.Item(iScriptStep), rdScriptStep)
        xTempStep.m_iStepNum = iScriptStep
        xTempStep.m_sCommand = sCommand
        xTempStep.m_sScript = sScriptStep

        updateScriptStep = True

    End Function
    ' close any database connections that might be open.
    Public Function closeOpenConnections() As Boolean

        Dim iIndex As Integer
        Dim xConn As rdAdoDB.rdDBConn 'a local variable

        ' The connections are closed but stay listed in m_xConnList.
        For iIndex = 1 To m_xConnList.Count
            xConn = m_xConnList.Item(iIndex)
            xConn.close()
            xConn = Nothing
        Next iIndex

        closeOpenConnections = True

    End Function
    ' Rollback all open connections with open transactions.
    Public Function rollbackOpenTrans() As Boolean

        Dim iIndex As Integer
        Dim xConn As rdAdoDB.rdDBConn 'a local variable
        Dim oTrans As Object

        For iIndex = 1 To m_xConnList.Count
            xConn = m_xConnList.Item(iIndex)
            ' Only connections with a transaction object get a rollback; the rest are left alone.
            oTrans = xConn.dbTransaction
            If Not (oTrans Is Nothing) Then
                xConn.rollbackTransaction()
            End If
        Next iIndex

        rollbackOpenTrans = True

    End Function
    ' Look in m_xConnList for a definition for this database
    ' by scriptname. if not found. 
    ' return nothing
    ' otherwise return database object
    Private Function getDBConnection(ByVal sDBName As String) As rdAdoDB.rdDBConn

        Try
            ' Collection keys are compared without regard to case, so "DB1" and "db1" find the
            ' same connection. A missing key raises ArgumentException, which is caught below.
            getDBConnection = m_xConnList.Item(sDBName)
            If IsNothing(getDBConnection) = True Then
                getDBConnection = Nothing
            End If
        Catch xException As ArgumentException
            ' they key was not found in the collection
            getDBConnection = Nothing
        End Try

    End Function

    ' Parse out two elements in the array and deliver them to calling routine
    Private Function parseOut2(ByVal iStepNum As Integer, ByRef sFirst As String, ByRef sSecond As String) As Boolean

        Dim iLoc As Integer
        Dim xStep As rdScriptStep
        Dim sLine As String

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            ' Callers also show ERROR_115 on failure, so a bad step shows two messages.
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            parseOut2 = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        sLine = xStep.m_sScript

        ' Splits only at the first comma, so the second value keeps any later commas. For example,
        ' "db1, UPDATE t SET a = 1, b = 2" gives "db1" and "UPDATE t SET a = 1, b = 2". This is
        ' what allows SQL steps to contain commas.
        iLoc = sLine.IndexOf(",") 'find first separator
        If iLoc = -1 Then
            sFirst = Nothing
            sSecond = Nothing
            MessageBox.Show(m_xErrorManager.GetString("ERROR_110"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            parseOut2 = False
            Exit Function
        Else
            ' get the database name and table names
            ' step One: First value is the connection object reference
            sFirst = Trim(sLine.Substring(0, iLoc))
            sSecond = Trim(sLine.Substring(iLoc + 1))
        End If


        parseOut2 = True

    End Function

    ' Parse out three elements in the array and deliver them to calling routine
    Private Function parseOut3(ByVal iStepNum As Integer, ByRef sFirst As String, ByRef sSecond As String, ByRef sThird As String) As Boolean

        Dim iLoc As Integer
        Dim iLoc2 As Integer
        Dim xStep As rdScriptStep
        Dim sLine As String

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            parseOut3 = False
            Exit Function
        End If

        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        sLine = xStep.m_sScript

        ' The first two commas end the first and second values, and the third value keeps
        ' everything after the second comma. For example, "db1, tbl_a, CREATE TABLE tbl_a (x INT,
        ' y INT)" gives "db1", "tbl_a" and "CREATE TABLE tbl_a (x INT, y INT)". Because of this,
        ' neither of the first two values can contain a comma.
        iLoc = sLine.IndexOf(",") 'find first separator
        If iLoc = -1 Then
            sFirst = Nothing
            sSecond = Nothing
            sThird = Nothing
            MessageBox.Show(m_xErrorManager.GetString("ERROR_110"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            parseOut3 = False
            Exit Function
        Else
            ' get the database name and table names
            ' step One: First value is the connection object reference
            sFirst = Trim(sLine.Substring(0, iLoc))

            ' The search starts after the first comma to find the second comma.
            iLoc2 = sLine.IndexOf(",", iLoc + 1) 'find Second separator
            If iLoc2 < 0 Then
                sFirst = Nothing
                sSecond = Nothing
                sThird = Nothing
                MessageBox.Show(m_xErrorManager.GetString("ERROR_110"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                parseOut3 = False
                Exit Function
            End If

            ' Step two: Database Name
            sSecond = Trim(sLine.Substring(iLoc + 1, iLoc2 - iLoc - 1))
            ' The third value keeps any further commas.
            sThird = Trim(sLine.Substring(iLoc2 + 1))
        End If


        parseOut3 = True

    End Function
    ' The method used to process the script
    Public Function processScript(ByVal xOutputBox As TextBox) As Boolean

        Dim iStep As Integer
        Dim xStep As rdScriptStep
        Dim bRet As Boolean

        RaiseEvent messageAvailable("Starting Script")

        If IsNothing(m_xConnList) = False Then
            m_xConnList = Nothing
            m_bIgnoreTransactionSteps = False
            m_iNextStep = 0
        End If

        ' Each run starts with no connections, transactions enabled and no pending jump, so no
        ' variable name from an earlier run resolves.
        m_xConnList = New Collection
        m_bIgnoreTransactionSteps = False
        m_iNextStep = 0
        ' Every exit path below restores the cursor before returning.
        Cursor.Current = Cursors.WaitCursor
        ' The upper bound is read once when the loop starts.
        For iStep = 1 To m_sScriptSteps.Count
            xStep = CType(m_sScriptSteps.Item(iStep), rdScriptStep)
            ' check to make sure that we have the definition for this command.
            RaiseEvent messageAvailable("Executing Step " & CStr(iStep))
            RaiseEvent scriptStepDisplayed(iStep)
            ' The command text of a step must equal one of the m_sScriptCommandList strings. Text
            ' that matches none of them, including the 'REM' written by createNewScript, has no
            ' Case here, so the step passes without any action.
            Select Case xStep.m_sCommand
                Case m_sScriptCommandList(rdScriptCommands.rdDBConnect) ' (DBCONN) Connect to a specified Database.
                    bRet = processStepDBCONN(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        ' Any step that returns False ends the run at once. Connections opened so
                        ' far stay open and stay in m_xConnList, and open transactions are neither
                        ' committed nor rolled back here. rollbackOpenTrans and
                        ' closeOpenConnections are separate public calls.
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdDBDisconnect) ' (DBDISCONNECT) disconnect from a connection
                    bRet = processStepDBDISCONNECT(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdRemark) ' (REM) This is a remark, do nothing
                    'Do nothing
                Case m_sScriptCommandList(rdScriptCommands.rdSQL) ' (SQL) process the SQL command
                    bRet = processStepSQL(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdBeginTrans) ' (BEGIN_TRANS) Start a transaction
                    bRet = processStepBEGIN_TRANS(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdCommitTrans) ' (COMMIT_TRANS) Commit the current transaction on a connection
                    bRet = processStepCOMMIT_TRANS(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdRollbackTrans) ' (ROLLBACK_TRANS) rollback a transaction
                    bRet = processStepROLLBACK_TRANS(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdGoto) ' (GOTO) Go to a specific step
                    bRet = processStepGOTO(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdPrompt) ' (PROMPT) Prompt the user to continue or jump ahead.
                    bRet = processStepPROMPT(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdMessage) ' (MESSAGE) Send a message to the user.
                    bRet = processStepMESSAGE(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdOutXML) ' (OUT_XML) Write a table to an XML file
                    bRet = processStepOUT_XML(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdCreateDatabase) ' (CREATE_DATABASE) Create a new database
                    bRet = processCREATE_DATABASE(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdDropDatabase) ' (DROP_DATABASE) drop a database
                    bRet = processDROP_DATABASE(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdCreateTable) ' (CREATE_TABLE) create a table in a database
                    bRet = processCREATE_TABLE(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdDropTable) ' (DROP_TABLE) drop a table in a database
                    bRet = processDROP_TABLE(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
                Case m_sScriptCommandList(rdScriptCommands.rdCopyTableData) ' (COPY_DATA) copy data from one database to another
                    bRet = processCOPY_DATA(iStep)
                    If bRet = False Then
                        Cursor.Current = Cursors.Default
                        RaiseEvent messageAvailable("An error occured in step " & CStr(iStep))
                        processScript = False
                        Exit Function
                    End If
            End Select
            ' Check to see if a step change has been made
            If m_iNextStep > 0 Then
                ' A jump takes effect at the end of the pass: Next adds one to this value, so the
                ' target step itself runs next. For example, a Goto at step 5 with target 2 runs
                ' step 2, then 3, and so on. This holds for a jump set by the last step too.
                iStep = m_iNextStep - 1
                m_iNextStep = 0
            End If
        Next iStep
        ' Reached only when every step returned True.
        Cursor.Current = Cursors.Default

        RaiseEvent messageAvailable("Done executing script")
        processScript = True


    End Function
    ' This function copies data from one table to another
    ' Step is defined as follows:
    '       source connection variable, table name, destination connection variable
    Private Function processCOPY_DATA(ByVal iStepNum As Integer) As Boolean

        Dim dbConnIn As String 'the source database name
        Dim dbConnOut As String 'the destination database name
        Dim sTableNameSrc As String 'The source table name
        Dim bRet As Boolean
        Dim xDBConnIn As rdAdoDB.rdDBConn
        Dim xDBConnOut As rdAdoDB.rdDBConn
        Dim iNumCols As Integer
        Dim iIndex As Integer

        Dim xDataSet As System.Data.DataSet
        Dim vTemp As Object
        Dim sColArray As String()
        Dim sTitleColumn As String
        Dim sColSkeleton As String
        Dim sColValue As String
        Dim iRowIdx As Long
        Dim vValue As Object
        Dim xQuery As rdAdoDB.rdQuery
        Dim xScriptStep As rdScriptStep
        Dim xDataTable As DataTable

        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCOPY_DATA = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdCopyTableData) Then
            processCOPY_DATA = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut3(iStepNum, dbConnIn, sTableNameSrc, dbConnOut)
        ' Fields are: source connection variable, table name, destination connection variable. For
        ' example, "src, customers, dst".
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCOPY_DATA = False
            Exit Function
        End If

        ' verify that the first connection exists.
        xDBConnIn = getDBConnection(dbConnIn)
        If xDBConnIn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConnIn, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCOPY_DATA = False
            Exit Function
        End If

        ' Verify that the second connection exists
        xDBConnOut = getDBConnection(dbConnOut)
        If xDBConnOut Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConnOut, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCOPY_DATA = False
            Exit Function
        End If

        ' the variables are set and the connections exist, read the source table
        xDataSet = New System.Data.DataSet
        ' The whole source table is read into memory before any insert runs. The table name is
        ' inserted into the SQL unquoted.
        vTemp = xDBConnIn.createDataAdapter("SELECT * FROM " & sTableNameSrc)

        vTemp.fill(xDataSet, sTableNameSrc)
        iNumCols = xDataSet.Tables(sTableNameSrc).Columns.Count
        ReDim sColArray(iNumCols)

        ' Create the insert SQL command :)
        For iIndex = 0 To iNumCols - 1 ' << That's -1 because the values start at 0, not 1 ;)
            sColArray(iIndex) = xDataSet.Tables(sTableNameSrc).Columns.Item(iIndex).ColumnName
        Next iIndex
        ' Rows are inserted into a table with the same name as the source table on the destination
        ' connection, so that table must already exist there with matching columns. For columns id
        ' and name, the statement reads "INSERT INTO t ( id , name )  VALUES ( <id value> , <name
        ' value> )".
        sTitleColumn = "INSERT INTO " & sTableNameSrc & " ( "
        sColSkeleton = " VALUES ( "
        For iIndex = 0 To iNumCols - 1
            sTitleColumn = sTitleColumn & sColArray(iIndex)
            sColSkeleton = sColSkeleton & "@" & sColArray(iIndex)
            If iIndex < (iNumCols - 1) Then
                sTitleColumn = sTitleColumn & " , "
                sColSkeleton = sColSkeleton & " , "
            End If
        Next iIndex
        sTitleColumn = sTitleColumn & " ) "
        sColSkeleton = sColSkeleton & " ) "

        ' Loop through the rows and add the data to the new database
        xDataTable = xDataSet.Tables(sTableNameSrc)
        xQuery = New rdAdoDB.rdQuery
        ' Added to write data to the table. 
        For iRowIdx = 0 To xDataTable.Rows.Count - 1
            ' The VALUES list is rebuilt for every row, and each row runs as its own statement. No
            ' transaction is opened here, so rows are grouped only if a Begin Transaction step was
            ' run on the destination connection.
            sColSkeleton = " VALUES ( "
            ' Fill in the data values....
            For iIndex = 0 To iNumCols - 1
                vValue = xDataTable.Rows.Item(iRowIdx).ItemArray(iIndex)
                ' How each value is written into the SQL text is decided by prepData.
                sColSkeleton = sColSkeleton & xQuery.prepData(vValue)
                If iIndex < iNumCols - 1 Then
                    sColSkeleton = sColSkeleton + " , "
                End If
            Next
            ' finish out the line and execute the command
            sColSkeleton = sColSkeleton & " )"
            sColValue = sTitleColumn & sColSkeleton
            Try
                bRet = xQuery.executeAction(xDBConnOut, sColValue)
                If bRet = False Then
                    MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    processCOPY_DATA = False
                    Exit Function
                End If
                ' One progress message is raised per row; the numbering starts at 1.
                RaiseEvent messageAvailable("Record " & CStr(iRowIdx + 1) & " was successfully added to the table.")
            Catch xSQLexception As System.Data.SqlClient.SqlException
                Debug.Write(xSQLexception.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processCOPY_DATA = False
                Exit Function
            Catch xOleException As System.Data.OleDb.OleDbException
                Debug.Write(xOleException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processCOPY_DATA = False
                Exit Function
            Catch xOdbcException As System.Data.Odbc.OdbcException
                Debug.Write(xOdbcException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processCOPY_DATA = False
                Exit Function
            End Try
        Next iRowIdx

        ' A source table with no rows inserts nothing and still succeeds.
        processCOPY_DATA = True

    End Function
    ' This function drops a table from a database
    Private Function processDROP_TABLE(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim dbConn As String
        Dim sTablename As String
        Dim bRet As Boolean
        Dim xDBconn As rdAdoDB.rdDBConn


        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_TABLE = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdDropTable) Then
            processDROP_TABLE = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut2(iStepNum, dbConn, sTablename)
        ' Fields are: connection variable, table name. For example, "dst, old_orders" drops
        ' old_orders on the connection named dst.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_TABLE = False
            Exit Function
        End If

        ' verify that the connection exists.
        xDBconn = getDBConnection(dbConn)
        ' An unknown connection variable fails the step before any SQL runs.
        If xDBconn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConn, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_TABLE = False
            Exit Function
        End If

        ' the variables are set and the connection exists, try dropping the table
        Dim xQuery As rdAdoDB.rdQuery

        Try
            xQuery = New rdAdoDB.rdQuery
            ' The table name is inserted into the SQL unquoted.
            bRet = xQuery.executeAction(xDBconn, "DROP TABLE " & sTablename)
            If bRet = False Then
                MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processDROP_TABLE = False
                Exit Function
            End If
            processDROP_TABLE = True
        Catch xSQlexception As System.Data.SqlClient.SqlException
            ' This provider error number is treated as success, so a script can drop a table that
            ' may already be gone without stopping.
            If xSQlexception.Number = 3701 Then
                processDROP_TABLE = True
                Exit Function
            Else
                Debug.Write(xSQlexception.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQlexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processDROP_TABLE = False
            End If
        Catch xOleException As System.Data.OleDb.OleDbException
            ' This OleDb error code is likewise treated as success, and any other OleDb error
            ' fails the step.
            If xOleException.ErrorCode = &H80040E37 Then
                processDROP_TABLE = True
                Exit Function
            Else
                Debug.Write(xOleException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processDROP_TABLE = False
            End If
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Dim iIndex As Integer
            iIndex = 0
            ' Only the first ODBC error is examined, because both branches leave the function. If
            ' the Errors collection is empty, the loop does not run and the function returns False
            ' without showing any message.
            Do While iIndex < xOdbcException.Errors.Count
                If xOdbcException.Errors.Item(iIndex).NativeError = 1051 Then
                    ' Table does not exist.
                    processDROP_TABLE = True
                    Exit Function
                Else
                    Debug.Write(xOdbcException.Errors.Item(iIndex).Message)
                    MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Errors.Item(iIndex).Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    processDROP_TABLE = False
                    Exit Function
                End If
            Loop

        End Try

    End Function

    ' THis command creates a table in the database... It uses the SQL string
    Private Function processCREATE_TABLE(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim sTablename As String
        Dim sSQLString As String
        Dim dbConn As String
        Dim vQuery As Object
        Dim bRet As Boolean
        Dim bExists As Boolean
        Dim xDBconn As rdAdoDB.rdDBConn

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdCreateTable) Then
            processCREATE_TABLE = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.

        bRet = parseOut3(iStepNum, dbConn, sTablename, sSQLString)
        ' Fields are: connection variable, table name, CREATE statement. The statement may contain
        ' commas because it is the third field.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
            Exit Function
        End If

        ' verify that the connection exists.
        xDBconn = getDBConnection(dbConn)
        If xDBconn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConn, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
            Exit Function
        End If
        ' the variables are set and the connection exists, see if we already have a table
        Dim xQuery As rdAdoDB.rdQuery

        Try
            ' We need to check for the existence of the table first
            ' it's a more common error than not existing.
            xQuery = New rdAdoDB.rdQuery
            ' The probe only checks whether a SELECT against the name succeeds. A table that
            ' already exists is left as it is, and its columns are never compared with the CREATE
            ' statement.
            bRet = xQuery.execute(xDBconn, "SELECT COUNT(*) FROM " & sTablename, vQuery)
            bExists = bRet
            If (Not (vQuery Is Nothing)) Then
                If (vQuery.IsClosed = False) Then
                    vQuery.Close()
                End If
            End If
        Catch xException As System.Data.SqlClient.SqlException
            ' Any provider error from the probe is taken to mean the table does not exist, which
            ' leads on to the CREATE.
            Debug.Write(xException.Message)
            bExists = False
        Catch xException As System.Data.OleDb.OleDbException
            Debug.Write(xException.Message)
            bExists = False
        Catch xException As System.Data.Odbc.OdbcException
            Debug.Write(xException.Message)
            bExists = False
        End Try

        ' Now we can try to create the table.
        ' If the table already exists then 
        Try
            ' When the probe succeeded, the CREATE is skipped and the step still returns True. The
            ' second field is used only for the probe, and the third field is the statement that
            ' runs, so both must name the same table.
            If bExists = False Then
                xQuery = New rdAdoDB.rdQuery
                bRet = xQuery.executeAction(xDBconn, sSQLString)
                If bRet = False Then
                    MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    processCREATE_TABLE = False
                    Exit Function
                End If
            End If
            ' This also covers the case where the table already existed and the CREATE was
            ' skipped.
            processCREATE_TABLE = True
        Catch xSQlexception As System.Data.SqlClient.SqlException
            Debug.Write(xSQlexception.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQlexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
        Catch xOleException As System.Data.OleDb.OleDbException
            Debug.Write(xOleException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Debug.Write(xOdbcException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_TABLE = False
        End Try
    End Function

    ' THis command drops a database... It uses the SQL string 
    Private Function processDROP_DATABASE(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim sDBName As String
        Dim sSQLString As String
        Dim dbConn As String
        Dim bRet As Boolean


        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdDropDatabase) Then
            processDROP_DATABASE = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut2(iStepNum, dbConn, sDBName)
        ' Fields are: connection variable, database name.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
            Exit Function
        End If

        ' verify that the connection exists.
        Dim xConn As rdAdoDB.rdDBConn
        xConn = getDBConnection(dbConn)
        If xConn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConn, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
            Exit Function
        End If
        ' the variables are set and the connection exists, try dropping the database
        Dim xQuery As rdAdoDB.rdQuery

        Try
            xQuery = New rdAdoDB.rdQuery
            ' The database name is inserted into the SQL unquoted.
            sSQLString = "DROP DATABASE " & sDBName
            bRet = xQuery.executeAction(xConn, sSQLString)
            If bRet = False Then
                MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processDROP_DATABASE = False
                Exit Function
            End If
            processDROP_DATABASE = True
        Catch xSQlexception As System.Data.SqlClient.SqlException
            ' This error number is treated as success, so dropping a database that is already
            ' gone does not stop the script.
            If (xSQlexception.Number = 3701) Then
                ' Thrown if the database does not exist
                ' return success...
                processDROP_DATABASE = True
                Exit Function
            End If
            Debug.Write(xSQlexception.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQlexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
        Catch xOleException As System.Data.OleDb.OleDbException
            Debug.Write(xOleException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Debug.Write(xOdbcException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processDROP_DATABASE = False
        End Try

    End Function
    ' THis command creates a database... It uses the SQL string 
    Private Function processCREATE_DATABASE(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim sDBName As String
        Dim sSQLString As String
        Dim dbConn As String
        Dim bRet As Boolean


        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdCreateDatabase) Then
            processCREATE_DATABASE = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut2(iStepNum, dbConn, sDBName)
        ' Fields are: connection variable, database name.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
            Exit Function
        End If

        ' verify that the connection exists.
        Dim xConn As rdAdoDB.rdDBConn
        xConn = getDBConnection(dbConn)
        If xConn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & dbConn, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
            Exit Function
        End If
        ' the variables are set and the connection exists, try creating the database
        Dim xQuery As rdAdoDB.rdQuery

        Try
            xQuery = New rdAdoDB.rdQuery
            ' There is no existence check, so an existing database raises a provider error and the
            ' step fails.
            sSQLString = "CREATE DATABASE " & sDBName
            bRet = xQuery.executeAction(xConn, sSQLString)
            If bRet = False Then
                MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processCREATE_DATABASE = False
                Exit Function
            End If
            processCREATE_DATABASE = True
        Catch xSQlexception As System.Data.SqlClient.SqlException
            Debug.Write(xSQlexception.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQlexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
        Catch xOleException As System.Data.OleDb.OleDbException
            Debug.Write(xOleException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Debug.Write(xOdbcException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processCREATE_DATABASE = False
        End Try

    End Function
    ' attempts to load data from an XML file to a table in a database.
    ' The file is given by the format <datasetname>.xml and <datasetname>.xsd
    Private Function processStepIN_XML(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim sDBName As String
        Dim sFilename As String
        Dim sTablename As String
        Dim sSQL As String
        Dim sData As String
        Dim sValues As String
        Dim xWorkDS As DataSet
        Dim bRet As Boolean
        Dim xDBConn As rdAdoDB.rdDBConn
        Dim iNumRows As Long
        Dim lCount As Integer
        Dim lPos As Long

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)

        ' Get the database name, table name and the source XML file
        bRet = parseOut3(iStepNum, sDBName, sTablename, sFilename)
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        End If

        ' verify that the connection exists.
        xDBConn = getDBConnection(sDBName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sDBName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        End If

        ' The database is now open. Check to make sure the input file exists
        Dim xStreamIn As System.IO.FileStream
        Dim xStreamInSchema As System.IO.FileStream
        Dim sMsg As String

        Try
            bRet = System.IO.File.Exists(sFilename)
            If bRet = True Then
                xStreamIn = System.IO.File.Open(sFilename, System.IO.FileMode.Open)
                xStreamInSchema = System.IO.File.Open(sFilename & ".xsd", System.IO.FileMode.Open)
            Else
                sMsg = m_xErrorManager.GetString("ERROR_411") & sFilename
                MessageBox.Show(sMsg, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepIN_XML = False
                Exit Function
            End If
        Catch xException As ArgumentException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.IO.IOException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_400"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.IO.PathTooLongException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_421"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.NotSupportedException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.ArgumentNullException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.Security.SecurityException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_500") & " " & xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        Catch xException As System.IO.DirectoryNotFoundException
            MessageBox.Show(xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepIN_XML = False
            Exit Function
        End Try

        ' File Opening was successful. Create dataset.
        xWorkDS = New DataSet
        Try
            xWorkDS.ReadXmlSchema(xStreamInSchema)
            xWorkDS.ReadXml(xStreamIn)
        Catch xException As System.Reflection.TargetInvocationException
            sMsg = m_xErrorManager.GetString("ERROR_320") & xException.InnerException.Message
            MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If IsNothing(xStreamIn) = False Then xStreamIn.Close()
            processStepIN_XML = False
            Exit Function
        End Try
        ' Dataset loaded. Generate SQL to add data to the table.
        ' Start by doing a field name list
        For lCount = 0 To xWorkDS.Tables(0).Columns.Count - 1
            sData = sData & xWorkDS.Tables(0).Columns(lCount).ColumnName
            If lCount < xWorkDS.Tables(0).Columns.Count - 1 Then
                sData = sData & ", "
            End If
        Next lCount
        iNumRows = xWorkDS.Tables(0).Rows.Count
        Do While lPos < iNumRows
            sValues = ""
            lCount = 0
            ' Loop through each column in the table for values
            For lCount = 0 To xWorkDS.Tables(0).Columns.Count - 1
                sValues = sValues & xWorkDS.Tables(0).Rows(lPos).Item(lCount)
                If lCount < xWorkDS.Tables(0).Columns.Count - 1 Then
                    sValues = sValues & ", "
                End If
            Next lCount
            'Form the insert statement
            sSQL = "INSERT INTO " & sTablename & "(" & sData & ") VALUES (" & sValues & ")"
            Debug.WriteLine("sMySQL = " & sSQL)
            lPos = lPos + 1
        Loop

    End Function
    ' attempts to write data from a table in a database to an XML file.
    ' The file is given by the format <filename>.xml  
    Private Function processStepOUT_XML(ByVal iStepNum As Integer) As Boolean


        Dim xScriptStep As rdScriptStep
        Dim sTablename As String
        Dim sFilename As String
        Dim sDBName As String
        Dim sProgramError As String
        Dim sMsg As String
        Dim sSchemaFile As String 'the schema file name
        Dim sSQL As String
        Dim xWorkTb As DataTable
        Dim xQuery As rdAdoDB.rdQuery
        Dim bRet As Boolean
        Dim xDBConn As rdAdoDB.rdDBConn
        Dim iFields As Integer
        Dim vQuery As Object
        Dim iIndex As Integer
        Dim sColumnName As String
        Dim xDataType As Type 'the type of the datacolumn.
        Dim xWorkDS As DataSet 'The temporary dataset
        Dim xWorkDC As DataColumn() 'A temporary data column object
        Dim xStream As System.IO.StreamWriter 'Used by the Data Writer to write to the proper file.
        Dim xStreamSchema As System.IO.StreamWriter 'The Stream to write the schema to
        Dim xIprompt As DialogResult ' A variable used to just hold the result of a message box

        Dim xRecord As System.Data.DataRow
        Dim lRowNum As Long

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)

        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdOutXML) Then
            processStepOUT_XML = False
            Exit Function
        End If
        ' Get variable, table and file names... if this fails, then abort.
        bRet = parseOut3(iStepNum, sDBName, sTablename, sFilename)
        ' Fields are: connection variable, table name, output file path.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        End If

        ' verify that the connection exists.
        xDBConn = getDBConnection(sDBName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem, so abort
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sDBName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        End If

        ' Now try opening the various files.
        ' Open the file in the given directory
        Try
            bRet = System.IO.File.Exists(sFilename)
            ' The schema is written next to the data file under the data file name with ".xsd"
            ' added. For example, "c:\out\t.xml" gives "c:\out\t.xml.xsd".
            sSchemaFile = sFilename & ".xsd"
            If bRet = True Then
                sMsg = m_xErrorManager.GetString("MESSAGE_400")
                ' The default button is No. Only the data file is checked for existence; the
                ' schema file is overwritten without asking.
                xIprompt = MessageBox.Show(sMsg, "Enterprise Data Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If xIprompt = DialogResult.Yes Then
                    xStream = System.IO.File.CreateText(sFilename)
                    xStreamSchema = System.IO.File.CreateText(sSchemaFile)
                Else
                    ' Declining the overwrite counts as success, so the script continues without
                    ' writing anything.
                    processStepOUT_XML = True
                    Exit Function
                End If
            Else
                xStream = System.IO.File.CreateText(sFilename)
                xStreamSchema = System.IO.File.CreateText(sSchemaFile)
            End If
        Catch xException As ArgumentException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.IO.IOException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_400"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.IO.PathTooLongException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_421"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.NotSupportedException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.ArgumentNullException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Security.SecurityException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(m_xErrorManager.GetString("ERROR_500") & " " & xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.IO.DirectoryNotFoundException
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            MessageBox.Show(xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepOUT_XML = False
            Exit Function
        End Try
        ' Now open a recordset to the database
        Try
            xQuery = New rdAdoDB.rdQuery
            sSQL = "SELECT * FROM " & sTablename
            ' The whole table is read, and its rows are copied into memory before any XML is
            ' written.
            bRet = xQuery.execute(xDBConn, sSQL, vQuery)
            If bRet = False Then
                ' Execute failed, must be a programming error or an error in the SQL statement.
                MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If IsNothing(vQuery) = False Then
                    vQuery.Close()
                End If
                If IsNothing(xStream) = False Then xStream.Close()
                If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
                processStepOUT_XML = False
                Exit Function
            End If
        Catch xException As System.Reflection.TargetInvocationException
            ' execute failed, must be a programming error or an error in the SQL statement.
            sMsg = m_xErrorManager.GetString("ERROR_320") & xException.InnerException.Message
            MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.SqlClient.SqlException
            ' execute failed, must be a programming error or an error in the SQL statement.
            sMsg = m_xErrorManager.GetString("ERROR_320") & xException.Message
            MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.OleDb.OleDbException
            ' execute failed, must be a programming error or an error in the SQL statement.
            sMsg = m_xErrorManager.GetString("ERROR_320") & xException.Message
            MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.Odbc.OdbcException
            ' execute failed, must be a programming error or an error in the SQL statement.
            sMsg = m_xErrorManager.GetString("ERROR_320") & xException.Message
            MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If (IsNothing(xStream) = False) Then xStream.Close()
            If (IsNothing(xStreamSchema) = False) Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        End Try
        ' Try creating a dataset to store the Data.
        xWorkDS = New DataSet("Table Output")

        ' Now we can freely write the rows to the datasource.
        ' Create the datatable
        iFields = vQuery.FieldCount
        ' The DataTable takes the table name and the field names and types reported by the reader,
        ' so the written schema follows the source columns.
        xWorkTb = New DataTable(sTablename)
        ReDim xWorkDC(iFields)
        For iIndex = 0 To iFields - 1
            sColumnName = vQuery.GetName(iIndex)
            xDataType = vQuery.GetFieldType(iIndex)
            xWorkDC(iIndex) = New DataColumn(sColumnName, xDataType)
            xWorkTb.Columns.Add(xWorkDC(iIndex))
        Next iIndex

        xWorkDS.Tables.Add(xWorkTb)
        ' Try to read the database now. 
        lRowNum = 1
        Try
            ' One progress message is raised per row read, starting at 1.
            Do While vQuery.Read = True
                xRecord = xWorkTb.NewRow
                For iIndex = 0 To iFields - 1
                    xRecord.Item(xWorkDC(iIndex)) = vQuery(iIndex)
                Next iIndex
                xWorkDS.Tables.Item(sTablename).Rows.Add(xRecord)
                ' Show where the program is.
                RaiseEvent messageAvailable("Read record " & CStr(lRowNum))
                lRowNum = lRowNum + 1
            Loop
        Catch xException As System.Reflection.TargetInvocationException
            sProgramError = m_xErrorManager.GetString("ERROR_101") & xException.Message
            MessageBox.Show(sProgramError, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sProgramError)
            vQuery.Close()
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.SqlClient.SqlException
            sProgramError = m_xErrorManager.GetString("ERROR_101") & xException.Message
            MessageBox.Show(sProgramError, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sProgramError)
            vQuery.Close()
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.OleDb.OleDbException
            sProgramError = m_xErrorManager.GetString("ERROR_101") & xException.Message
            MessageBox.Show(sProgramError, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sProgramError)
            vQuery.Close()
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        Catch xException As System.Data.Odbc.OdbcException
            sProgramError = m_xErrorManager.GetString("ERROR_101") & xException.Message
            MessageBox.Show(sProgramError, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sProgramError)
            vQuery.Close()
            If (IsNothing(xStream) = False) Then xStream.Close()
            If (IsNothing(xStreamSchema) = False) Then xStreamSchema.Close()
            processStepOUT_XML = False
            Exit Function
        End Try
        ' Write tables to files and exit
        Try
            ' The data is written first and the schema second, and the two streams are closed only
            ' after both writes have finished.
            xWorkDS.WriteXml(xStream)
            xWorkDS.WriteXmlSchema(xStreamSchema)
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            If IsNothing(vQuery) = False Then
                vQuery.close()
                vQuery = Nothing
            End If
            processStepOUT_XML = True
        Catch xException As Exception
            sProgramError = m_xErrorManager.GetString("ERROR_101") & xException.Message
            MessageBox.Show(sProgramError, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sProgramError)
            If IsNothing(xStream) = False Then xStream.Close()
            If IsNothing(xStreamSchema) = False Then xStreamSchema.Close()
            processStepOUT_XML = False
        End Try
    End Function
    ' Message command
    Private Function processStepMESSAGE(ByVal iStepNum As Integer) As Boolean

        Dim xScriptStep As rdScriptStep
        Dim sMessage As String

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepMESSAGE = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdMessage) Then
            processStepMESSAGE = False
            Exit Function
        End If

        ' Get the message text... if it is empty, then abort.
        sMessage = Trim(xScriptStep.m_sScript)
        ' The whole trimmed script text is the message, commas included. An empty message fails
        ' the step.
        If sMessage.Length < 1 Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepMESSAGE = False
            Exit Function
        End If

        ' The run blocks until the user dismisses this box.
        MessageBox.Show(sMessage, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
        processStepMESSAGE = True


    End Function
    ' Prompt command
    Private Function processStepPROMPT(ByVal iStepNum As Integer) As Boolean

        Dim iStepYes As Integer
        Dim iStepNo As Integer
        Dim sMsg As String
        Dim xScriptStep As rdScriptStep
        Dim sTemp As String
        Dim sStepYes As String
        Dim sStepNo As String
        Dim xDialog As DialogResult

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepPROMPT = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdPrompt) Then
            processStepPROMPT = False
            Exit Function
        End If

        ' Get the message and the step numbers... 
        If parseOut3(iStepNum, sMsg, sStepYes, sStepNo) = False Then
            ' Fields are: message, step to run on Yes, step to run on No. The message cannot
            ' contain a comma, because the first comma ends it.
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepPROMPT = False
            Exit Function
        End If
        ' Step two...
        ' Check the numbers to see that they are really step numbers...
        Try
            ' CInt accepts decimal text and rounds it, so " 4.6" gives 5. Text that is not numeric
            ' raises an exception and fails the step.
            iStepYes = CInt(sStepYes)
            iStepNo = CInt(sStepNo)
        Catch xException As Exception
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepPROMPT = False
            Exit Function
        End Try

        ' Both targets must be existing positions, 1 to the number of loaded steps.
        If (iStepYes) < 1 Or (iStepYes) > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_120"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepPROMPT = False
            Exit Function
        End If
        If iStepNo < 1 Or iStepNo > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_120"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepPROMPT = False
            Exit Function
        End If

        ' The prompt and go to values look OK.
        sTemp = sMsg
        ' The default button is No, so pressing Enter takes the No branch. The jump itself is
        ' applied by processScript once this step ends.
        xDialog = MessageBox.Show(sMsg, "Script : ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If xDialog = DialogResult.Yes Then
            ' Go to the yes value 
            m_iNextStep = iStepYes
        Else
            ' go to the no value
            m_iNextStep = iStepNo
        End If
        processStepPROMPT = True


    End Function
    ' Goto command
    Private Function processStepGOTO(ByVal iStepNum As Integer) As Boolean

        Dim iGotoStep As Integer
        Dim xScriptStep As rdScriptStep
        Dim sGotoLoc As String

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepGOTO = False
            Exit Function
        End If
        xScriptStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xScriptStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdGoto) Then
            processStepGOTO = False
            Exit Function
        End If
        ' Get goto-location
        sGotoLoc = Trim(xScriptStep.m_sScript)
        ' Try to interpret this as a number...
        Try
            ' CInt accepts decimal text and rounds it, so "4.6" gives 5.
            iGotoStep = CInt(Trim(sGotoLoc))
        Catch xException As Exception
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100") & CStr(iGotoStep), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepGOTO = False
            Exit Function
        End Try
        ' The target must be a position from 1 to the number of loaded steps.
        If iGotoStep < 1 Or iGotoStep > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_120") & CStr(iGotoStep), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepGOTO = False
            Exit Function
        End If
        ' processScript reads this once this step ends, and the target step runs next.
        m_iNextStep = iGotoStep
        processStepGOTO = True


    End Function

    ' ROLLBACK_TRANS command. perform a rollback
    Private Function processStepROLLBACK_TRANS(ByVal iStepNum As Integer) As Boolean


        Dim bRet As Boolean
        Dim xStep As rdScriptStep
        Dim sTranName As String
        Dim sError As String
        Dim result As DialogResult
        Dim xDBConn As rdAdoDB.rdDBConn

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepROLLBACK_TRANS = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdRollbackTrans) Then
            processStepROLLBACK_TRANS = False
            Exit Function
        End If
        ' Get the transaction name. If this fails, then abort.
        If m_bIgnoreTransactionSteps = True Then
            ' After the user has chosen to run without transactions, rollback steps report success
            ' without touching any connection. The flag is cleared only at the start of
            ' processScript or by resetScript.
            processStepROLLBACK_TRANS = True
            Exit Function
        End If
        ' The script text of a transaction step is the connection variable name that was given to
        ' Connect.
        sTranName = Trim(xStep.m_sScript)
        If sTranName.Length < 1 Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepROLLBACK_TRANS = False
            Exit Function
        End If

        xDBConn = getDBConnection(sTranName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem, so abort
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sTranName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepROLLBACK_TRANS = False
            Exit Function
        End If

        ' Ok, now we have the variable and the transaction
        ' Check to make sure that the connection has an open transaction
        If xDBConn.supportsTransactions = True Then
            Try
                ' False from the connection leads to the continue-without-transactions question
                ' below rather than failing the step directly.
                bRet = xDBConn.rollbackTransaction()
            Catch xSQLexception As System.Data.SqlClient.SqlException
                Debug.Write(xSQLexception.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepROLLBACK_TRANS = False
                Exit Function
            Catch xOleException As System.Data.OleDb.OleDbException
                Debug.Write(xOleException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepROLLBACK_TRANS = False
                Exit Function
            Catch xOdbcException As System.Data.Odbc.OdbcException
                Debug.Write(xOdbcException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepROLLBACK_TRANS = False
                Exit Function
            End Try
            If bRet = False Then
                sError = m_xErrorManager.GetString("ERROR_313") & sTranName & vbCrLf
                sError = sError & "Do you wish to continue running the script with transactions disabled ?"
                ' The default button is Yes. Answering Yes sets m_bIgnoreTransactionSteps, which
                ' silences every later Begin, Commit and Rollback step on every connection for the
                ' rest of this run, not just on this connection.
                result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    m_bIgnoreTransactionSteps = True
                    processStepROLLBACK_TRANS = True
                    Exit Function
                Else
                    ' we did not agree to run without transactions, so abort the step.
                    processStepROLLBACK_TRANS = False
                    Exit Function
                End If
            End If
        Else
            ' Database does not support transactions
            ' ask if we run in without running transactions.
            sError = m_xErrorManager.GetString("ERROR_316") & sTranName & vbCrLf
            sError = sError & "Do you wish to continue running the script with transactions disabled ?"
            ' The same question is asked when the connection reports that it has no transaction
            ' support, and the default is again Yes.
            result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                m_bIgnoreTransactionSteps = True
                processStepROLLBACK_TRANS = True
                Exit Function
            Else
                ' we did not agree to run without transactions, so abort the step.
                processStepROLLBACK_TRANS = False
                Exit Function
            End If
        End If
        processStepROLLBACK_TRANS = True

    End Function
    ' COMMIT_TRANS command. Commit the transaction
    Private Function processStepCOMMIT_TRANS(ByVal iStepNum As Integer) As Boolean

        Dim bRet As Boolean
        Dim xStep As rdScriptStep
        Dim sTranName As String
        Dim sError As String
        Dim result As DialogResult
        Dim xDBConn As rdAdoDB.rdDBConn

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepCOMMIT_TRANS = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdCommitTrans) Then
            processStepCOMMIT_TRANS = False
            Exit Function
        End If
        ' Get the transaction name. If this fails, then abort.
        If m_bIgnoreTransactionSteps = True Then
            ' Commit steps are silent once transactions are being ignored.
            processStepCOMMIT_TRANS = True
            Exit Function
        End If
        ' The script text is the connection variable name.
        sTranName = Trim(xStep.m_sScript)
        If sTranName.Length < 1 Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepCOMMIT_TRANS = False
            Exit Function
        End If


        xDBConn = getDBConnection(sTranName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem, so abort
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sTranName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepCOMMIT_TRANS = False
            Exit Function
        End If

        ' Ok, now we have the variable and the transaction
        ' Check to make sure that the connection has an open transaction
        If xDBConn.supportsTransactions = True Then
            Try
                ' False from the connection leads to the continue-without-transactions question
                ' below.
                bRet = xDBConn.commitTransaction
            Catch xSQLexception As System.Data.SqlClient.SqlException
                Debug.Write(xSQLexception.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepCOMMIT_TRANS = False
                Exit Function
            Catch xOleException As System.Data.OleDb.OleDbException
                Debug.Write(xOleException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepCOMMIT_TRANS = False
                Exit Function
            Catch xOdbcException As System.Data.Odbc.OdbcException
                Debug.Write(xOdbcException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepCOMMIT_TRANS = False
                Exit Function
            End Try
            If bRet = False Then
                sError = m_xErrorManager.GetString("ERROR_314") & sTranName & vbCrLf
                sError = sError & "Do you wish to continue running the script with transactions disabled ?"

                ' The default is Yes, and Yes disables every later transaction step in this run.
                result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    m_bIgnoreTransactionSteps = True
                    processStepCOMMIT_TRANS = True
                    Exit Function
                Else
                    ' we did not agree to run without transactions, so abort the step.
                    processStepCOMMIT_TRANS = False
                    Exit Function
                End If
            End If
        Else
            ' Database does not support transactions
            ' ask if we run in without running transactions.
            sError = m_xErrorManager.GetString("ERROR_316") & sTranName & vbCrLf
            sError = sError & "Do you wish to continue running the script with transactions disabled ?"
            result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                m_bIgnoreTransactionSteps = True
                processStepCOMMIT_TRANS = True
                Exit Function
            Else
                ' we did not agree to run without transactions, so abort the step.
                processStepCOMMIT_TRANS = False
                Exit Function
            End If
        End If
        processStepCOMMIT_TRANS = True

    End Function
    ' BEGIN_TRANS command. send a begin transaction to a database
    Private Function processStepBEGIN_TRANS(ByVal iStepNum As Integer) As Boolean

        Dim bRet As Boolean
        Dim xStep As rdScriptStep
        Dim sTranName As String
        Dim sError As String
        Dim result As DialogResult
        Dim xDBConn As rdAdoDB.rdDBConn

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepBEGIN_TRANS = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdBeginTrans) Then
            processStepBEGIN_TRANS = False
            Exit Function
        End If
        ' Get the transaction name. If this fails, then abort.
        If m_bIgnoreTransactionSteps = True Then
            ' Begin steps are silent once transactions are being ignored.
            processStepBEGIN_TRANS = True
            Exit Function
        End If
        ' The script text is the connection variable name.
        sTranName = Trim(xStep.m_sScript)
        If sTranName.Length < 1 Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepBEGIN_TRANS = False
            Exit Function
        End If

        xDBConn = getDBConnection(sTranName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem, so abort
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sTranName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepBEGIN_TRANS = False
            Exit Function
        End If

        ' Ok, now we have the variable and the transaction.
        If xDBConn.supportsTransactions = True Then
            Try
                ' False from the connection leads to the continue-without-transactions question
                ' below.
                bRet = xDBConn.beginTransaction()
            Catch xSQLexception As System.Data.SqlClient.SqlException
                Debug.Write(xSQLexception.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepBEGIN_TRANS = False
                Exit Function
            Catch xOleException As System.Data.OleDb.OleDbException
                Debug.Write(xOleException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepBEGIN_TRANS = False
                Exit Function
            Catch xOdbcException As System.Data.Odbc.OdbcException
                Debug.Write(xOdbcException.Message)
                MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepBEGIN_TRANS = False
                Exit Function
            End Try
            If bRet = False Then
                sError = m_xErrorManager.GetString("ERROR_315") & sTranName & vbCrLf
                sError = sError & "Do you wish to continue running the script with transactions disabled ?"
                ' The default is Yes, and Yes disables every later transaction step in this run.
                result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    m_bIgnoreTransactionSteps = True
                    processStepBEGIN_TRANS = True
                    Exit Function
                Else
                    ' we did not agree to run without transactions, so abort the step.
                    processStepBEGIN_TRANS = False
                    Exit Function
                End If
            End If
        Else
            ' Database does not support transactions
            ' ask if we run in without running transactions.
            sError = m_xErrorManager.GetString("ERROR_316") & sTranName & vbCrLf
            sError = sError & "Do you wish to continue running the script with transactions disabled ?"
            result = MessageBox.Show(sError, "errorMessages", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                m_bIgnoreTransactionSteps = True
                processStepBEGIN_TRANS = True
                Exit Function
            Else
                ' we did not agree to run without transactions, so abort the step.
                processStepBEGIN_TRANS = False
                Exit Function
            End If
        End If
        processStepBEGIN_TRANS = True

    End Function
    ' SQL command.
    Private Function processStepSQL(ByVal iStepNum As Integer) As Boolean

        Dim xStep As rdScriptStep
        Dim sDBName As String
        Dim sSQL As String
        Dim bRet As Boolean
        Dim xDBConn As rdAdoDB.rdDBConn

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdSQL) Then
            processStepSQL = False
            Exit Function
        End If
        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut2(iStepNum, sDBName, sSQL)
        ' Fields are: connection variable, SQL statement. For example, "db1, DELETE FROM t WHERE a
        ' = 1, b = 2" runs everything after the first comma.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
            Exit Function
        End If

        ' verify that the first connection exists.
        xDBConn = getDBConnection(sDBName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem. 
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sDBName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
            Exit Function
        End If

        ' We want to try and do some database code here so do a try...
        Dim xQuery As rdAdoDB.rdQuery

        Try
            xQuery = New rdAdoDB.rdQuery
            ' The statement is sent as one action. Provider errors are caught below, and a False
            ' result is reported as ERROR_320.
            bRet = xQuery.executeAction(xDBConn, sSQL)
            If bRet = False Then
                MessageBox.Show(m_xErrorManager.GetString("ERROR_320"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepSQL = False
                Exit Function
            End If
            processStepSQL = True
        Catch xSQLexception As System.Data.SqlClient.SqlException
            Debug.Write(xSQLexception.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
        Catch xOleException As System.Data.OleDb.OleDbException
            Debug.Write(xOleException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Debug.Write(xOdbcException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepSQL = False
        End Try
    End Function
    ' DBDISCONNECT command.
    Private Function processStepDBDISCONNECT(ByVal iStepNum As Integer) As Boolean

        Dim xStep As rdScriptStep
        Dim xDBConn As rdAdoDB.rdDBConn
        Dim sDBName As String

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBDISCONNECT = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdDBDisconnect) Then
            processStepDBDISCONNECT = False
            Exit Function
        End If

        ' Get first variable... if this fails, then abort.
        sDBName = Trim(xStep.m_sScript)
        ' The whole trimmed script text is the connection variable name.
        If sDBName.Length <= 0 Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBDISCONNECT = False
            Exit Function
        End If

        ' Check for the connection in the list of connections 
        xDBConn = getDBConnection(sDBName)
        If xDBConn Is Nothing Then
            ' uh-oh, there is a problem, so abort
            MessageBox.Show(m_xErrorManager.GetString("ERROR_310") & sDBName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBDISCONNECT = False
            Exit Function
        End If
        ' close the connection
        xDBConn.close()
        ' remove the db from the list of connections.
        m_xConnList.Remove(sDBName)
        ' Removing the entry frees the variable name for a later Connect step.
        processStepDBDISCONNECT = True

    End Function

    ' DBCONN command. Connects to a database given by a variable name,
    ' a database type code and a connection string, and adds the
    ' connection to the list of open connections under the variable name.
    Private Function processStepDBCONN(ByVal iStepNum As Integer) As Boolean

        Dim dbType As rdAdoDB.rdDatabaseType
        Dim xStep As rdScriptStep
        Dim dbConnectString As String
        Dim dbVariableName As String
        Dim dbTypeCode As String
        Dim bRet As Boolean
        Dim bFound As Boolean
        Dim vDbObject As Object

        'Check to make sure the step number is within a valid range
        If iStepNum < 1 Or iStepNum > m_sScriptSteps.Count Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_100"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        End If
        xStep = CType(m_sScriptSteps.Item(iStepNum), rdScriptStep)
        If xStep.m_sCommand <> m_sScriptCommandList(rdScriptCommands.rdDBConnect) Then
            processStepDBCONN = False
            Exit Function
        End If

        ' Get variable and table names... if this fails, then abort.
        bRet = parseOut3(iStepNum, dbVariableName, dbTypeCode, dbConnectString)
        ' Fields are: variable name, database type code, connection string. For example, "src,
        ' MSSQL, <connection string>". Connection strings that use semicolons pass through
        ' unchanged in the third field.
        If bRet = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_115"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        End If

        ' Open the database.
        ' First, check to make sure that this is a valid dbType.
        Dim iCount As Integer

        bFound = False
        ' Indexes 0 to 9 are compared against the code table, so slot 10 is never tested.
        For iCount = 0 To rdAdoDB.rdDatabaseType.UNKNOWN
            ' Type codes are matched after trimming and without regard to case. Slots 0 and 9 of
            ' the code table are never filled, and Trim of Nothing gives an empty string. An empty
            ' type field therefore matches those slots, and since the loop keeps the last match,
            ' dbType becomes 9.
            If String.Compare(Trim(dbTypeCode), Trim(DatabaseCodes(iCount)), True) = 0 Then
                dbType = iCount
                bFound = True
            End If
        Next

        ' An unknown type code fails the step before any connection is attempted.
        If bFound = False Then
            MessageBox.Show(m_xErrorManager.GetString("ERROR_130") & dbTypeCode, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        End If

        ' if the database type was Access, then we need to create a new database
        If dbType = rdAdoDB.rdDatabaseType.MSAccess Then
            ' create an instance of the olebb connection object so that we can
            ' separate the data source from the rest of the text, this must be a 
            ' connection to the file...
            Dim xOleConn As New System.Data.OleDb.OleDbConnection
            Dim sDBFile As String 'a string to save off the file name
            Dim sMsg As String ' a string used to prompt the user.
            Dim xIprompt As DialogResult
            ' The OleDbConnection is used only to parse the connection string and read its Data
            ' Source value as the database file path. It is never opened.
            xOleConn.ConnectionString = dbConnectString
            sDBFile = xOleConn.DataSource
            xOleConn = Nothing
            ' Now see if the file exists. if it does, ask whether to overwrite it.
            Try
                If IO.File.Exists(sDBFile) = True Then
                    sMsg = m_xErrorManager.GetString("MESSAGE_400")
                    ' Yes replaces the file with the template, No keeps the existing file and
                    ' connects to it, and Cancel fails the step.
                    xIprompt = MessageBox.Show(sMsg, "Enterprise Data Manager", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If xIprompt = DialogResult.Yes Then
                        IO.File.Delete(sDBFile)
                        ' The template file "access_src" is a relative path, so it is resolved
                        ' against the current working directory of the process. Choosing Yes
                        ' replaces the existing database file with a fresh copy of this template.
                        IO.File.Copy("access_src", sDBFile)
                    ElseIf xIprompt = DialogResult.Cancel Then
                        processStepDBCONN = False
                        Exit Function
                    End If
                Else
                    ' The file doesn't exist, so make a copy of it.
                    IO.File.Copy("access_src", sDBFile)
                End If
            Catch xException As System.IO.DirectoryNotFoundException
                MessageBox.Show(m_xErrorManager.GetString("ERROR_415") & xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepDBCONN = False
                Exit Function
            Catch xException As System.IO.IOException
                MessageBox.Show(m_xErrorManager.GetString("ERROR_400") & xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepDBCONN = False
                Exit Function
            End Try
            ' ok, now we can open the database normally, and the default will be the current database
        End If
        ' A Catch clause that names an already declared variable catches that variable's type, so
        ' the clause below catches System.ArgumentException raised by open.
        Dim xConnErr As System.ArgumentException
        Try
            vDbObject = New rdAdoDB.rdDBConn
            bRet = vDbObject.open(dbConnectString, dbType)
            If bRet = False Then
                MessageBox.Show(m_xErrorManager.GetString("ERROR_200"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                processStepDBCONN = False
                Exit Function
            End If
        Catch xSQLexception As System.Data.SqlClient.SqlException
            Debug.Write(xSQLexception.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xSQLexception.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        Catch xOleException As System.Data.OleDb.OleDbException
            Debug.Write(xOleException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOleException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        Catch xOdbcException As System.Data.Odbc.OdbcException
            Debug.Write(xOdbcException.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xOdbcException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        Catch xConnErr
            Debug.Write(xConnErr.Message)
            MessageBox.Show(m_xErrorManager.GetString("ERROR_321") & xConnErr.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStepDBCONN = False
            Exit Function
        End Try

        Try
            ' The variable name is the collection key, and keys are compared without regard to
            ' case. Reusing a name that is still connected makes Add raise ArgumentException, so a
            ' Disconnect step must come before a Connect that reuses a name; the new connection is
            ' closed again.
            m_xConnList.Add(vDbObject, dbVariableName, , )
        Catch xArException As System.ArgumentException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_300") & dbVariableName, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            vDbObject.close()
            processStepDBCONN = False
            Exit Function
        End Try
        processStepDBCONN = bRet

    End Function
    ' This method saves the XML file specified by sOutputFile
    ' The file is given by the format <filename>.xml  
    Public Function exportScript(ByVal sOutputFile As String) As Boolean

        ' Writes the loaded steps as XML data only, with no schema, as one tbl_scripts table. The
        ' root element is named after the script.
        Dim iStep As Integer
        Dim sMsg As String
        Dim xScriptStep As rdScriptStep
        Dim xStreamOut As System.IO.StreamWriter
        Dim xDatasetOut As System.Data.DataSet
        Dim xDatatableOut As System.Data.DataTable
        Dim xRowOut As System.Data.DataRow

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Open the file in the given directory
            If System.IO.File.Exists(sOutputFile) = True Then
                sMsg = m_xErrorManager.GetString("MESSAGE_400")
                ' The default button is No. Declining the overwrite returns True without writing
                ' anything.
                Dim xIprompt As DialogResult = MessageBox.Show(sMsg, "Enterprise Data Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If xIprompt = DialogResult.Yes Then
                    xStreamOut = System.IO.File.CreateText(sOutputFile)
                Else
                    Cursor.Current = Cursors.Default
                    exportScript = True
                    Exit Function
                End If
            Else
                xStreamOut = System.IO.File.CreateText(sOutputFile)
            End If
        Catch xException As ArgumentException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        Catch xException As System.IO.PathTooLongException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_421"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        Catch xException As System.NotSupportedException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        Catch xException As System.ArgumentNullException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_420"), "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        Catch xException As System.Security.SecurityException
            MessageBox.Show(m_xErrorManager.GetString("ERROR_500") & " " & xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        Catch xException As System.IO.DirectoryNotFoundException
            MessageBox.Show(xException.Message, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        End Try
        Dim DC(0 To 4) As DataColumn
        ' The DataSet name becomes the root element of the written XML, and importScript reads it
        ' back as the script name.
        xDatasetOut = New DataSet(m_sScriptName)
        xDatatableOut = New DataTable("tbl_scripts")
        ' The column order matters, because importScript reads step, command and script by
        ' position 1 to 3.
        DC(0) = New DataColumn("script_name", GetType(System.String))
        DC(1) = New DataColumn("step", GetType(System.Int32))
        DC(2) = New DataColumn("command", GetType(System.String))
        DC(3) = New DataColumn("script", GetType(System.String))
        ' Create the table to be exported
        For iStep = 0 To 3
            xDatatableOut.Columns.Add(DC(iStep))
        Next iStep
        xDatasetOut.Tables.Add(xDatatableOut)
        For iStep = 1 To m_sScriptSteps.Count
            ' grab a pointer to the current row.
            xScriptStep = CType(m_sScriptSteps.Item(iStep), rdScriptStep)
            xRowOut = xDatatableOut.NewRow
            xRowOut.Item(DC(0)) = m_sScriptName
            ' The stored step number is written, not the collection position.
            xRowOut.Item(DC(1)) = xScriptStep.m_iStepNum
            xRowOut.Item(DC(2)) = xScriptStep.m_sCommand
            xRowOut.Item(DC(3)) = xScriptStep.m_sScript
            xDatatableOut.Rows.Add(xRowOut)
        Next iStep
        Try
            xDatasetOut.WriteXml(xStreamOut)
            xStreamOut.Close()
        Catch xException As Exception
            xStreamOut.Close()
            sMsg = m_xErrorManager.GetString("ERROR_101") & xException.Message()
            MessageBox.Show(sMsg, "Enterprise Data Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Diagnostics.Debug.WriteLine(sMsg)
            Cursor.Current = Cursors.Default
            exportScript = False
            Exit Function
        End Try
        Cursor.Current = Cursors.Default
        exportScript = True

    End Function
    ' This method is used to load a script from a file
    ' The file is given by the format <filename>.xml  
    Public Function importScript(ByVal sInputFile As String) As Boolean

        ' Replaces the loaded script with the steps read from an XML file written by exportScript.
        ' The script name comes from the DataSet name.
        Dim iCount As Integer
        Dim sMsg As String
        Dim xScriptStep As rdScriptStep
        Dim xStreamIn As System.IO.StreamReader
        Dim xDataSetIn As System.Data.DataSet
        Dim xDataTableIn As System.Data.DataTable
        Dim iRowCount As Integer
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Open the file in the given directory
            If System.IO.File.Exists(sInputFile) = False Then
                ' The file must already exist. No dialog is offered to create it.
                MessageBox.Show(m_xErrorManager.GetString("ERROR_430"), "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cursor.Current = Cursors.Default
                importScript = False
                Exit Function
            End If
            xStreamIn = System.IO.File.OpenText(sInputFile)

            Try
                xDataSetIn = New DataSet
                ' The file is read without a schema, so inferred columns hold strings. With Option
                ' Strict Off, the step column converts to Integer when it is assigned.
                xDataSetIn.ReadXml(xStreamIn)
                xDataTableIn = xDataSetIn.Tables(0)
                iRowCount = xDataTableIn.Rows.Count
                ' The current script and connections are cleared only after the file has been
                ' parsed and has at least one table. A file that fails to parse leaves the loaded
                ' script as it was.
                resetScript()
                ' the dataset name is the name fo the scipt
                m_sScriptName = xDataSetIn.DataSetName
                ' Now we can process the rows.
                For iCount = 0 To iRowCount - 1
                    xScriptStep = New rdScriptStep
                    ' Columns are taken by position: 1 step, 2 command, 3 script. This matches the
                    ' column order written by exportScript, where column 0 is script_name.
                    xScriptStep.m_iStepNum = xDataTableIn.Rows.Item(iCount).Item(1)
                    xScriptStep.m_sCommand = xDataTableIn.Rows.Item(iCount).Item(2)
                    xScriptStep.m_sScript = xDataTableIn.Rows.Item(iCount).Item(3)
                    scriptSteps.Add(xScriptStep)
                Next
                ' Everything loaded, so close the file
            Catch xException As Exception
                ' A failure after resetScript leaves the steps read so far in the collection.
                sMsg = m_xErrorManager.GetString("ERROR_101") & xException.Message()
                MessageBox.Show(sMsg, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cursor.Current = Cursors.Default
                importScript = False
                Exit Function
            Finally
                If Not (xStreamIn Is Nothing) Then
                    xStreamIn.Close()
                End If
            End Try

        Catch xException As System.IO.IOException
            ' Raised when the file exists but cannot be opened, for example because another
            ' process has it locked.
            MessageBox.Show(m_xErrorManager.GetString("ERROR_101") & xException.Message, "errorMessages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            importScript = False
            Exit Function
        Finally
            If (IsNothing(xStreamIn) = False) Then xStreamIn.Close()
        End Try
        Cursor.Current = Cursors.Default
        importScript = True

    End Function


End Class
