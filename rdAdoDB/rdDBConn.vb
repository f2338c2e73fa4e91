' Wraps one database connection whose class (OleDb, Odbc or SqlClient) is chosen from an
' rdDatabaseType when open is called, and keeps it as a late-bound Object so the other methods can
' work with any of the three. open must succeed before createSQLCommand, createDataAdapter or
' beginTransaction, because they use the stored connection directly. The two factory methods read
' the connection's runtime type name to build a matching command or adapter. At most one
' transaction is held at a time, and commit, rollback and close all clear it. Errors go to an
' optional message log set through setMessageLog and are dropped when none is set.
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient

Imports rdMessageLog


Public Class rdDBConn
    Private m_sDatabaseName As String = ""
    Private m_sServerName As String = ""
    Private m_sUserName As String = ""
    Private m_sPassword As String = ""
    Private m_sProvider As rdDatabaseType = rdDatabaseType.UNKNOWN
    Private m_xMessageLog As rdMessageFileLog
    ''' <summary>
    ''' Holds an OleDbConnection, OdbcConnection or SqlConnection, and calls on it are resolved at
    ''' run time.
    ''' </summary>
    Friend m_xConn As Object

    ' tranactions
    Private m_xTransaction As Object
    ''' <summary>
    ''' Gives the transaction returned by the connection's BeginTransaction, or Nothing when none is
    ''' pending.
    ''' </summary>
    Public ReadOnly Property dbTransaction() As Object
        Get
            Return (m_xTransaction)
        End Get
    End Property


#Region "Properties"
    ''' <summary>
    ''' Set by open from its argument before Open is attempted, so it shows the requested type even
    ''' when opening failed.
    ''' </summary>
    Public ReadOnly Property databaseType() As rdDatabaseType
        Get
            Return (m_sProvider)
        End Get
    End Property

    Public Sub New()

        MyBase.New()


    End Sub
    ''' <summary>
    ''' Takes an Object so it can serve SqlException, OleDbException and OdbcException alike. Each
    ''' entry in the Errors collection goes to the debug output and to the log at error level.
    ''' </summary>
    Private Sub DisplaySqlErrors(ByVal myException As Object)
        For i As Integer = 0 To myException.Errors.Count - 1
            System.Diagnostics.Debug.WriteLine("Index #" & i & vbCr & "Error: " & myException.Errors(i).ToString() & vbCr)
            addMessage("Index #" & i & vbCr & "Error: " & myException.Errors(i).ToString() & vbCr, rdLogLevel.rdLogLevelError)
        Next

    End Sub

    ''' <summary>
    ''' Returns True once the new connection is open. Access and OLEDB map to OleDb; SQL Server 6.5,
    ''' MySQL, Oracle, Sybase and UNKNOWN map to ODBC; the other two SQL Server values map to
    ''' SqlClient. Provider errors and invalid-operation errors are logged and give False.
    ''' </summary>
    Public Function open(ByVal sConnectString As String, ByVal eDatabaseType As rdDatabaseType) As Boolean
        Try
            ' A connection that is still open is closed before it is replaced.
            If isOpen() Then close()
            If eDatabaseType = rdDatabaseType.MSAccess Or eDatabaseType = rdDatabaseType.OLEDB Then
                'OLE Database conn
                m_xConn = New OleDbConnection(sConnectString)
            ElseIf eDatabaseType = rdDatabaseType.MSSQLServer65 Or eDatabaseType = rdDatabaseType.mysql Or eDatabaseType = rdDatabaseType.Oracle Or eDatabaseType = rdDatabaseType.Sybase _
            Or eDatabaseType = rdDatabaseType.UNKNOWN Then
                ' ODBC

                m_xConn = New OdbcConnection(sConnectString)

            ElseIf eDatabaseType = rdDatabaseType.MSSQLServer Or eDatabaseType = rdDatabaseType.MSSQLServer_NET Then
                ' pure .NET
                m_xConn = New SqlConnection(sConnectString)
            End If

            m_sProvider = eDatabaseType

            m_xConn.Open()
            open = True
        Catch oException As System.Reflection.TargetInvocationException
            ' A wrapped exception is unwrapped so the caller sees the provider's own error.
            Throw (oException.InnerException)
            'if the server is not started...
        Catch oException As InvalidOperationException
            addMessage("Invalid Operation while opening database connection", rdLogLevel.rdLogLevelError)
            open = False
        Catch oException As System.Data.SqlClient.SqlException
            DisplaySqlErrors(oException)
            open = False
        Catch oException As OleDbException
            DisplaySqlErrors(oException)
            open = False
        Catch oException As OdbcException

            DisplaySqlErrors(oException)
            open = False

        End Try
    End Function

    Public Sub close()
        ' Close is skipped for a connection that is already Closed, but a Broken connection still
        ' gets Close called.
        If Not m_xConn Is Nothing AndAlso m_xConn.State <> System.Data.ConnectionState.Closed Then
            m_xConn.Close()
        End If
        ' A pending transaction ends with its connection.
        m_xTransaction = Nothing


    End Sub

    ''' <summary>
    ''' A missing connection and the Closed and Broken states count as not open, and any other state
    ''' counts as open.
    ''' </summary>
    Public Function isOpen() As Boolean

        If m_xConn Is Nothing Then
            isOpen = False
        Else
            If m_xConn.State = ConnectionState.Closed Or m_xConn.State = ConnectionState.Broken Then
                'closed state
                'broken state
                isOpen = False
            Else
                isOpen = True
            End If
        End If
    End Function
    ''' <summary>
    ''' A Nothing argument is ignored, so an existing log stays in place; otherwise the new log
    ''' replaces the old one.
    ''' </summary>
    Public Sub setMessageLog(ByVal xMessageLog As rdMessageFileLog)

        If Not xMessageLog Is Nothing Then
            If Not m_xMessageLog Is Nothing Then
                'remove it
                m_xMessageLog = Nothing
            End If
            m_xMessageLog = xMessageLog
        End If
    End Sub

    ''' <summary>
    ''' Has no effect until a log has been set.
    ''' </summary>
    Public Sub setLogLevel(ByVal eLogLevel As rdMessageLog.rdLogLevel)
        If Not m_xMessageLog Is Nothing Then
            m_xMessageLog.setLogLevel(eLogLevel)
        End If

    End Sub

    ''' <summary>
    ''' Every error path in this class reports through here, and messages are silently dropped while
    ''' no log is set.
    ''' </summary>
    Public Sub addMessage(ByVal sMsg As String, ByVal eLogLevel As rdMessageLog.rdLogLevel)

        If Not m_xMessageLog Is Nothing Then
            m_xMessageLog.addMessage(sMsg, eLogLevel)
        End If
    End Sub

#End Region

#Region "Transaction interfaces"
    ''' <summary>
    ''' Reports True for every provider type.
    ''' </summary>
    Public Function supportsTransactions() As Boolean
        Return (True)
    End Function

    ''' <summary>
    ''' Called while a transaction is pending, it keeps the existing one and still returns True. An
    ''' InvalidOperationException from the provider is logged and gives False.
    ''' </summary>
    Public Function beginTransaction() As Boolean

        Try

            If m_xTransaction Is Nothing Then
                m_xTransaction = m_xConn.BeginTransaction()
            End If
            beginTransaction = True

        Catch oException As InvalidOperationException
            addMessage("Invalid operation while trying to begin a transaction", rdLogLevel.rdLogLevelError)
            beginTransaction = False
        End Try


    End Function

    Public Function commitTransaction() As Boolean

        Try

            ' With no pending transaction this returns True without doing anything. Clearing the
            ' field afterwards, or after a failure, lets the next beginTransaction start a new one.
            If Not m_xTransaction Is Nothing Then
                m_xTransaction.Commit()
                m_xTransaction = Nothing
            End If
            commitTransaction = True
        Catch oException As InvalidOperationException
            addMessage("Invalid operation while trying to commit a transaction", rdLogLevel.rdLogLevelError)
            m_xTransaction = Nothing
            commitTransaction = False
        End Try


    End Function

    ''' <summary>
    ''' Mirrors commitTransaction: with no pending transaction it returns True, and the field is
    ''' cleared after success or after an InvalidOperationException.
    ''' </summary>
    Public Function rollbackTransaction() As Boolean
        Try

            If Not m_xTransaction Is Nothing Then
                m_xTransaction.Rollback()
                m_xTransaction = Nothing


            End If
            rollbackTransaction = True
        Catch oException As InvalidOperationException
            addMessage("Invalid operation while trying to rollback a transaction", rdLogLevel.rdLogLevelError)
            m_xTransaction = Nothing
            rollbackTransaction = False
        End Try

    End Function

#End Region


#Region "execute function wrapper"
    ''' <summary>
    ''' Builds a command of the class that matches the live connection and binds it to that
    ''' connection. It must follow a successful open, because the connection's type is read before
    ''' the Try.
    ''' </summary>
    Public Function createSQLCommand(ByVal sMySQL As String) As Object

        ' connection must be open to do anything.. and we should always have one
        Dim sOleConnType As String
        Dim sSQLConnType As String

        sOleConnType = "System.Data.OleDb.OleDbConnection"
        ' Both names are upper-cased before they are compared, so the different casing here still
        ' matches System.Data.SqlClient.SqlConnection.
        sSQLConnType = "System.Data.SQLClient.SQLConnection"

        Dim sThisType As String

        System.Diagnostics.Debug.Write(m_xConn.GetType().ToString())

        Try

            sThisType = m_xConn.GetType().ToString()

            If String.Compare(sThisType.ToUpper(), sOleConnType.ToUpper()) = 0 Then
                ' Ole command
                createSQLCommand = New OleDbCommand(sMySQL)
                createSQLCommand.Connection = m_xConn
                Return (createSQLCommand)
            ElseIf String.Compare(sThisType.ToUpper(), sSQLConnType.ToUpper()) = 0 Then
                ' SQL command
                createSQLCommand = New SqlCommand(sMySQL)
                createSQLCommand.Connection = m_xConn

                Return (createSQLCommand)
            Else
                ' Any other connection class, which from open can only be OdbcConnection, gets an
                ' ODBC command.
                createSQLCommand = New OdbcCommand(sMySQL)
                createSQLCommand.Connection = m_xConn

                Return (createSQLCommand)
            End If

        Catch oException As System.Reflection.TargetInvocationException
            ' Provider exceptions are rethrown unchanged here, unlike createDataAdapter, which
            ' logs them.
            Throw (oException.InnerException)

        Catch oException As SqlException

            Throw (oException)

        Catch oException As OleDbException

            Throw (oException)

        Catch oException As OdbcException

            Throw (oException)

        End Try

    End Function


#End Region


#Region "DataAdapter wrapper"

    ''' <summary>
    ''' Chooses the adapter class the same way as createSQLCommand and passes the SQL as the select
    ''' text with the connection typed to its concrete class. On a provider exception it logs the
    ''' errors and returns False in place of an adapter, so callers need to check what comes back.
    ''' </summary>
    Public Function createDataAdapter(ByVal sMySQL As String) As Object
        'a wrapper function to open a new data adapter to the string 
        Dim sOleConnType As String
        Dim sSQLConnType As String

        sOleConnType = "System.Data.OleDb.OleDbConnection"
        sSQLConnType = "System.Data.SQLClient.SQLConnection"

        Dim sThisType As String

        System.Diagnostics.Debug.Write(m_xConn.GetType().ToString())

        Try

            sThisType = m_xConn.GetType().ToString()

            If String.Compare(sThisType.ToUpper(), sOleConnType.ToUpper()) = 0 Then
                Dim myConn As OleDbConnection

                ' Assigning the Object field to a typed variable converts it at run time, and the
                ' branch test has already confirmed its class.
                myConn = m_xConn
                ' Ole command
                createDataAdapter = New OleDbDataAdapter(sMySQL, myConn)

            ElseIf String.Compare(sThisType.ToUpper(), sSQLConnType.ToUpper()) = 0 Then
                ' SQL command

                Dim myConn As SqlConnection

                myConn = m_xConn

                createDataAdapter = New SqlDataAdapter(sMySQL, myConn)

            Else

                Dim myConn As OdbcConnection

                myConn = m_xConn

                createDataAdapter = New OdbcDataAdapter(sMySQL, myConn)

            End If

        Catch oException As System.Reflection.TargetInvocationException
            Throw (oException.InnerException)

        Catch oException As SqlException

            DisplaySqlErrors(oException)
            Return (False)

        Catch oException As OleDbException

            DisplaySqlErrors(oException)
            Return (False)

        Catch oException As OdbcException

            DisplaySqlErrors(oException)
            Return (False)

        End Try

    End Function
#End Region

End Class
