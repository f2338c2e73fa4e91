''' <summary>
''' Maps a column type name from one database type to the same type in another, and only SQL Server
''' to SQL Server or its .NET variant is supported. The constructor fills a list of SQL Server type
''' names by position and copies it into one row per destination database type. convertType finds
''' the source name's position in that list and reads the same position from the destination row. An
''' unsupported pair or an unknown name gives vbNullString.
''' </summary>
Public Class rdDBTypeConverter
    Private m_sMSSQLServerDataTypes(rdMSSQLTypes.iNumEntries) As String

    Private m_sDataType(1, 1) As String

    Public Sub New()
        Dim index As Integer
        Dim upbound As Integer
        upbound = rdMSSQLTypes.iNumEntries
        ' The ReDim replaces the placeholder array: rows are indexed by database type enum value,
        ' columns by type position. Only the two SQL Server rows are filled and the rest stay
        ' Nothing.
        ReDim m_sDataType(rdAdoDB.rdDatabaseType.numEntries, upbound)
        m_sMSSQLServerDataTypes(0) = "bigint"
        m_sMSSQLServerDataTypes(19) = "binary"
        m_sMSSQLServerDataTypes(4) = "bit"
        m_sMSSQLServerDataTypes(13) = "char"
        m_sMSSQLServerDataTypes(11) = "datetime"
        m_sMSSQLServerDataTypes(5) = "decimal"
        m_sMSSQLServerDataTypes(9) = "float"
        m_sMSSQLServerDataTypes(21) = "image"
        m_sMSSQLServerDataTypes(1) = "int"
        m_sMSSQLServerDataTypes(7) = "money"
        m_sMSSQLServerDataTypes(16) = "nchar"
        m_sMSSQLServerDataTypes(18) = "ntext"
        m_sMSSQLServerDataTypes(6) = "numeric"
        m_sMSSQLServerDataTypes(17) = "nvarchar"
        m_sMSSQLServerDataTypes(10) = "real"
        m_sMSSQLServerDataTypes(12) = "smalldatetime"
        m_sMSSQLServerDataTypes(2) = "smallint"
        m_sMSSQLServerDataTypes(8) = "smallmoney"
        m_sMSSQLServerDataTypes(15) = "text"
        m_sMSSQLServerDataTypes(3) = "tinyint"
        m_sMSSQLServerDataTypes(20) = "varbinary"
        m_sMSSQLServerDataTypes(14) = "varchar"
        ' Copies positions 0 to iNumEntries - 1, so any slot at or beyond iNumEntries is not
        ' copied.
        For index = 0 To rdMSSQLTypes.iNumEntries - 1
            m_sDataType(rdAdoDB.rdDatabaseType.MSSQLServer, index) = m_sMSSQLServerDataTypes(index)
            m_sDataType(rdAdoDB.rdDatabaseType.MSSQLServer_NET, index) = m_sMSSQLServerDataTypes(index)
        Next index
    End Sub

    Public Function convertType(ByVal eSrcDatabaseType As rdAdoDB.rdDatabaseType, ByVal sSrcType As String, ByVal eDestDatabaseType As rdAdoDB.rdDatabaseType) As String

        Dim bFound As Boolean
        Dim i As Integer
        Dim iPosition As Integer = 0
        If eSrcDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer Then Return vbNullString
        If (eDestDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer) And (eDestDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer_NET) Then Return vbNullString

        bFound = False
        Select Case eSrcDatabaseType
            Case rdAdoDB.rdDatabaseType.MSSQLServer
                i = 0
                Do While i < rdMSSQLTypes.iNumEntries
                    ' String.Compare with no options is case sensitive, so "INT" does not match
                    ' "int". The loop keeps going after a match, and each name is distinct, so at
                    ' most one position matches.
                    If String.Compare(sSrcType, m_sMSSQLServerDataTypes(i)) = 0 Then
                        bFound = True
                        iPosition = i
                    End If
                    i = i + 1
                Loop


        End Select
        If Not bFound Then Return vbNullString
        ' The destination enum value is used directly as the row index. Rows 2 and 7, the two
        ' accepted destinations, are filled.
        Return m_sDataType(eDestDatabaseType, iPosition)
    End Function
End Class
