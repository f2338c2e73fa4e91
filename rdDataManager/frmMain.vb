' Main window of a script-management program. On load it does the following, in order: loads the
' message resources, reads registration values from the local-machine registry, and chooses
' between registered mode and a 30-day evaluation. It then opens the log file and an OLE DB
' connection to an Access database in the working directory, and passes the connect string to the
' script editor control. Menu handlers create, delete, import and export scripts through that
' editor and keep the script combo box in step with its scriptList. Failures are logged and shown
' in a message box, and the fatal ones end the process with End.
Imports rdAdoDB
Imports System.IO
Imports Microsoft.Win32


Public Class frmMain

    ''' <summary>
    ''' The connection and log objects are only created here. The connection opens in frmMain_Load and
    ''' the log file is opened there too.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_xManagementDBConn = New System.Data.OleDb.OleDbConnection()
        m_messageLog = New rdMessageLog.rdMessageFileLog

    End Sub

    ''' <summary>
    ''' Shared connection to the management database, opened in frmMain_Load; the editor control is
    ''' given only the connect string kept in m_sManagementConnectString, not this object.
    ''' </summary>
    Private m_xManagementDBConn As System.Data.OleDb.OleDbConnection
    Private m_sManagementConnectString As String
    Private m_messageLog As rdMessageLog.rdMessageFileLog
    ''' <summary>
    ''' Resolves every ERROR_ and MESSAGE_ key used in this class; it is Nothing until frmMain_Load
    ''' assigns it, so the registry helpers and menu handlers must not run before that.
    ''' </summary>
    Private m_xMessageManager As System.Resources.ResourceManager
    Private m_xLogoManager As System.Resources.ResourceManager
    ''' <summary>
    ''' Captured at load from the process working directory, not from the executable's folder, and
    ''' used to locate rdDataManager.mdb.
    ''' </summary>
    Private m_sCurrentDirectory As String
    ''' <summary>
    ''' These fields are filled by readRegistryKeys during frmMain_Load.
    ''' </summary>
    Public sVersion As String
    ''' <summary>
    ''' Holds the install time as a date string: writeRegistryKeys stores it on first run, and
    ''' frmMain_Load parses it with CDate to measure the evaluation period.
    ''' </summary>
    Public sInstallKey As String
    Public sRegistrationName As String
    Public sRegistrationCompany As String
    Public sRegistrationKey As String

#Region "Class Properties"

    ''' <summary>
    ''' STAThread puts the UI thread in a single-threaded COM apartment, which Windows Forms dialogs
    ''' such as the file dialogs need; Application.Run returns once the message loop ends.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' Gives callers the same log instance, so their messages go to the file opened in
    ''' frmMain_Load.
    ''' </summary>
    Public ReadOnly Property messageLog() As rdMessageLog.rdMessageFileLog
        Get
            Return m_messageLog
        End Get
    End Property

    Public ReadOnly Property messageManager() As System.Resources.ResourceManager
        Get
            Return m_xMessageManager
        End Get
    End Property

    Private Function displayHelpTopic(ByVal sHelpTopic As String) As Boolean
        Dim sHelpFile As String

        sHelpFile = ".\rdDataManager.htm"

    End Function

#End Region

    ''' <summary>
    ''' Opens the product key for writing and writes only the arguments that are not Nothing, so a
    ''' caller passes Nothing for values it wants left as they are; frmMain_Load does this to store
    ''' only InstallKey. Returns True when every requested write succeeds. A missing key or any
    ''' caught exception is logged and shown, and the function returns False.
    ''' </summary>
    Protected Friend Function writeRegistryKeys(ByVal sRegistrationName As String, ByVal sRegistrationCompany As String, ByVal sRegistrationKey As String, ByVal sInstallKey As String, ByVal sVersion As String) As Boolean
        Dim xRegistryKey As RegistryKey
        Dim sKey As String
        Dim sFullKey As String

        Try

            sKey = "SOFTWARE\\Briletix Inc\\rdDataManager"

            ' The True argument asks for write access; OpenSubKey returns Nothing when the key
            ' does not exist, which the next check turns into ERROR_510.
            xRegistryKey = Registry.LocalMachine.OpenSubKey(sKey, True)

            If xRegistryKey Is Nothing Then
                sFullKey = (m_xMessageManager.GetString("ERROR_510") & sKey)
                logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            ' From here on sKey holds the value name, so a handler that appends sKey reports which
            ' value was being written rather than the key path.
            sKey = "Version"
            If Not sVersion Is Nothing Then
                xRegistryKey.SetValue(sKey, sVersion)
            End If

            sKey = "InstallKey"
            If Not sInstallKey Is Nothing Then
                xRegistryKey.SetValue(sKey, sInstallKey)
            End If

            sKey = "RegistrationName"
            If Not sRegistrationName Is Nothing Then
                xRegistryKey.SetValue(sKey, sRegistrationName)
            End If

            sKey = "RegistrationCompany"
            If Not sRegistrationCompany Is Nothing Then
                xRegistryKey.SetValue(sKey, sRegistrationCompany)
            End If

            sKey = "RegistrationKey"
            If Not sRegistrationKey Is Nothing Then
                xRegistryKey.SetValue(sKey, sRegistrationKey)
            End If

            Return True

        Catch e As UnauthorizedAccessException
            sFullKey = (m_xMessageManager.GetString("ERROR_515") & sKey)
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        Catch e As ArgumentException
            sFullKey = (m_xMessageManager.GetString("ERROR_510") & sKey)
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        Catch e As ArgumentNullException
            sFullKey = (m_xMessageManager.GetString("ERROR_510") & sKey)
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        Catch e As System.Security.SecurityException
            ' Unlike the other handlers, this message has no key or value name appended.
            sFullKey = (m_xMessageManager.GetString("ERROR_515"))
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens the product key read-only and copies five trimmed values into the public fields in a
    ''' fixed order: Version, InstallKey, RegistrationName, RegistrationCompany, RegistrationKey. It
    ''' stops at the first failure and returns False, after logging and showing a message built from
    ''' the resource key plus the value name. Each GetValue result is assigned to a String, so the
    ''' stored values are expected to be string data.
    ''' </summary>
    Private Function readRegistryKeys() As Boolean
        Dim xRegistryKey As RegistryKey
        Dim sKey As String
        Dim sErrorMessage As String
        Dim sValue As String

        Try
            sKey = "SOFTWARE\\Briletix Inc\\rdDataManager"

            xRegistryKey = Registry.LocalMachine.OpenSubKey(sKey)

            If xRegistryKey Is Nothing Then
                sErrorMessage = (m_xMessageManager.GetString("ERROR_510") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            sKey = "Version"
            sValue = xRegistryKey.GetValue(sKey)
            ' Version is the only value whose empty string is rejected; an empty Version gives
            ' ERROR_511 followed by "Version" and returns False.
            If sValue.Length > 0 Then
                sVersion = Trim(sValue)
            Else
                sErrorMessage = (m_xMessageManager.GetString("ERROR_511") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            sKey = "InstallKey"
            sValue = xRegistryKey.GetValue(sKey)
            ' An empty InstallKey is accepted here; frmMain_Load treats an empty one as a first
            ' run and then writes the current time.
            If sValue.Length >= 0 Then
                sInstallKey = Trim(sValue)
            Else
                sErrorMessage = (m_xMessageManager.GetString("ERROR_511") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If


            sKey = "RegistrationName"
            sValue = xRegistryKey.GetValue(sKey)
            If sValue.Length >= 0 Then
                sRegistrationName = Trim(sValue)
            Else
                sErrorMessage = (m_xMessageManager.GetString("ERROR_511") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            sKey = "RegistrationCompany"
            sValue = xRegistryKey.GetValue(sKey)
            If sValue.Length >= 0 Then
                sRegistrationCompany = Trim(sValue)
            Else
                sErrorMessage = (m_xMessageManager.GetString("ERROR_511") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            sKey = "RegistrationKey"
            sValue = xRegistryKey.GetValue(sKey)
            If sValue.Length >= 0 Then
                sRegistrationKey = Trim(sValue)
            Else
                sErrorMessage = (m_xMessageManager.GetString("ERROR_511") & sKey)
                logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                Return False
            End If

            Return True

        Catch e As ArgumentException
            sErrorMessage = (m_xMessageManager.GetString("ERROR_510") & sKey)
            logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        Catch e As ArgumentNullException
            sErrorMessage = (m_xMessageManager.GetString("ERROR_510") & sKey)
            logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        Catch e As System.Security.SecurityException
            sErrorMessage = (m_xMessageManager.GetString("ERROR_515"))
            logMessage(sErrorMessage, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sErrorMessage, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Single funnel for error logging in this class; all such messages go to m_messageLog at the
    ''' level given.
    ''' </summary>
    Private Sub logMessage(ByVal sMsg As String, ByVal eLogLevel As rdMessageLog.rdLogLevel)
        m_messageLog.addMessage(sMsg, eLogLevel)
    End Sub

    ''' <summary>
    ''' Startup sequence whose order matters. Resources load first because the registry helpers call
    ''' GetString on their error paths. The registry values must be read before the licence check
    ''' and before the splash and title labels use them. The database connection is needed before
    ''' the editor control is configured and the script list is filled. Each End in this method
    ''' terminates the process at once.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bRetValue As Boolean
        Dim dNow As DateTime
        Dim dInstallDate As DateTime
        Dim dNewDate As DateTime
        Dim dEval As TimeSpan
        Dim sFullKey As String
        Dim sValue As String
        Dim nScriptIndex As Integer
        Dim nScriptCount As Integer
        Dim sCurrentKey As String

        Try
            ' Load message resource file
            m_xMessageManager = New System.Resources.ResourceManager("rdDataManager.messages.us", Me.GetType().Assembly)
            m_xLogoManager = New System.Resources.ResourceManager("rdDataManager.logo.us", Me.GetType().Assembly)
        Catch ex As Exception
            ' Fixed English text, because the message resources are exactly what failed to load.
            sFullKey = "Unable to load resource file."
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            End
        End Try

        ' Failing to read the registry is fatal; readRegistryKeys has already told the user why.
        bRetValue = readRegistryKeys()

        If Not bRetValue Then
            End
        End If


        sCurrentKey = "1010234575322343"
        ' Display splash showing product registration information, evaluation period and trail version info
        Dim fSplash As New frmSplash
        ' Prefixing "" turns a field that is still Nothing into an empty string before Trim. A
        ' match that is not blank selects registered mode: the key is appended to the splash
        ' evaluation label and the Register menu item is disabled.
        If String.Compare(Trim("" & sCurrentKey), Trim("" & sRegistrationKey)) = 0 And Trim(sCurrentKey) <> "" Then

            fSplash.lblEval.Text &= sRegistrationKey
            miRegister.Enabled = False
        Else
            Try
                ' With a stored install time, CDate parses it using the current culture, and the
                ' With block rebuilds the date at midnight so only whole days count.
                If (Trim(sInstallKey).Length > 0) Then
                    dNow = DateTime.Now
                    dInstallDate = New DateTime(CDate(sInstallKey).Ticks)
                    With dInstallDate
                        dInstallDate = New DateTime(.Year, .Month, .Day)
                    End With
                Else
                    ' First run: the current time is saved as InstallKey. On this path dNow and
                    ' dInstallDate both keep the default DateTime value, so the check below passes
                    ' and dEval is zero, which makes the label read 30 days left.
                    dNewDate = DateTime.Now
                    sValue = dNewDate.ToString()
                    bRetValue = writeRegistryKeys(Nothing, Nothing, Nothing, sValue, Nothing)
                End If

            Catch ex As Exception
                ' An InstallKey that cannot be parsed is replaced by a fixed date far in the past;
                ' because dNow is already set by then, the comparison below sees an expired
                ' evaluation and the program ends with ERROR_520.
                dInstallDate = New DateTime(1970, 1, 1)
            End Try

            ' Expiry test against install midnight plus 30 days. For example, installed at
            ' midnight of day 0, a start at 00:00:01 on day 30 is later than day 30 midnight, so
            ' the evaluation is expired and the program ends.
            If dNow > dInstallDate.AddDays(30) Then
                sFullKey = m_xMessageManager.GetString("ERROR_520")
                logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

                MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                End
            Else
                ' TimeSpan.Days drops the fraction; on day 29 at 14:00, dEval.Days is 29 and the
                ' label says 1 day is left.
                dEval = dNow.Subtract(dInstallDate)
                fSplash.lblEval.Text = "Evaluatoin period: " & 30 - dEval.Days & " days are left."
            End If

        End If

        ' These labels and the window title are set in both registered and evaluation mode.
        fSplash.lblName.Text = "Enterprise Data Manager"
        fSplash.lblVersion.Text = "Version " & sVersion
        fSplash.lblRegisteredTo.Text = sRegistrationName & vbCrLf & sRegistrationCompany

        Me.Text = "Enterprise Data Manager " & sVersion

        ' Failure to open the log is reported but does not stop startup. After this the log level
        ' is set to Debug, so the debug-level messages below are written.
        bRetValue = m_messageLog.open("./rdDataManager.log")
        If Not bRetValue Then
            sFullKey = m_xMessageManager.GetString("ERROR_200")
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End If

        m_messageLog.setLogLevel(rdMessageLog.rdLogLevel.rdLogLevelDebug)
        m_messageLog.setTimeStampFormat(rdMessageLog.rdTimeStampFormat.rdTimeStampShortFormat)

        m_sCurrentDirectory = Directory.GetCurrentDirectory()

        sValue = m_sCurrentDirectory & "\rdDataManager.mdb"

        ' The Jet 4.0 OLE DB provider is available only to 32-bit processes.
        m_sManagementConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sValue

        Try
            ' Only OleDbException is fatal here. InvalidOperationException is logged at debug
            ' level, and ArgumentException from a bad connect string is shown, but startup
            ' continues in both cases.
            m_xManagementDBConn.ConnectionString = m_sManagementConnectString
            m_xManagementDBConn.Open()
        Catch ex As System.Data.OleDb.OleDbException
            ' Error connecting to database
            sFullKey = m_xMessageManager.GetString("ERROR_310") & sValue & vbCrLf & ex.Message
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            End
        Catch ex As InvalidOperationException
            ' Connection already open
            sFullKey = m_xMessageManager.GetString("ERROR_305")
            m_messageLog.addMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelDebug)
        Catch ex As ArgumentException
            sFullKey = ex.Message
            logMessage(sFullKey, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sFullKey, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

        ' Success
        m_messageLog.addMessage(m_xMessageManager.GetString("MESSAGE_100") & sValue, rdMessageLog.rdLogLevel.rdLogLevelDebug)

        ' The editor control gets the database type and connect string rather than
        ' m_xManagementDBConn.
        rdScriptEdit.managementDatabaseType = rdDatabaseType.MSAccess
        rdScriptEdit.managementConnectString = m_sManagementConnectString

        ' The loop runs from 1 to Count, which matches a 1-based collection such as a VB
        ' Collection.
        nScriptCount = rdScriptEdit.scriptList.Count

        Me.cbScripts.Items.Clear()

        For nScriptIndex = 1 To nScriptCount
            Me.cbScripts.Items.Add(rdScriptEdit.scriptList(nScriptIndex))
        Next

        ' Called directly so the controls are laid out to the initial form size before the form is
        ' first shown.
        frmMain_Resize(Me, e)
        rdScriptEdit.Refresh()

        m_messageLog.addMessage(m_xMessageManager.GetString("MESSAGE_110"), rdMessageLog.rdLogLevel.rdLogLevelDebug)

        ' Load runs before the main window is visible, so this modal splash must be closed before
        ' the window appears.
        fSplash.ShowDialog()

    End Sub ' frmMain_Load

    ''' <summary>
    ''' Setting cbScripts.Text from code, as the new, delete and import handlers do, can raise this
    ''' event. The comparison with currentScript stops the editor from reloading the script it
    ''' already holds.
    ''' </summary>
    Private Sub cbScripts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbScripts.SelectedIndexChanged
        Dim sScriptSelected As String
        Dim sCurrentScript As String


        sScriptSelected = cbScripts.Text
        sCurrentScript = rdScriptEdit.currentScript

        If Trim(sScriptSelected) = Trim(sCurrentScript) Then
            Exit Sub
        End If


        If Not rdScriptEdit.loadScript(sScriptSelected) Then
        End If

    End Sub

    Private Sub miExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miExit.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Application.Exit closes the open forms and can raise Closing again on this form; removing
    ''' the handler first stops that re-entry.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        RemoveHandler MyBase.Closing, AddressOf frmMain_Closing
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Prompts for a name and rejects a blank one with ERROR_105. On success it loads the new
    ''' script before adding it to scriptList and the combo box; because the script is already
    ''' current when cbScripts.Text is set, the SelectedIndexChanged handler does not reload it.
    ''' </summary>
    Private Sub miNewScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNewScript.Click
        Dim sMsg As String
        Dim sScript As String
        Dim bRetVal As Boolean
        Dim fPrompt As New frmPrompt

        fPrompt.Icon = Icon

        fPrompt.lblCaption.Text = "Script Name :"
        fPrompt.ShowDialog()

        sScript = fPrompt.PromptText
        If fPrompt.Canceled Then
            Exit Sub
        End If

        If Trim(sScript) = "" Then
            sMsg = m_xMessageManager.GetString("ERROR_105")
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        bRetVal = rdScriptEdit.createNewScript(sScript)

        If Not bRetVal Then
            sMsg = m_xMessageManager.GetString("ERROR_311")
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            bRetVal = rdScriptEdit.loadScript(sScript)

            rdScriptEdit.scriptList.Add(sScript)

            cbScripts.Items.Add(sScript)

            cbScripts.Text = sScript

            fPrompt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Deletes the editor's current script, then rebuilds the combo box from scriptList. It selects
    ''' the first remaining script, or clears the editor when none remain.
    ''' </summary>
    Private Sub miDeleteScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDeleteScript.Click
        Dim sScriptName As String
        Dim sMsg As String
        Dim nScriptIndex As Integer
        Dim nScriptCount As Integer

        sScriptName = rdScriptEdit.currentScript
        If Not rdScriptEdit.deleteCurrentScript() Then
            sMsg = m_xMessageManager.GetString("ERROR_312") & sScriptName
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Exit Sub
        End If

        cbScripts.Items.Clear()

        nScriptCount = rdScriptEdit.scriptList.Count

        For nScriptIndex = 1 To nScriptCount
            cbScripts.Items.Add(rdScriptEdit.scriptList(nScriptIndex))
        Next

        If cbScripts.Items.Count >= 1 Then
            ' Item(0) is converted implicitly to String here, so the combo box items are assumed
            ' to be script names.
            sScriptName = cbScripts.Items.Item(0)
            Call rdScriptEdit.loadScript(sScriptName)
            cbScripts.Text = sScriptName
        Else
            cbScripts.Text = ""
            rdScriptEdit.clearStep()
        End If

    End Sub

    ''' <summary>
    ''' Asks for an XML file and reports an empty FileName with ERROR_111. The confirmation box
    ''' defaults to No (Button2). After a successful import, the editor's currentScript is taken as
    ''' the imported script's name and is added to the combo box and selected.
    ''' </summary>
    Private Sub miImportScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miImportScript.Click
        Dim sFile As String
        Dim nResult As System.Windows.Forms.DialogResult
        Dim sMsg As String

        ofFile.Filter = "XML Data File (*.xml) | *.xml"
        ofFile.ShowDialog()
        sFile = ofFile.FileName

        If Trim(sFile) = "" Then
            sMsg = m_xMessageManager.GetString("ERROR_111")
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)
            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Exit Sub
        End If

        sMsg = m_xMessageManager.GetString("MESSAGE_301")

        nResult = MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If nResult = DialogResult.No Then
            Exit Sub
        End If

        If rdScriptEdit.importScript(sFile) Then
            cbScripts.Items.Add(rdScriptEdit.currentScript)
            cbScripts.Text = rdScriptEdit.currentScript

            sMsg = m_xMessageManager.GetString("MESSAGE_205")

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)
        Else
            sMsg = m_xMessageManager.GetString("MESSAGE_206")

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)
        End If

    End Sub

    ''' <summary>
    ''' Requires a current script name that is not blank, asks for confirmation with No as the
    ''' default, and stops if the save dialog is cancelled. The result of exportScript chooses
    ''' between MESSAGE_200 and MESSAGE_201.
    ''' </summary>
    Private Sub miExportScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExportScript.Click
        Dim nResult As System.Windows.Forms.DialogResult
        Dim sMsg As String
        Dim sFile As String

        If Trim(rdScriptEdit.currentScript) = "" Then
            sMsg = m_xMessageManager.GetString("ERROR_400")

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)

            Exit Sub
        End If

        sMsg = m_xMessageManager.GetString("MESSAGE_300")

        nResult = MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If nResult = DialogResult.No Then
            Exit Sub
        End If

        odFile.Filter = "XML Data File (*.xml) | *.xml"
        If odFile.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        sFile = odFile.FileName

        If rdScriptEdit.exportScript(sFile) Then
            sMsg = m_xMessageManager.GetString("MESSAGE_200")

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)
        Else
            sMsg = m_xMessageManager.GetString("MESSAGE_201")

            MessageBox.Show(sMsg, "rdDataManager", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            logMessage(sMsg, rdMessageLog.rdLogLevel.rdLogLevelError)
        End If

    End Sub

    ''' <summary>
    ''' Fills the About dialog with the same values as the startup splash; the registration key is
    ''' appended to whatever text lblEval already holds.
    ''' </summary>
    Private Sub miAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAbout.Click
        Dim fAbout As New frmAbout

        fAbout.Icon = Icon

        fAbout.lblName.Text = "Enterprise Data Manager"
        fAbout.lblVersion.Text = "Version " & sVersion
        fAbout.lblRegisteredTo.Text = sRegistrationName & vbCrLf & sRegistrationCompany
        fAbout.lblEval.Text &= sRegistrationKey

        fAbout.ShowDialog()

        fAbout = Nothing
    End Sub

    ''' <summary>
    ''' Lays out the controls with fixed pixel margins. For an 800-pixel-wide form, the group box
    ''' becomes 792 wide, the combo box 772 wide at left 10, and the editor 796 wide. The editor's
    ''' height fills the form down to 20 pixels above its bottom edge.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim formWidth As Integer

        formWidth = Me.Width

        gbAvailableScripts.Left = 0
        gbAvailableScripts.Width = Me.Width - 8
        cbScripts.Left = 10
        cbScripts.Width = gbAvailableScripts.Width - 20

        rdScriptEdit.Left = 2
        rdScriptEdit.Width = Me.Width - 4
        rdScriptEdit.Height = Me.Height - rdScriptEdit.Top - 20

    End Sub

    ''' <summary>
    ''' Shows the registration dialog modally, with this form as its owner.
    ''' </summary>
    Private Sub miRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRegister.Click
        Dim fRegister As New frmRegister

        fRegister.Icon = Icon

        fRegister.ShowDialog(Me)


    End Sub

    ''' <summary>
    ''' Passes the support page address to the xdg-open command, which opens it with the desktop's
    ''' default handler where that command exists.
    ''' </summary>
    Private Sub miSupportWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportWebsite.Click
        System.Diagnostics.Process.Start("xdg-open", "http://www.briletix.com/support/services/")
    End Sub
End Class
