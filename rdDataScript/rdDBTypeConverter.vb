Public Class rdDBTypeConverter
    Private m_sMSSQLServerDataTypes(rdMSSQLTypes.iNumEntries) As String

    Private m_sDataType(1, 1) As String

    Public Sub New()
        Dim index As Integer
        Dim upbound As Integer
        upbound = rdMSSQLTypes.iNumEntries
        ' Rows are indexed by destination database type and columns by the position of the source
        ' type name, so both tables must keep the same slot order.
        ReDim m_sDataType(rdAdoDB.rdDatabaseType.numEntries, upbound)
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_BigInt) = "bigint"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Binary) = "binary"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Bit) = "bit"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Char) = "char"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Datetime) = "datetime"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Decimal) = "decimal"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Float) = "float"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Image) = "image"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Int) = "int"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Money) = "money"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_NChar) = "nchar"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_NText) = "ntext"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Numeric) = "numeric"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_NVarchar) = "nvarchar"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Real) = "real"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_SmallDatetime) = "smalldatetime"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_SmallInt) = "smallint"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Smallmoney) = "smallmoney"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Text) = "text"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_TinyInt) = "tinyint"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Varbinary) = "varbinary"
        m_sMSSQLServerDataTypes(rdMSSQLTypes.ms_Varchar) = "varchar"
        For index = 0 To rdMSSQLTypes.iNumEntries - 1
            m_sDataType(rdAdoDB.rdDatabaseType.MSSQLServer, index) = m_sMSSQLServerDataTypes(index)
            m_sDataType(rdAdoDB.rdDatabaseType.MSSQLServer_NET, index) = m_sMSSQLServerDataTypes(index)
        Next index
    End Sub

    Public Function convertType(ByVal eSrcDatabaseType As rdAdoDB.rdDatabaseType, ByVal sSrcType As String, ByVal eDestDatabaseType As rdAdoDB.rdDatabaseType) As String

        Dim bFound As Boolean
        Dim i As Integer
        Dim iPosition As Integer = 0
        ' Unsupported source or destination types return Nothing rather than raising an error.
        If eSrcDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer Then Return vbNullString
        If (eDestDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer) And (eDestDatabaseType <> rdAdoDB.rdDatabaseType.MSSQLServer_NET) Then Return vbNullString

        bFound = False
        Select Case eSrcDatabaseType
            Case rdAdoDB.rdDatabaseType.MSSQLServer
                i = 0
                Do While i < rdMSSQLTypes.iNumEntries
                    ' The comparison is case-sensitive, so "INT" finds no match. A Nothing
                    ' sSrcType also finds no match.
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
