' The jobs of the main window: start-up with the evaluation check, and the File and Help menus.
' Mono's registry is a folder of the tests' own (MONO_REGISTRY_PATH, set by tests/run).
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class MainFormTests

    ''' <summary>
    ''' Backslashes are not escape characters in Visual Basic strings, so the key path holds each
    ''' pair as written; the start-up message expected later repeats it in the same form.
    ''' </summary>
    Private Const KeyName As String = "SOFTWARE\\Briletix Inc\\rdDataManager"
    Private ReadOnly m_sDir As String = NewWorkDir()
    Private ReadOnly m_sDB As String = SQLiteFile(Path.Combine(m_sDir, "rdDataManager.mdb"))
    ''' <summary>
    ''' readLabels fills this each time a splash or About box is answered; the tests read it after
    ''' start or the About click returns.
    ''' </summary>
    Private m_sLabels() As String

    ''' <summary>
    ''' The registry key as an installer leaves it, with the given install key.
    ''' </summary>
    Private Sub install(ByVal sInstallKey As String, Optional ByVal sName As String = "", Optional ByVal sCompany As String = "")
        ' CreateSubKey opens the key when it already exists, so a later install overwrites these
        ' values, and RegistrationKey is reset to empty each time.
        Using xKey As RegistryKey = Registry.LocalMachine.CreateSubKey(KeyName)
            xKey.SetValue("Version", "1.0")
            xKey.SetValue("InstallKey", sInstallKey)
            xKey.SetValue("RegistrationName", sName)
            xKey.SetValue("RegistrationCompany", sCompany)
            xKey.SetValue("RegistrationKey", "")
        End Using
    End Sub

    Private Function registryValue(ByVal sName As String) As String
        Using xKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyName)
            ' OpenSubKey returns Nothing when the key is absent, so this is only called after
            ' install has written the key.
            Return CStr(xKey.GetValue(sName))
        End Using
    End Function

    ''' <summary>
    ''' Answers the splash or About box with OK, keeping its four labels.
    ''' </summary>
    Private Sub readLabels(ByVal xForm As Form)
        ' The cast fails for any other form; the About menu shows a frmSplash too, which lets this
        ' handler serve both.
        Dim xSplash As rdDataManager.frmSplash = CType(xForm, rdDataManager.frmSplash)
        m_sLabels = {xSplash.lblName.Text, xSplash.lblVersion.Text, xSplash.lblRegisteredTo.Text, xSplash.lblEval.Text}
        ' Setting DialogResult closes the modal form with that result.
        xSplash.DialogResult = DialogResult.OK
    End Sub

    Private Function prompt(ByVal sText As String) As Action(Of Form)
        ' The handler types the given text into the prompt and presses OK, so a blank name can be
        ' sent as easily as a real one.
        Return Sub(xForm As Form)
                   CType(xForm, rdDataManager.frmPrompt).tbPrompt.Text = sText
                   CType(xForm, rdDataManager.frmPrompt).btnOK.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Opens the main window, which shows the splash from its Load.
    ''' </summary>
    Private Function start() As rdDataManager.frmMain
        Dim xMain As New rdDataManager.frmMain
        ' The splash comes up during Load, inside Show, so the answerer must be in place before
        ' Show and can be disposed once Show returns.
        Using xAnswers As New DialogAnswerer(New Action(Of Form)(AddressOf readLabels))
            xMain.Show()
        End Using
        Return xMain
    End Function

    ''' <summary>
    ''' Runs the program in a child process (ChildProgram) and returns what it wrote once it ended.
    ''' </summary>
    Private Function runProgram(ByVal sAction As String) As String
        ' The test assembly itself is run under mono, so its ChildProgram entry point starts the
        ' program; the action is passed as the single argument.
        Dim xStart As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "rdDataManager.Tests.exe") & """ " & sAction)
        ' The child runs in this test's directory, so the log file and the database file it uses
        ' are the ones the test prepared there.
        xStart.WorkingDirectory = m_sDir
        xStart.UseShellExecute = False
        xStart.RedirectStandardOutput = True
        Using xChild As Process = Process.Start(xStart)
            ' Reading all output before waiting keeps the child from blocking on a full pipe;
            ' ReadToEnd returns once the child closes its output.
            Dim sOutput As String = xChild.StandardOutput.ReadToEnd()
            ' The one-minute limit makes a program that never ends fail the test instead of
            ' hanging the run.
            Assert.True(xChild.WaitForExit(60000), "the program did not end")
            Return sOutput
        End Using
    End Function

    <Fact>
    Public Sub StartsWithTheSplashAndCountsTheEvaluationDays()
        ' An empty install key marks a first run: start-up writes today's date there and grants
        ' the full 30 days.
        install("", "Ann", "Acme")
        StoreScript(m_sDir, "alpha", "Remark|a")
        Using xMain As rdDataManager.frmMain = start()
            Assert.Equal({"Enterprise Data Manager", "Version 1.0", "Ann" & vbCrLf & "Acme", "Evaluatoin period: 30 days are left."}, m_sLabels)
            Assert.Equal(Date.Today, CDate(registryValue("InstallKey")).Date)
            Assert.Equal({"alpha"}, xMain.cbScripts.Items.Cast(Of String)())
            Assert.EndsWith("= The script list was loaded.", ReadShared(Path.Combine(m_sDir, "rdDataManager.log")).Last())
        End Using
        NewWorkDir()    ' a program of its own, whose log is free
        ' An install key ten days old leaves 30 - 10 = 20 days.
        install(DateTime.Now.AddDays(-10).ToString())
        Using xMain As rdDataManager.frmMain = start()
            Assert.Equal("Evaluatoin period: 20 days are left.", m_sLabels(3))
        End Using
    End Sub

    <Fact>
    Public Sub StartUpErrorsShowTheirMessageAndEndTheProgram()
        ' Forty days back is past the 30-day period, so start-up shows the expiry message and the
        ' program ends.
        install(DateTime.Now.AddDays(-40).ToString())
        Assert.Contains("dialog: The evaluation period has expired. Please register Enterprise Data Manager.", runProgram(""))
        ' With the key gone, start-up reports that it cannot open it and ends.
        Registry.LocalMachine.DeleteSubKeyTree(KeyName)
        Assert.Contains("dialog: Unable to open the registry key: SOFTWARE\\Briletix Inc\\rdDataManager", runProgram(""))
        install("")
        ' A log file that cannot be opened is reported, and the program goes on.
        Directory.CreateDirectory(Path.Combine(m_sDir, "rdDataManager.log"))
        ' The exit action ends the child from the main window, so the main window line shows that
        ' start-up went on after the log error.
        Dim sOutput As String = runProgram("exit")
        Assert.Contains("dialog: Unable to open the log file.", sOutput)
        Assert.Contains("main window: Enterprise Data Manager 1.0", sOutput)
        File.Delete(Path.Combine(m_sDir, "rdDataManager.mdb"))
        ' Only the start of the message is checked, since the rest carries the error text.
        Assert.Contains("dialog: Unable to open the management database: ", runProgram(""))
    End Sub

    <Fact>
    Public Sub ExitAndClosingTheWindowEndTheProgram()
        install("")
        ' Both the Exit menu item and closing the window must let Main return, which ChildProgram
        ' marks by writing ended.
        For Each sAction As String In {"exit", "close"}
            Dim sOutput As String = runProgram(sAction)
            Assert.Contains("main window: Enterprise Data Manager 1.0", sOutput)
            Assert.Contains("ended", sOutput)
        Next
    End Sub

    <Fact>
    Public Sub NewScriptTakesTheNameAskedFor()
        install("")
        Using xMain As rdDataManager.frmMain = start()
            ' Four dialogs come in order: the name delta, a blank name, the blank-name message
            ' answered with OK, and a third prompt that is cancelled.
            Using xAnswers As New DialogAnswerer(prompt("delta"), prompt("  "), DialogResult.OK, DialogResult.Cancel)
                xMain.miNewScript.PerformClick()
                xMain.miNewScript.PerformClick()
                xMain.miNewScript.PerformClick()
                Assert.Equal("The script name cannot be blank.", xAnswers.Shown(2))
                Assert.Equal(4, xAnswers.Shown.Count)
            End Using
            ' Only delta is listed, so neither the blank attempt nor the cancelled one stored
            ' anything.
            Assert.Equal({"delta"}, xMain.cbScripts.Items.Cast(Of String)())
            Assert.Equal("delta", xMain.rdScriptEdit.currentScript)
            Assert.Equal({"delta"}, Rows(m_sDB, "SELECT DISTINCT script_name FROM tbl_scripts"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteScriptLoadsTheFirstRemainingOne()
        install("")
        StoreScript(m_sDir, "alpha", "Remark|a")
        StoreScript(m_sDir, "beta", "Remark|b")
        Using xMain As rdDataManager.frmMain = start()
            ' The first entry is alpha, and the Yes answers the delete confirmation.
            xMain.cbScripts.SelectedIndex = 0
            Using xAnswers As New DialogAnswerer(DialogResult.Yes)
                xMain.miDeleteScript.PerformClick()
            End Using
            Assert.Equal({"beta"}, xMain.cbScripts.Items.Cast(Of String)())
            Assert.Equal("beta", xMain.rdScriptEdit.currentScript)
            Assert.Equal({"beta"}, Rows(m_sDB, "SELECT DISTINCT script_name FROM tbl_scripts"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportsAndImportsAScriptFile()
        install("")
        StoreScript(m_sDir, "alpha", "Remark|a", "Message|b")
        Dim sSaved As List(Of String) = Rows(m_sDB, "SELECT * FROM tbl_scripts")
        Dim sFile As String = Path.Combine(m_sDir, "alpha.xml")
        Using xMain As rdDataManager.frmMain = start()
            ' The file dialogs keep the name set before; a cancelled save exports nothing.
            Dim xSave As New Action(Of Form)(Sub(xForm As Form) xForm.Controls.OfType(Of Button)().First(Function(xButton) xButton.Text.Contains("Save")).PerformClick())
            ' The first click, with nothing selected, ends in the no-script message; the second
            ' gets Yes and then a cancelled save dialog, so no file appears; the third gets Yes,
            ' presses the dialog's Save button and ends in the exported message.
            Using xAnswers As New DialogAnswerer(DialogResult.OK, DialogResult.Yes, DialogResult.Cancel, DialogResult.Yes, xSave, DialogResult.OK)
                xMain.miExportScript.PerformClick()
                xMain.cbScripts.SelectedIndex = 0
                xMain.odFile.FileName = sFile
                xMain.miExportScript.PerformClick()
                Assert.False(File.Exists(sFile))
                xMain.miExportScript.PerformClick()
                Assert.Equal("There is no script loaded to export.", xAnswers.Shown(0))
                Assert.Equal("The script was exported.", xAnswers.Shown.Last())
            End Using
            Exec(m_sDB, "DELETE FROM tbl_scripts")
            ' The first click, with no file name, ends in the no-file message at Shown(1); the
            ' second, with the exported file named, ends in the imported message.
            Using xAnswers As New DialogAnswerer(DialogResult.Cancel, DialogResult.OK, DialogResult.Cancel, DialogResult.Yes, DialogResult.OK)
                xMain.ofFile.FileName = ""
                xMain.miImportScript.PerformClick()
                xMain.ofFile.FileName = sFile
                xMain.miImportScript.PerformClick()
                Assert.Equal("No file was selected to import.", xAnswers.Shown(1))
                Assert.Equal("The script was imported.", xAnswers.Shown.Last())
            End Using
            ' The imported script is back in the list and selected.
            Assert.Equal("alpha", xMain.cbScripts.Text)
        End Using
        ' Once the window is disposed, the table holds exactly the rows saved before the export.
        Assert.Equal(sSaved, Rows(m_sDB, "SELECT * FROM tbl_scripts"))
    End Sub

    <Fact>
    Public Sub RegisterStoresTheDetailsThatTheNextStartAndAboutShow()
        install("")
        Using xMain As rdDataManager.frmMain = start()
            Using xAnswers As New DialogAnswerer(New Action(Of Form)(
                    Sub(xForm As Form)
                        ' The register form takes name, company and key, and its OK writes them to
                        ' the registry key read back below.
                        Dim xRegister As rdDataManager.frmRegister = CType(xForm, rdDataManager.frmRegister)
                        xRegister.tbName.Text = "Ann"
                        xRegister.tbCompany.Text = "Acme"
                        xRegister.tbKey.Text = "ABC-123"
                        xRegister.btnOK.PerformClick()
                    End Sub))
                xMain.miRegister.PerformClick()
            End Using
        End Using
        Assert.Equal({"Ann", "Acme", "ABC-123"}, {registryValue("RegistrationName"), registryValue("RegistrationCompany"), registryValue("RegistrationKey")})
        NewWorkDir()
        ' At the second start the splash shows the stored name and company and still counts days
        ' from the install key, while About shows the registration key in place of the days.
        Using xMain As rdDataManager.frmMain = start()
            Assert.Equal("Ann" & vbCrLf & "Acme", m_sLabels(2))
            Assert.Equal("Evaluatoin period: 30 days are left.", m_sLabels(3))
            Using xAnswers As New DialogAnswerer(New Action(Of Form)(AddressOf readLabels))
                xMain.miAbout.PerformClick()
            End Using
            Assert.Equal({"Enterprise Data Manager", "Version 1.0", "Ann" & vbCrLf & "Acme", "Registration Key: ABC-123"}, m_sLabels)
        End Using
    End Sub

    <Fact>
    Public Sub StartUpLayoutFollowsTheWindowWidth()
        install("")
        Using xMain As rdDataManager.frmMain = start()
            ' The width is checked as it stands and again after widening by 100; the margins of 8,
            ' 28 and 4 stay fixed, so the controls follow the window's width.
            For Each nWider As Integer In {0, 100}
                xMain.Width += nWider
                Assert.Equal({xMain.Width - 8, xMain.Width - 28, xMain.Width - 4},
                             {xMain.gbAvailableScripts.Width, xMain.cbScripts.Width, xMain.rdScriptEdit.Width})
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TechnicalSupportWebsiteHandsTheAddressToTheDesktopOpener()
        install("")
        ' A recording xdg-open of the test's own, first on PATH.
        Dim sOpener As String = Path.Combine(m_sDir, "xdg-open")
        Dim sRecord As String = Path.Combine(m_sDir, "opened")
        ' The script writes its arguments to the record file, so the test sees what the program
        ' passed to the opener.
        File.WriteAllText(sOpener, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & sRecord & """" & vbLf)
        Process.Start("chmod", "+x " & sOpener).WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        ' With the work directory first on PATH the program finds this opener; the Finally block
        ' restores PATH for the tests that follow.
        Environment.SetEnvironmentVariable("PATH", m_sDir & ":" & sPath)
        Try
            Using xMain As rdDataManager.frmMain = start()
                xMain.miSupportWebsite.PerformClick()
                ' The opener runs in a process of its own, so the test polls up to 100 times at
                ' 100 ms, about ten seconds, for a non-empty record.
                For i As Integer = 1 To 100
                    If File.Exists(sRecord) AndAlso File.ReadAllText(sRecord) <> "" Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.Equal("http://www.briletix.com/support/services/", File.ReadAllText(sRecord).Trim())
                ' The main window stays open after handing the address on.
                Assert.True(xMain.Visible)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
    End Sub

End Class
