' Test helpers: a working directory with a management database made from the shipped schema,
' the editor control hosted as frmMain hosts it, and an answerer for the modal dialogs a job shows.
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Windows.Forms

Friend Module TestSupport

    Friend ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' A new working directory, made current, holding rdDataManager.mdb made from the shipped
    ''' schema and the shipped access_src, as the start command leaves the program's folder.
    ''' </summary>
    Friend Function NewWorkDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "rdtest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        File.Copy(Path.Combine(BinDir, "access_src"), Path.Combine(sDir, "access_src"))
        Using xConn As New OdbcConnection("Driver=SQLite3;Database=" & Path.Combine(sDir, "rdDataManager.mdb"))
            xConn.Open()
            Using xCommand As New OdbcCommand(File.ReadAllText(Path.Combine(BinDir, "rdDataManager.sql")), xConn)
                xCommand.ExecuteNonQuery()
            End Using
        End Using
        Environment.CurrentDirectory = sDir
        Return sDir
    End Function

    Friend Function JetConnectString(ByVal sFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile
    End Function

    Friend Const MariaDB As String = "Driver={MariaDB Unicode};Server=localhost;Socket=/run/mysqld/mysqld.sock;Database=rdtest;Uid=rdtest;Pwd=rdtest"

    Friend Function SQLiteFile(ByVal sFile As String) As String
        Return "Driver=SQLite3;Database=" & sFile & ";NoCreat=1"
    End Function

    ''' <summary>
    ''' Runs statements on an ODBC connection string; a statement with parameters takes the
    ''' values that follow it.
    ''' </summary>
    Friend Sub Exec(ByVal sConnect As String, ByVal sSQL As String, ParamArray xValues() As Object)
        Using xConn As New OdbcConnection(sConnect)
            xConn.Open()
            Using xCommand As New OdbcCommand(sSQL, xConn)
                For Each xValue As Object In xValues
                    xCommand.Parameters.AddWithValue("?", xValue)
                Next
                xCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The rows of a query, each as its values joined with "|".
    ''' </summary>
    Friend Function Rows(ByVal sConnect As String, ByVal sSQL As String) As List(Of String)
        Dim xRows As New List(Of String)
        Using xConn As New OdbcConnection(sConnect)
            xConn.Open()
            Using xReader As OdbcDataReader = New OdbcCommand(sSQL, xConn).ExecuteReader()
                Do While xReader.Read()
                    Dim sValues(xReader.FieldCount - 1) As String
                    For i As Integer = 0 To xReader.FieldCount - 1
                        sValues(i) = CStr(xReader(i))
                    Next
                    xRows.Add(String.Join("|", sValues))
                Loop
            End Using
        End Using
        Return xRows
    End Function

    ''' <summary>
    ''' Stores a script in the management database; each step is "Command|script".
    ''' </summary>
    Friend Sub StoreScript(ByVal sDir As String, ByVal sName As String, ParamArray sSteps() As String)
        For i As Integer = 0 To sSteps.Length - 1
            Dim sParts() As String = sSteps(i).Split(New Char() {"|"c}, 2)
            Exec(SQLiteFile(Path.Combine(sDir, "rdDataManager.mdb")), "INSERT INTO tbl_scripts VALUES (?, ?, ?, ?)", sName, i + 1, sParts(0), sParts(1))
        Next
    End Sub

    ''' <summary>
    ''' The editor control on a shown form, pointed at the management database as frmMain
    ''' points it: once the control has loaded, or with bBeforeLoad before.
    ''' </summary>
    Friend Function NewEditor(ByVal sDir As String, Optional ByVal bBeforeLoad As Boolean = False) As rdDataScript.rdDataScript
        Dim xForm As New Form
        Dim xEdit As New rdDataScript.rdDataScript
        xForm.Controls.Add(xEdit)
        If Not bBeforeLoad Then xForm.Show()
        xEdit.managementDatabaseType = rdAdoDB.rdDatabaseType.MSAccess
        xEdit.managementConnectString = JetConnectString(sDir & "\rdDataManager.mdb")
        xForm.Show()
        Return xEdit
    End Function

    ''' <summary>
    ''' Clicks a toolbar button of the editor by its position: the toolbar raises ButtonClick.
    ''' </summary>
    Friend Sub ClickTool(ByVal xEdit As rdDataScript.rdDataScript, ByVal iButton As Integer)
        Dim xOnClick As MethodInfo = GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        xOnClick.Invoke(xEdit.toolBar, New Object() {New ToolBarButtonClickEventArgs(xEdit.toolBar.Buttons(iButton))})
    End Sub


    ''' <summary>
    ''' Reads a file that another writer still holds open.
    ''' </summary>
    Friend Function ReadShared(ByVal sFile As String) As String()
        Using xReader As New StreamReader(New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return xReader.ReadToEnd().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

End Module

''' <summary>
''' Answers each modal dialog that opens while it lives, in order, from a Windows Forms timer on
''' the test's own thread: an answer is a DialogResult, or an Action(Of Form) that closes the
''' dialog itself. A dialog beyond the answers given is cancelled. Shown collects what each
''' dialog said (a message box's text, else the dialog's title).
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private WithEvents m_xTimer As New Timer
    Private ReadOnly m_xAnswers As New Queue(Of Object)
    Private ReadOnly m_xAnswered As New List(Of Form)
    Friend ReadOnly Shown As New List(Of String)
    ''' <summary>
    ''' Also writes what each dialog said to the console, for a parent process to read.
    ''' </summary>
    Friend Echo As Boolean

    Friend Sub New(ParamArray xAnswers() As Object)
        For Each xAnswer As Object In xAnswers
            m_xAnswers.Enqueue(xAnswer)
        Next
        m_xTimer.Interval = 50
        m_xTimer.Start()
    End Sub

    Private Sub answer(ByVal sender As Object, ByVal e As EventArgs) Handles m_xTimer.Tick
        ' A file dialog shows the same form each time it opens.
        m_xAnswered.RemoveAll(Function(xForm) Not xForm.Visible)
        For Each xForm As Form In Application.OpenForms
            If xForm.Modal AndAlso xForm.Visible AndAlso Not m_xAnswered.Contains(xForm) Then
                m_xAnswered.Add(xForm)
                Dim xText As FieldInfo = xForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Shown.Add(If(xText Is Nothing, xForm.Text, CStr(xText.GetValue(xForm))))
                If Echo Then Console.WriteLine("dialog: " & Shown(Shown.Count - 1))
                Dim xAnswer As Object = If(m_xAnswers.Count > 0, m_xAnswers.Dequeue(), DialogResult.Cancel)
                If TypeOf xAnswer Is DialogResult Then
                    xForm.DialogResult = CType(xAnswer, DialogResult)
                Else
                    CType(xAnswer, Action(Of Form))(xForm)
                End If
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_xTimer.Dispose()
    End Sub

End Class
