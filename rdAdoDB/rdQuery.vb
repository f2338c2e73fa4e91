Imports System.Reflection
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports rdMessageLog
#Const CLASS_ID = 10

''' <summary>
''' Wraps the schema table that a data reader returns, where each row of that table describes one
''' column of the result set.
''' </summary>
Public Class rdQuerySchema
    ''' <summary>
    ''' Stays Nothing when the constructor receives Nothing, so every getter below then fails with a
    ''' NullReferenceException.
    ''' </summary>
    Private m_xMetaData As DataTable
    ''' <summary>
    ''' Values are column positions inside the schema table, not positions in the result set.
    ''' </summary>
    Private Enum rdMetaDataCols
        rdFieldName = 0   'Column Name - String
        rdFieldType = 14   'Data Type - Number
    End Enum

    ''' <summary>
    ''' GetSchemaTable is called late-bound here, so any reader object that has that method works,
    ''' and an object without it fails at run time.
    ''' </summary>
    Public Sub New(ByVal xDataReader As Object)
        If Not (xDataReader Is Nothing) Then
            m_xMetaData = xDataReader.GetSchemaTable()
        End If
    End Sub

    ''' <summary>
    ''' Chosen at compile time when the argument is statically typed as OleDbDataReader, and it
    ''' behaves the same as the Object overload.
    ''' </summary>
    Public Sub New(ByVal xDataReader As OleDbDataReader)
        If Not (xDataReader Is Nothing) Then
            m_xMetaData = xDataReader.GetSchemaTable()
        End If
    End Sub

    ''' <summary>
    ''' The schema table has one row per result column, so its row count is the number of columns
    ''' the query returned.
    ''' </summary>
    Public Function getNumCols() As Integer
        Return m_xMetaData.Rows.Count
    End Function

    Public Function getColumnName(ByVal iColNum As Integer) As String
        ' iColNum is zero-based and an out-of-range value throws, while a DBNull name comes back
        ' as "".
        Return rdQuery.notDBNullS(m_xMetaData.Rows(iColNum).Item(rdMetaDataCols.rdFieldName))
    End Function

    Public Function getColDataType(ByVal iColNum As Integer) As Integer
        ' A DBNull type code comes back as 0.
        Return rdQuery.notDBNullI(m_xMetaData.Rows(iColNum).Item(rdMetaDataCols.rdFieldType))
    End Function


End Class
Public Class rdQuery
    ''' <summary>
    ''' Holds the SQL text of the most recent execute or executeAction call, set before the command
    ''' runs.
    ''' </summary>
    Private m_sMySQL As String

    Public Sub New()
        m_sMySQL = Nothing
    End Sub
    ''' <summary>
    ''' myException is late-bound and must expose an Errors collection, which SqlException,
    ''' OleDbException and OdbcException all do, and each entry goes both to debug output and to the
    ''' connection's log at error level.
    ''' </summary>
    Private Sub DisplaySqlErrors(ByVal xConn As rdDBConn, ByVal myException As Object)

        For i As Integer = 0 To myException.Errors.Count - 1
            System.Diagnostics.Debug.WriteLine("Index #" & i & ControlChars.Cr & _
                "Error: " & myException.Errors(i).ToString() & ControlChars.Cr)

            xConn.addMessage("Index #" & i & ControlChars.Cr & _
                 "Error: " & myException.Errors(i).ToString() & ControlChars.Cr, _
                 rdLogLevel.rdLogLevelError)
        Next

    End Sub

    ''' <summary>
    ''' Only DBNull is replaced, so Nothing and non-string values pass through unchanged as Object.
    ''' </summary>
    Public Shared Function notDBNullS(ByVal xVal As Object) As Object
        If (IsDBNull(xVal)) Then
            Return ""
        Else
            Return xVal
        End If
    End Function
    ''' <summary>
    ''' Returns 0 only for DBNull, and any other value comes back as it was.
    ''' </summary>
    Public Shared Function notDBNullI(ByVal xVal As Object) As Object
        If (IsDBNull(xVal)) Then
            Return 0
        Else
            Return xVal
        End If
    End Function

    ''' <summary>
    ''' Returns True on success, and every failure leaves as an exception, so callers never see
    ''' False. The new reader and its schema are both handed back through the ByRef arguments.
    ''' </summary>
    Public Function execute(ByVal xConn As rdDBConn, _
           ByVal sMySQL As String, _
           ByRef xDataReader As Object, _
           Optional ByRef xSchema As rdQuerySchema = Nothing) As Boolean

        Dim cmdSQL As Object
        Dim sOleConnType As String = "System.Data.OleDb.OleDbConnection"
        Dim sSQLConnType As String = "System.Data.SQLClient.SQLConnection"
        Dim sThisType As String

        System.Diagnostics.Debug.Write(xConn.m_xConn.GetType().ToString())

        Try
            sThisType = xConn.m_xConn.GetType().ToString()

            ' The full type name is compared case-insensitively, so
            ' System.Data.SqlClient.SqlConnection matches sSQLConnType, but a subclass of either
            ' connection type does not match.
            If String.Compare(sThisType.ToUpper(), sOleConnType.ToUpper()) = 0 Then
                cmdSQL = New OleDbCommand(sMySQL)
            ElseIf String.Compare(sThisType.ToUpper(), sSQLConnType.ToUpper()) = 0 Then
                cmdSQL = New SqlCommand(sMySQL)
            Else
                ' Every unmatched connection type gets an OdbcCommand, and assigning a connection
                ' of another provider to it then fails at the next line.
                cmdSQL = New OdbcCommand(sMySQL)
            End If

            cmdSQL.Connection = xConn.m_xConn
            ' The command joins the connection's open transaction so the statement runs inside it.
            If Not xConn.dbTransaction Is Nothing Then
                cmdSQL.Transaction = xConn.dbTransaction
            End If
            m_sMySQL = sMySQL
            xConn.addMessage(sMySQL, rdLogLevel.rdLogLevelSQL)

            ' A reader from an earlier call can be passed back in, and it is closed before the
            ' ByRef argument is overwritten so it is not left open.
            If Not (xDataReader Is Nothing) Then
                If xDataReader.IsClosed = False Then
                    xDataReader.Close()
                End If
            End If

            xDataReader = cmdSQL.ExecuteReader(CommandBehavior.Default)
            ' The schema is rebuilt on every call, replacing whatever xSchema held.
            xSchema = New rdQuerySchema(xDataReader)

            Return True
        Catch ex As System.Reflection.TargetInvocationException
            Throw ex.InnerException
        Catch ex As SqlException
            ' Provider errors are logged one by one before being rethrown.
            DisplaySqlErrors(xConn, ex)
            Throw ex
        Catch ex As OleDbException
            DisplaySqlErrors(xConn, ex)
            Throw ex
        Catch ex As OdbcException
            DisplaySqlErrors(xConn, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Selects and binds the command the same way as execute but runs ExecuteNonQuery, and the
    ''' affected-row count is kept only locally. Provider errors are rethrown without logging.
    ''' </summary>
    Public Function executeAction(ByVal xConn As rdDBConn, _
           ByVal sMySQL As String) As Boolean
        Dim iRecordsAffected As Integer

        Dim cmdSQL As Object
        Dim sOleConnType As String = "System.Data.OleDb.OleDbConnection"
        Dim sSQLConnType As String = "System.Data.SQLClient.SQLConnection"
        Dim sThisType As String

        System.Diagnostics.Debug.Write(xConn.m_xConn.GetType().ToString())

        Try
            sThisType = xConn.m_xConn.GetType().ToString()

            If String.Compare(sThisType.ToUpper(), sOleConnType.ToUpper()) = 0 Then
                cmdSQL = New OleDbCommand(sMySQL)
            ElseIf String.Compare(sThisType.ToUpper(), sSQLConnType.ToUpper()) = 0 Then
                cmdSQL = New SqlCommand(sMySQL)
            Else
                cmdSQL = New OdbcCommand(sMySQL)
            End If
            cmdSQL.Connection = xConn.m_xConn
            If Not xConn.dbTransaction Is Nothing Then
                cmdSQL.Transaction = xConn.dbTransaction
            End If
            m_sMySQL = sMySQL
            xConn.addMessage(sMySQL, rdLogLevel.rdLogLevelSQL)

            iRecordsAffected = cmdSQL.ExecuteNonQuery()

            Return True
        Catch ex As System.Reflection.TargetInvocationException
            Throw ex.InnerException
        Catch ex As SqlException
            Throw ex
        Catch ex As OleDbException
            Throw ex
        Catch ex As OdbcException
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Doubles each single quote for use inside a SQL string literal, so O'Brien becomes O''Brien,
    ''' and Nothing becomes "".
    ''' </summary>
    Public Function fixQuote(ByVal sValue As String) As String
        If sValue Is Nothing Then
            Return ""
        Else
            Return sValue.Replace("'", "''")
        End If
    End Function
    ''' <summary>
    ''' Turns a value into SQL literal text, choosing numeric, quoted string, quoted date or hex
    ''' binary by the value's run-time type name.
    ''' </summary>
    Public Function prepData(ByVal xData As Object) As String
        Dim lDataPos As Long
        Dim lLength As Long

        Dim xValue As String

        Dim bIsNumeric As Boolean = False
        Dim bIsString As Boolean = False
        Dim bIsDate As Boolean = False
        Dim bIsBinary As Boolean = False

        If xData Is Nothing Then
            Return ""
        End If
        ' A database null, as Copy Table Data reads it, is written as the SQL keyword.
        If IsDBNull(xData) Then
            Return "NULL"
        End If

        Dim xType As System.Type
        xType = xData.GetType

        Debug.WriteLine("xType = " & xType.ToString)
        Debug.WriteLine("Value = " & xData.ToString)

        ' Types outside these lists, such as Decimal or Boolean, reach the Else branch and are
        ' quoted as strings, so Decimal 1.5 becomes '1.5' and True becomes 'True'.
        If String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Byte".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.SByte".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Double".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Single".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.int16".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.int32".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.int64".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.uint16".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.uint32".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.uint64".ToUpper)) = 0 Then

            bIsNumeric = True

        ElseIf String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Char".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.String".ToUpper)) = 0 Then

            bIsString = True
        ElseIf String.Compare(Trim(xType.ToString.ToUpper), Trim("System.DateTime".ToUpper)) = 0 _
            Or String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Timespan".ToUpper)) = 0 Then

            ' DateTime is written as yyyy-MM-dd HH:mm:ss, and TimeSpan by its default text, so 1
            ' hour 30 minutes becomes '01:30:00'.
            bIsDate = True

        ElseIf String.Compare(Trim(xType.ToString.ToUpper), Trim("System.Byte[]".ToUpper)) = 0 Then

            ' Only a byte array matches here, and other array types fall through to the string
            ' branch.
            bIsBinary = True

        Else
            System.Diagnostics.Debug.WriteLine("Unknown Data type " & xType.ToString & ", using string.")

            bIsString = True
        End If
        If bIsNumeric = True Then
            ' Numbers are written unquoted using their own text form, so Int32 42 becomes 42.
            xValue = "" & xData 'Leave as is
        ElseIf bIsString = True Then
            ' A Char is converted to String to pass through fixQuote, so It's becomes 'It''s'.
            xValue = "'" & fixQuote(xData) & "'"
        ElseIf bIsDate = True Then
            ' Dates take one fixed form, whatever the machine's culture.
            xValue = "'" & String.Format(Globalization.CultureInfo.InvariantCulture, If(TypeOf xData Is DateTime, "{0:yyyy-MM-dd HH:mm:ss}", "{0}"), xData) & "'"
        ElseIf bIsBinary = True Then
            ' Each byte becomes two hex digits with a leading zero kept by Right, so bytes 10 and
            ' 255 give 0x0AFF, and an empty array gives just 0x.
            lLength = xData.length
            xValue = "0x"
            For lDataPos = 0 To lLength - 1
                xValue = xValue & Right("00" & Hex(xData(lDataPos)), 2)
            Next
        End If

        Return xValue
    End Function

End Class
