' The start-up tests run the program in a child process through this entry point: it answers
' every dialog with OK, writes what each said, and starts the program as its Sub Main does. With
' the argument "exit" or "close" it then ends the program from the main window.
Imports System.Windows.Forms

Friend Module ChildProgram

    Private m_sAction As String
    Private WithEvents m_xTimer As New Timer

    Public Sub Main(ByVal sArgs() As String)
        m_sAction = If(sArgs.Length > 0, sArgs(0), "")
        Dim xAnswers As New DialogAnswerer(DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK)
        xAnswers.Echo = True
        m_xTimer.Interval = 50
        m_xTimer.Start()
        rdDataManager.frmMain.Main()
        Console.WriteLine("ended")
    End Sub

    Private Sub watchMainWindow(ByVal sender As Object, ByVal e As EventArgs) Handles m_xTimer.Tick
        For Each xMain As rdDataManager.frmMain In Application.OpenForms.OfType(Of rdDataManager.frmMain)()
            m_xTimer.Stop()
            AddHandler xMain.Shown, AddressOf endFromMainWindow
        Next
    End Sub

    Private Sub endFromMainWindow(ByVal sender As Object, ByVal e As EventArgs)
        Dim xMain As rdDataManager.frmMain = CType(sender, rdDataManager.frmMain)
        Console.WriteLine("main window: " & xMain.Text)
        If m_sAction = "exit" Then xMain.miExit.PerformClick()
        If m_sAction = "close" Then xMain.Close()
    End Sub

End Module
