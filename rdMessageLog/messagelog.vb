' Filters log messages by a severity threshold and either keeps them in memory as entries or
' writes them to a text file with a timestamp. rdMessageLog keeps any message whose level is at or
' above the threshold as an rdMessageLogEntry. rdMessageFileLog replaces that path with file
' output and opens a default file on the first message if open was never called. An unset
' threshold is zero, which is rdLogLevelAll, so every message passes.
Imports System.IO


Public Enum rdTimeStampFormat
  rdTimeStampLongFormat = 1
  rdTimeStampShortFormat = 2
End Enum

Public Enum rdFileStatus
  rdFileClosed = 0
  rdFileOpen = 1
End Enum


Public Class rdMessageLogEntry
  
  Private m_sMessage As String
  Private m_eLogLevel As rdLogLevel
  
  Public ReadOnly Property errorMessage() As String
    Get
      Return m_sMessage
    End Get
  End Property
  
  Public ReadOnly Property logLevel() As rdLogLevel
    Get
      Return m_eLogLevel
    End Get
  End Property
  
  Public Sub New(ByVal sMessage As String, ByVal eLogLevel As rdLogLevel)
    m_sMessage = sMessage
    m_eLogLevel = eLogLevel
  End Sub
  
End Class


Public Class rdMessageLog
  
  Private m_xMessages As New Collection
  Protected m_eLogLevel As rdLogLevel
  Private m_eTimeStampFormat As rdTimeStampFormat

  ' Methods
  Public Sub setLogLevel(ByVal eLogLevel As rdLogLevel)
    m_eLogLevel = eLogLevel
  End Sub
  
  Public Sub setTimeStampFormat(ByVal eTimeStampFormat As rdTimeStampFormat)
    m_eTimeStampFormat = eTimeStampFormat
  End Sub

  ''' <summary>
  ''' Any format other than long falls through to the short form, including the unset value of zero.
  ''' </summary>
  Protected Function getTimeStamp() As String
    Dim currenttime As System.DateTime = System.DateTime.Now
    If m_eTimeStampFormat = rdTimeStampFormat.rdTimeStampLongFormat Then
      Return currenttime.ToLongDateString & " - " & currenttime.ToLongTimeString
    End If
    
    ' rdTimeStampShortFormat
    Return currenttime.ToShortDateString & " - " & currenttime.ToShortTimeString
  End Function
  
  Public Overridable Sub addMessage(ByVal sMsg As String, ByVal eLogLevel As rdLogLevel)
    ' With the threshold at rdLogLevelWarning (8), an rdLogLevelError (10) message is kept and an
    ' rdLogLevelSQL (2) message is dropped.
    If eLogLevel >= m_eLogLevel Then
      m_xMessages.Add(New rdMessageLogEntry(sMsg, eLogLevel))
    End If
  End Sub
  
  Private Sub clearMessages()
    ' Collection does not supply a clear function
    Do While (m_xMessages.Count > 0)
      ' Collection indexes start at 1, so removing the first item until the count reaches zero
      ' empties it.
      m_xMessages.Remove(1)
    Loop
  End Sub
  
End Class


Public Class rdMessageFileLog
  Inherits rdMessageLog
  
  Private m_sLogFileName As String
  Private m_eFileStatus As rdFileStatus
  Private m_fStreamWriter As StreamWriter

  ' Methods
  Private Function isOpen() As Boolean
    Return m_eFileStatus = rdFileStatus.rdFileOpen
  End Function
  
  Private Sub close()
    If Not m_fStreamWriter Is Nothing Then
      ' A failed flush is ignored so the writer is still closed and the status reset.
      Try
        m_fStreamWriter.Flush()
      Catch ex As Exception
      End Try
      
      ' Close file
      m_fStreamWriter.Close()
      m_eFileStatus = rdFileStatus.rdFileClosed
    End If
  End Sub
  
  Public Function open(ByVal sFileName As String) As Boolean
    Dim sTheFileName As String
    ' Nothing and an empty string compare equal here, so both select the default file in the
    ' current directory.
    If sFileName = vbNullString Then
      sTheFileName = ".\messageLog.log"
    Else
      sTheFileName = sFileName
    End If
    Try
      ' A file opened before is closed first. CreateText replaces any existing file.
      close()
      m_fStreamWriter = File.CreateText(sTheFileName)
      m_eFileStatus = rdFileStatus.rdFileOpen
      Return True
      
    Catch ex As IOException
      Debug.WriteLine("An error occured: " & ex.Message)
      Return False
    Catch ex As UnauthorizedAccessException
      Debug.WriteLine("An error occured: " & ex.Message)
      Return False
    End Try
  End Function
  
  Public Overrides Sub addMessage(ByVal sMsg As String, ByVal eLogLevel As rdLogLevel)
    ' The set level applies as in rdMessageLog, and with no file that opens the message is dropped.
    If eLogLevel < m_eLogLevel Then Exit Sub
    If Not Me.isOpen Then
      ' Passing Nothing makes open use the default file name, replacing any existing file there.
      If Not Me.open(Nothing) Then Exit Sub
    End If
    Dim sTextOut As String
    ' A line reads as the timestamp, then " = ", then the message.
    sTextOut = Me.getTimeStamp & " = " & sMsg
    Try
      m_fStreamWriter.WriteLine(sTextOut)
      ' Flushing after each line keeps the file current without needing close.
      m_fStreamWriter.Flush()
    Catch ex As IOException
      Debug.WriteLine("An error occured: " & ex.Message)
    End Try
  End Sub
  
End Class



''' <summary>
''' Higher values are more severe, because both filters compare these numbers.
''' </summary>
Public Enum rdLogLevel
  rdLogLevelError = 10
  rdLogLevelWarning = 8
  rdLogLevelMessage = 6
  rdLogLevelSQL = 2
  rdLogLevelDebug = 1
  rdLogLevelAll = 0
End Enum


Public Enum rdErrors
  rdUnknownError = -99
  rdOK = 0
End Enum
