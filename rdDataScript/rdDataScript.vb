' A user control for editing scripts kept in a management database, one step at a time. The
' control holds one database connection and one script loader. The loader owns the steps, which
' form a 1-based collection, and it loads, saves, imports, exports and runs them. The control
' shows the step numbered m_iCurrentScriptStep in the step, command and script boxes. Before a
' toolbar action moves away from a step, any edits are written back to the loader. Set
' managementDatabaseType before managementConnectString, because setting the connect string at
' once opens the connection with that type to load the script list.
Option Strict Off
Option Explicit On

Imports rdAdoDB
Imports rdMessageLog
Imports System.Data.Odbc

Public Class rdDataScript
	Inherits System.Windows.Forms.UserControl
	''' <summary>
	''' WithEvents lets the loader's messageAvailable and scriptStepDisplayed events reach the
	''' handlers at the end of this class.
	''' </summary>
	Private WithEvents m_xScriptLoader As rdScriptLoader
	Dim m_sManagementConnectString As String
	Dim m_eManagementDatabaseType As rdAdoDB.rdDatabaseType
	''' <summary>
	''' A single connection shared by every load, save, delete and run call below.
	''' </summary>
	Dim m_xDBConn As rdAdoDB.rdDBConn
	
	Friend m_xMessageLog As rdMessageFileLog
	
	'The current script being edited
	Dim m_sCurrentScriptName As String
	
	'The current step being edited
	Dim m_iCurrentScriptStep As Integer
	
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		' The connection and loader must exist before any other member that uses them is
		' called, which a host may do before Load.
		createDBConn()
		m_xScriptLoader = New rdScriptLoader
	End Sub 'New
	
	Public Property managementDatabaseType() As rdAdoDB.rdDatabaseType
		Get
			managementDatabaseType = m_eManagementDatabaseType
		End Get
		Set(ByVal Value As rdAdoDB.rdDatabaseType)
			' Takes effect only the next time a closed connection is opened.
			m_eManagementDatabaseType = Value
		End Set
	End Property
	
	Public Property managementConnectString() As String
		Get
			managementConnectString = m_sManagementConnectString
		End Get
		Set(ByVal Value As String)
			m_sManagementConnectString = Value
			' A blank or whitespace-only string is stored but loads nothing. If loading fails, the
			' value still stays stored.
			If Trim(Value) <> vbNullString Then
				If Not (loadScriptList()) Then
					Exit Property
				End If
			End If
		End Set
	End Property
	
	Public ReadOnly Property scriptList() As Collection
		Get
			scriptList = m_xScriptLoader.scriptList()
		End Get
	End Property
	
	Public Property currentScript() As String
		Get
			currentScript = m_sCurrentScriptName
		End Get
		Set(ByVal Value As String)
			m_sCurrentScriptName = Value
		End Set
	End Property
	
	Private Function disableControls()
		toolBar.Enabled = False
		tbStep.Enabled = False
		cbCommand.Enabled = False
		tbScript.Enabled = False
	End Function
	
	Private Function enableControls()
		toolBar.Enabled = True
		tbStep.Enabled = True
		cbCommand.Enabled = True
		tbScript.Enabled = True
	End Function
	
	''' <summary>
	''' CInt rounds half to even. For example, 15% of 250 is 37.5, which becomes 38.
	''' </summary>
	Private Function getPercentOf(ByVal iLength As Integer, ByVal iPercent As Integer) As Integer
		getPercentOf = CInt(iLength * (iPercent / 100))
		Debug.WriteLine("" & CStr(iPercent) & "% of " & CStr(iLength) & " = " & CStr(getPercentOf))
	End Function
	
	Private Function hasChanged(ByVal iScriptStep As Integer) As Boolean
		Dim xScriptStep As rdScriptStep
		
		' Out of range, including 0 when no step is current, counts as unchanged, so nothing is
		' written back.
		If (iScriptStep < 1) Or (iScriptStep > m_xScriptLoader.scriptSteps.Count) Then
			hasChanged = False
			Exit Function
		Else
			xScriptStep = CType(m_xScriptLoader.scriptSteps.Item(iScriptStep), rdScriptStep)
		End If
		
		' Both sides are compared after trimming the box text. So "  SELECT 1 " matches a stored
		' "SELECT 1", while a change to either the command or the script counts.
		If Trim(cbCommand.Text) <> xScriptStep.m_sCommand Then
			hasChanged = True
			Exit Function
		End If
		
		If Trim(tbScript.Text) <> xScriptStep.m_sScript Then
			hasChanged = True
			Exit Function
		End If
		
		hasChanged = False
	End Function
	
	Public Function clearStep() As Boolean
		tbStep.Text = vbNullString
		cbCommand.Text = vbNullString
		tbScript.Text = vbNullString
		disableControls()
	End Function
	
	''' <summary>
	''' Returns False and leaves the boxes untouched when iStep is outside 1 to Count. The Refresh
	''' calls repaint each box at once, which matters when the loader's scriptStepDisplayed event
	''' drives this during a run.
	''' </summary>
	Public Function displayStep(ByVal iStep As Integer) As Boolean
		Dim xScriptStep As rdScriptStep
		
		If (iStep < 1) Or (iStep > m_xScriptLoader.scriptSteps.Count) Then
			displayStep = False
			Exit Function
		Else
			enableControls()
		End If
		xScriptStep = CType(m_xScriptLoader.scriptSteps.Item(iStep), rdScriptStep)
		
		tbStep.Text = CStr(iStep)
		tbStep.Refresh()
		
		tbScript.Text = xScriptStep.m_sScript
		tbScript.Refresh()
		
		cbCommand.Text = xScriptStep.m_sCommand
		cbCommand.Refresh()
		
		' Only a step that was shown successfully becomes current, so later edits and navigation
		' apply to it.
		m_iCurrentScriptStep = iStep
		tbMsg.Text = ""
		displayStep = True
	End Function
	
	Private Function deleteStep(ByVal iStep As Integer) As Boolean
		Dim iCtl1 As Integer
		Dim sMsg As String
		Dim vbAns As DialogResult
		Dim xScriptStep As rdScriptStep
		
		sMsg = "Are you sure you wish to delete step " & CStr(iStep) & " ?"
		' Button2 makes No the default, so pressing Enter does not delete.
		vbAns = MessageBox.Show(sMsg, "Are you surre?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
		
		If vbAns = DialogResult.Yes Then
			' Following steps are renumbered down before the removal. For example, deleting 2 of 5
			' turns the old steps 3 to 5 into 2 to 4.
			For iCtl1 = iStep + 1 To m_xScriptLoader.scriptSteps.Count
				xScriptStep = CType(m_xScriptLoader.scriptSteps(iCtl1), rdScriptStep)
				xScriptStep.m_iStepNum = xScriptStep.m_iStepNum - 1
			Next 
			m_xScriptLoader.scriptSteps.Remove(iStep)
		ElseIf vbAns = DialogResult.No Then 
			' Declining still returns True, and the steps stay as they were.
			deleteStep = True
			Exit Function
		End If
		
		' If no steps remain, the current step becomes 0 and editing stops. If the last step was
		' deleted, the new last step becomes current. Otherwise the same number stays current,
		' which now holds the following step.
		If m_xScriptLoader.scriptSteps.Count < 1 Then
			m_iCurrentScriptStep = 0
			clearStep()
		ElseIf m_xScriptLoader.scriptSteps.Count < iStep Then 
			m_iCurrentScriptStep = m_xScriptLoader.scriptSteps.Count
		Else
			m_iCurrentScriptStep = iStep
		End If
		
		deleteStep = True
	End Function
	
	Private Function insertStep(ByVal iStep As Integer) As Boolean
		Dim iCtl1 As Integer
		Dim xScriptStep2 As rdScriptStep
		Dim xScriptStep As New rdScriptStep
		
		xScriptStep.m_iStepNum = 1
		' A new step starts as a remark with placeholder text. Its step number of 1 is overwritten
		' in both branches below.
		xScriptStep.m_sCommand = m_xScriptLoader.scriptCommands(rdScriptCommands.rdRemark)
		xScriptStep.m_sScript = "Blank Step"
		
		If m_xScriptLoader.scriptSteps.Count < 1 Then
			xScriptStep.m_iStepNum = 1
			m_xScriptLoader.scriptSteps.Add(xScriptStep)
		Else
			' The new step goes after iStep. For example, with 3 steps and step 2 current, the old
			' step 3 becomes 4 and the new step takes number 3 at position 3.
			For iCtl1 = iStep + 1 To m_xScriptLoader.scriptSteps.Count
				xScriptStep2 = CType(m_xScriptLoader.scriptSteps(iCtl1), rdScriptStep)
				xScriptStep2.m_iStepNum = xScriptStep2.m_iStepNum + 1
			Next 
			xScriptStep.m_iStepNum = iStep + 1
			m_xScriptLoader.scriptSteps.Add(xScriptStep, After:=iStep)
		End If
		
		m_iCurrentScriptStep = xScriptStep.m_iStepNum
		
		insertStep = True
	End Function
	
	Public Function loadScript(ByVal sScriptName As String) As Boolean
		Dim bResult As Boolean
		
		' The connection is created on demand and is opened with the management database type if it is
		' not already open.
		If m_xDBConn Is Nothing Then
			createDBConn()
		End If
		
		If m_xDBConn.isOpen = False Then
			bResult = m_xDBConn.open(m_sManagementConnectString, m_eManagementDatabaseType)
		End If
		
		' The result of opening is not checked. Only the loader's result decides success, and
		' loadScript returns False by default when that fails.
		bResult = m_xScriptLoader.loadScript(m_xDBConn, sScriptName)
		If bResult = True Then
			currentScript = sScriptName
			displayStep(1)
			loadScript = True
		End If
	End Function
	
	Public Function loadScriptList() As Boolean
		' A closed connection is replaced with a fresh one before opening, so any earlier
		' connection object is dropped.
		If m_xDBConn.isOpen = False Then
			createDBConn()
			m_xDBConn.open(m_sManagementConnectString, m_eManagementDatabaseType)
		End If
		
		If Not (m_xScriptLoader.loadScriptList(m_xDBConn)) Then
			Exit Function
		End If
		loadScriptList = True
	End Function
	
	Public Function deleteCurrentScript() As Boolean
		Dim sMsg As String
		Dim vbAns As DialogResult
		
		sMsg = "Are you sure you wish to delete the script: " & m_sCurrentScriptName & "?"
		vbAns = MessageBox.Show(sMsg, "rdDataScript", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
		
		If vbAns = DialogResult.Yes Then
			' Returns False only when the loader fails to delete. Declining the prompt also
			' returns True.
			If m_xScriptLoader.deleteScript(m_xDBConn, m_sCurrentScriptName) = False Then
				deleteCurrentScript = False
			Else
				deleteCurrentScript = True
			End If
		Else
			deleteCurrentScript = True
			'Do not delete the script
		End If
		
	End Function
	
	Public Function createNewScript(ByVal sScriptName As String) As Boolean
		createNewScript = m_xScriptLoader.createNewScript(m_xDBConn, sScriptName)
	End Function
	
	Private Sub moveFirst()
		displayStep(1)
	End Sub
	
	Private Sub movePrev()
		Dim iCurStep As Integer
		
		iCurStep = m_iCurrentScriptStep - 1
		' Navigation is clamped to 1 and Count. Previous on step 1 or Next on the last step shows
		' the same step again.
		If iCurStep < 1 Then
			displayStep(1)
		Else
			displayStep(iCurStep)
		End If
	End Sub
	
	Private Sub moveNext()
		Dim iCurStep As Integer
		
		iCurStep = m_iCurrentScriptStep + 1
		If iCurStep > m_xScriptLoader.scriptSteps.Count Then
			displayStep(m_xScriptLoader.scriptSteps.Count)
		Else
			displayStep(iCurStep)
		End If
	End Sub
	
	Private Sub moveLast()
		displayStep(m_xScriptLoader.scriptSteps.Count)
	End Sub
	
	Private Function createDBConn() As Boolean
		m_xDBConn = New rdAdoDB.rdDBConn
		createDBConn = True
	End Function
	
	Public Function exportScript(ByVal sOutputFile As String) As Boolean
		exportScript = m_xScriptLoader.exportScript(sOutputFile)
	End Function
	
	Public Function importScript(ByVal sInputFile As String) As Boolean
		Dim bResult As Boolean
		
		' An imported script is saved to the database at once, under the name the loader read from
		' the file. It is shown only if both the import and the save succeed.
		bResult = m_xScriptLoader.importScript(sInputFile)
		If bResult Then
			m_sCurrentScriptName = m_xScriptLoader.scriptName
			bResult = m_xScriptLoader.saveScript(m_xDBConn, m_sCurrentScriptName)
			If bResult = True Then
				displayStep(1)
				importScript = True
			Else
				importScript = False
			End If
		Else
			importScript = False
		End If
	End Function
	
	Private Sub rdDataScript_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim iCt1 As Integer
		Dim bResult As Boolean
		
		m_sCurrentScriptName = ""
		If m_sCurrentScriptName.Length > 0 Then
			bResult = loadScript(m_sCurrentScriptName)
		End If
		
		' The dropdown is filled from the loader's command names, indices 0 to rdNumCommands - 1,
		' so it offers the same text the steps store.
		cbCommand.Items.Clear()
		For iCt1 = 0 To rdScriptCommands.rdNumCommands - 1
			cbCommand.Items.Add(m_xScriptLoader.scriptCommands(iCt1))
		Next 
		
		' The editing controls stay disabled until displayStep shows a valid step.
		disableControls()
		
	End Sub
	
	Private Sub toolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar.ButtonClick
		Dim iCmd As Integer
		
		' The action is chosen by the button's position in the toolbar, and only the even
		' positions listed below do anything. Reordering the buttons changes which action runs.
		iCmd = toolBar.Buttons.IndexOf(CType(e.Button, System.Windows.Forms.ToolBarButton))
		Select Case iCmd
			Case 0
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				moveFirst()
			Case 2
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				movePrev()
			Case 4
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				moveNext()
			Case 6
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				moveLast()
			Case 8
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				insertStep(m_iCurrentScriptStep)
				displayStep(m_iCurrentScriptStep)
			Case 10
				' Pending edits are not saved before a delete, since that step is removed anyway.
				deleteStep(m_iCurrentScriptStep)
				displayStep(m_iCurrentScriptStep)
			Case 12
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				' Saves all steps under the current script name, then shows the current step
				' again.
				m_xScriptLoader.saveScript(m_xDBConn, m_sCurrentScriptName)
				displayStep(m_iCurrentScriptStep)
			Case 14
				If hasChanged(m_iCurrentScriptStep) Then
					m_xScriptLoader.updateScriptStep(m_iCurrentScriptStep, Trim(cbCommand.Text), Trim(tbScript.Text))
				End If
				' The loader writes its progress into tbMsg. On failure, open transactions are
				' rolled back and open connections closed, each reported in tbMsg.
				If Not (m_xScriptLoader.processScript(tbMsg)) Then
					m_xScriptLoader.rollbackOpenTrans()
					Call messageAvailable("Rolling back all open transactions.")
					m_xScriptLoader.closeOpenConnections()
					Call messageAvailable("Closing all open connections")
				End If
		End Select
	End Sub
	
	Private Sub rdDataScript_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		Dim iWidth As Integer
		Dim iHeight As Integer
		Dim iTBHeight As Integer
		Dim iBorder As Integer
		Dim iCaption As Integer
		
		iTBHeight = toolBar.Height
		iWidth = Me.Width
		iHeight = Me.Height
		
		Const iVert As Integer = 20
		Const iHoriz As Integer = 4
		
		iCaption = SystemInformation.ToolWindowCaptionHeight
		iBorder = SystemInformation.BorderSize.Height
		
		' Labels stack below the toolbar, 20 pixels apart, with a 4-pixel left margin. Each input
		' sits 8 pixels plus its label's width from the left.
		lblStep.Top = iTBHeight + iVert
		lblStep.Left = iHoriz
		lblCommand.Top = lblStep.Top + lblStep.Height + iVert
		lblCommand.Left = iHoriz
		lblScript.Top = lblCommand.Top + lblCommand.Height + iVert
		lblScript.Left = iHoriz
		
		
		tbStep.Top = iTBHeight + iVert
		tbStep.Left = (iHoriz * 2) + lblStep.Width
		cbCommand.Top = lblStep.Top + lblStep.Height + iVert
		cbCommand.Left = (iHoriz * 2) + lblCommand.Width
		tbScript.Top = lblCommand.Top + lblCommand.Height + iVert
		tbScript.Left = (iHoriz * 2) + lblScript.Width
		
		' For example, a control 600 wide with a 60-wide script label gives tbScript.Left 68 and a
		' width of 600 - 68 - 20 = 512.
		tbScript.Width = iWidth - tbScript.Left - (iHoriz * 5)
		
		' The message box is placed from the bottom, allowing for the tool-window caption height
		' and 15 border heights. The script box then grows to end 20 pixels above it.
		tbMsg.Top = iHeight - tbMsg.Height - iCaption - (iBorder * 15)
		tbMsg.Left = iHoriz
		tbMsg.Width = iWidth - tbMsg.Left - (iHoriz * 4)
		
		tbScript.Height = tbMsg.Top - tbScript.Top - iVert
	End Sub
	
	Sub messageAvailable(ByVal sMessage As String) Handles m_xScriptLoader.messageAvailable
		' Each message replaces the last one, and Refresh shows it at once, even while a long run
		' keeps the control busy.
		tbMsg.Text = sMessage
		tbMsg.Refresh()
	End Sub
	
	Sub scriptStepDisplayed(ByVal iScriptStep As Integer) Handles m_xScriptLoader.scriptStepDisplayed
		displayStep(iScriptStep)
	End Sub
End Class
