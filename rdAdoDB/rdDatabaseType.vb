''' <summary>
''' Database kinds that rdDBConn.open maps onto OleDb, ODBC or SqlClient connections.
''' </summary>
Public Enum rdDatabaseType
    MSAccess = 1   'access database
    MSSQLServer = 2
    MSSQLServer65 = 3
    mysql = 4
    Oracle = 5
    Sybase = 6
    MSSQLServer_NET = 7
    OLEDB = 8
    UNKNOWN = 9

    numEntries = 10
End Enum
