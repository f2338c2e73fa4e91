''' <summary>
''' Two enumerations number SQL Server column types and script commands from zero upward, and each
''' ends with a member whose value equals the count of the members before it.
''' </summary>
Public Enum rdMSSQLTypes
  ms_BigInt = 0
  ms_Int
  ms_SmallInt
  ms_TinyInt
  ms_Bit
  ms_Decimal
  ms_Numeric
  ms_Money
  ms_Smallmoney
  ms_Float
  ms_Real
  ms_Datetime
  ms_SmallDatetime
  ms_Char
  ms_Varchar
  ms_Text
  ms_NChar
  ms_NVarchar
  ms_NText
  ms_Binary
  ms_Varbinary
  ms_Image
  ''' <summary>
  ''' This member equals 22, since ms_BigInt is 0 and ms_Image is 21.
  ''' </summary>
  iNumEntries
End Enum

Public Enum rdScriptCommands
  rdRemark = 0
  rdDBConnect
  rdDBDisconnect
  rdSQL
  rdBeginTrans
  rdCommitTrans
  rdRollbackTrans
  rdGoto
  rdPrompt
  rdMessage
  rdOutXML
  rdCreateDatabase
  rdDropDatabase
  rdCreateTable
  rdDropTable
  rdCopyTableData
  ''' <summary>
  ''' This member equals 16, one past rdCopyTableData at 15.
  ''' </summary>
  rdNumCommands
End Enum
