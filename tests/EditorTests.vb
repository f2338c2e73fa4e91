' The editor's jobs on the management database, through rdDataScript and rdScriptLoader as
' frmMain joins them.
Imports System.Windows.Forms

Public Class EditorTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own work directory and
    ''' SQLite management database.
    ''' </summary>
    Private ReadOnly m_sDir As String = NewWorkDir()
    Private ReadOnly m_sDB As String = SQLiteFile(Path.Combine(m_sDir, "rdDataManager.mdb"))

    Private Function scriptRows(ByVal sName As String) As List(Of String)
        ' The name is pasted into the SQL as it stands, so test names must be free of single
        ' quotes; rows come back in step order so that whole lists can be compared.
        Return Rows(m_sDB, "SELECT * FROM tbl_scripts WHERE script_name = '" & sName & "' ORDER BY step")
    End Function

    <Fact>
    Public Sub ListsLoadsAndCreatesScripts()
        StoreScript(m_sDir, "beta", "Message|b")
        StoreScript(m_sDir, "alpha", "Remark|first step", "Message|second")
        ' The scripts were stored with beta first, but the list comes back alphabetical.
        Dim xEdit As rdDataScript.rdDataScript = NewEditor(m_sDir, True)
        Assert.Equal({"alpha", "beta"}, xEdit.scriptList.Cast(Of String)())

        Assert.True(xEdit.loadScript("alpha"))
        ' Loading shows the first step's number, command and text.
        Assert.Equal({"1", "Remark", "first step"}, {xEdit.tbStep.Text, xEdit.cbCommand.Text, xEdit.tbScript.Text})

        Assert.True(xEdit.createNewScript("gamma"))
        Assert.Contains("gamma", xEdit.scriptList.Cast(Of String)())
        ' A new script is stored at once as one REM step whose text names the script.
        Assert.Equal({"gamma|1|REM|New Script: gamma"}, scriptRows("gamma"))
        ' A name in the list already is refused, and nothing is stored.
        Assert.False(xEdit.createNewScript("alpha"))
        Assert.Equal(2, scriptRows("alpha").Count)
    End Sub

    <Fact>
    Public Sub EditsInsertsAndDeletesStepsThenSavesThemRenumbered()
        StoreScript(m_sDir, "alpha", "Remark|one", "Message|two", "Message|three")
        Dim xEdit As rdDataScript.rdDataScript = NewEditor(m_sDir)
        xEdit.loadScript("alpha")
        xEdit.tbScript.Text = "one, edited"
        ClickTool(xEdit, 4)     ' Next keeps the edit
        ClickTool(xEdit, 8)     ' Insert after step 2
        ' The inserted step takes number 3, right after step 2, with the Remark command and the
        ' text Blank Step.
        Assert.Equal({"3", "Remark", "Blank Step"}, {xEdit.tbStep.Text, xEdit.cbCommand.Text, xEdit.tbScript.Text})
        xEdit.displayStep(1)
        ' Each dialog takes the next queued answer: No for the first delete, Yes for the second.
        Using xAnswers As New DialogAnswerer(DialogResult.No, DialogResult.Yes)
            ClickTool(xEdit, 10)    ' Delete step 1: No keeps it
            Assert.Equal("one, edited", xEdit.tbScript.Text)
            ClickTool(xEdit, 10)    ' Yes deletes it
        End Using
        ' Once step 1 is deleted, the step that followed it is shown.
        Assert.Equal("two", xEdit.tbScript.Text)
        ClickTool(xEdit, 12)    ' Save
        ' Saving renumbers from 1: the old step two, the inserted blank and the old step three
        ' become 1, 2 and 3, and the edited step one is gone.
        Assert.Equal({"alpha|1|Message|two", "alpha|2|Remark|Blank Step", "alpha|3|Message|three"}, scriptRows("alpha"))
        ' Deleting the only step leaves nothing to edit.
        StoreScript(m_sDir, "solo", "Remark|only")
        xEdit.loadScript("solo")
        Using xAnswers As New DialogAnswerer(DialogResult.Yes)
            ClickTool(xEdit, 10)
        End Using
        ' With no steps left, the toolbar is disabled and the text box is cleared.
        Assert.False(xEdit.toolBar.Enabled)
        Assert.Equal("", xEdit.tbScript.Text)
    End Sub

    <Fact>
    Public Sub DeletesAScriptAndReloadsTheList()
        StoreScript(m_sDir, "alpha", "Remark|a")
        StoreScript(m_sDir, "beta", "Remark|b")
        Dim xEdit As rdDataScript.rdDataScript = NewEditor(m_sDir)
        xEdit.loadScript("alpha")
        Using xAnswers As New DialogAnswerer(DialogResult.Yes)
            ' The Yes answers the confirmation; every row of the loaded script is then removed and
            ' the list is read again.
            Assert.True(xEdit.deleteCurrentScript())
        End Using
        Assert.Equal({"beta"}, xEdit.scriptList.Cast(Of String)())
        Assert.Empty(scriptRows("alpha"))
    End Sub

    <Fact>
    Public Sub ExportsAScriptToXmlAndImportsItBack()
        ' The SQL step's text holds commas, so export and import must keep it in one piece.
        StoreScript(m_sDir, "alpha", "Remark|one", "SQL|db, UPDATE t SET a = 1, b = 2")
        Dim sSaved As List(Of String) = scriptRows("alpha")
        Dim sFile As String = Path.Combine(m_sDir, "alpha.xml")
        Dim xEdit As rdDataScript.rdDataScript = NewEditor(m_sDir)
        xEdit.loadScript("alpha")
        Assert.True(xEdit.exportScript(sFile))
        ' With the table emptied, the import is the only source of the rows compared later.
        Exec(m_sDB, "DELETE FROM tbl_scripts")

        Using xAnswers As New DialogAnswerer(DialogResult.OK)
            ' A missing file is refused with a single OK dialog, and nothing changes.
            Assert.False(xEdit.importScript(Path.Combine(m_sDir, "missing.xml")))
            Assert.Equal({"The script file does not exist."}, xAnswers.Shown)
        End Using
        Assert.True(xEdit.importScript(sFile))
        Assert.Equal("alpha", xEdit.currentScript)
        ' The imported rows must match the stored originals column for column, and the script is
        ' loaded showing its first step.
        Assert.Equal(sSaved, scriptRows("alpha"))
        Assert.Equal("one", xEdit.tbScript.Text)
    End Sub

End Class
