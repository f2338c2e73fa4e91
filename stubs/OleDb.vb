' Stand-in for System.Data.OleDb and the Jet (Access) engine, which Mono does not provide.
' Only the members this program calls are here. Each class hands on to System.Data.Odbc with
' the SQLite3 ODBC driver: the Data Source of the OLE DB connection string is an SQLite file,
' opened without being created, so a missing file fails as it does with Jet.
' The file is linked into each project that names OleDb; Friend keeps those copies apart.
Imports System.Data.Odbc

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Friend m_xOdbc As New OdbcConnection
        Private m_sConnectString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal sConnectString As String)
            ConnectionString = sConnectString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return m_sConnectString
            End Get
            Set(ByVal Value As String)
                m_sConnectString = Value
            End Set
        End Property

        Public ReadOnly Property DataSource() As String
            Get
                Dim xBuilder As New Common.DbConnectionStringBuilder
                xBuilder.ConnectionString = m_sConnectString
                If xBuilder.ContainsKey("Data Source") Then
                    Return CStr(xBuilder("Data Source")).Replace("\", IO.Path.DirectorySeparatorChar)
                End If
                Return ""
            End Get
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                Return m_xOdbc.State
            End Get
        End Property

        Public Sub Open()
            m_xOdbc.ConnectionString = "Driver=SQLite3;Database=" & DataSource & ";NoCreat=1"
            Try
                m_xOdbc.Open()
            Catch ex As OdbcException
                Throw New OleDbException(ex)
            End Try
        End Sub

        Public Sub Close()
            m_xOdbc.Close()
        End Sub

        Public Function BeginTransaction() As OdbcTransaction
            Return m_xOdbc.BeginTransaction()
        End Function
    End Class

    Friend Class OleDbCommand
        Private m_xCommand As OdbcCommand

        Public Sub New(ByVal sSQL As String)
            m_xCommand = New OdbcCommand(sSQL)
        End Sub

        Public WriteOnly Property Connection() As OleDbConnection
            Set(ByVal Value As OleDbConnection)
                m_xCommand.Connection = Value.m_xOdbc
            End Set
        End Property

        Public WriteOnly Property Transaction() As OdbcTransaction
            Set(ByVal Value As OdbcTransaction)
                m_xCommand.Transaction = Value
            End Set
        End Property

        Public Function ExecuteReader(ByVal eBehavior As CommandBehavior) As OdbcDataReader
            Return m_xCommand.ExecuteReader(eBehavior)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return m_xCommand.ExecuteNonQuery()
        End Function
    End Class

    Friend Class OleDbDataAdapter
        Private m_xAdapter As OdbcDataAdapter

        Public Sub New(ByVal sSQL As String, ByVal xConn As OleDbConnection)
            m_xAdapter = New OdbcDataAdapter(sSQL, xConn.m_xOdbc)
        End Sub

        Public Function Fill(ByVal xDataSet As DataSet, ByVal sTableName As String) As Integer
            Return m_xAdapter.Fill(xDataSet, sTableName)
        End Function
    End Class

    Friend Class OleDbException
        Inherits Runtime.InteropServices.ExternalException

        Private m_xErrors As OdbcErrorCollection

        Public Sub New(ByVal ex As OdbcException)
            MyBase.New(ex.Message, ex.ErrorCode)
            m_xErrors = ex.Errors
        End Sub

        Public ReadOnly Property Errors() As OdbcErrorCollection
            Get
                Return m_xErrors
            End Get
        End Property
    End Class

End Namespace
