Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class rdDataScript
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbCommand As System.Windows.Forms.ComboBox
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbStep As System.Windows.Forms.TextBox
    Friend WithEvents tbScript As System.Windows.Forms.TextBox
    Friend WithEvents toolBtnFirst As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBar As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnPrev As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnLast As System.Windows.Forms.ToolBarButton
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents imgCommandButtons As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBtnDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblScript As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolExecute As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents tbMsg As System.Windows.Forms.TextBox
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(rdDataScript))
        Me.cbCommand = New System.Windows.Forms.ComboBox
        Me.tbStep = New System.Windows.Forms.TextBox
        Me.tbScript = New System.Windows.Forms.TextBox
        Me.toolBar = New System.Windows.Forms.ToolBar
        Me.toolBtnFirst = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnPrev = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnNext = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnLast = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnAdd = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnDelete = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.toolBtnSave = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.toolExecute = New System.Windows.Forms.ToolBarButton
        Me.imgCommandButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.tbMsg = New System.Windows.Forms.TextBox
        Me.lblCommand = New System.Windows.Forms.Label
        Me.lblStep = New System.Windows.Forms.Label
        Me.lblScript = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.SuspendLayout()
        '
        'cbCommand
        '
        Me.cbCommand.Enabled = False
        Me.cbCommand.Location = New System.Drawing.Point(112, 80)
        Me.cbCommand.Name = "cbCommand"
        Me.cbCommand.Size = New System.Drawing.Size(192, 21)
        Me.cbCommand.TabIndex = 1
        '
        'tbStep
        '
        Me.tbStep.Enabled = False
        Me.tbStep.Location = New System.Drawing.Point(112, 48)
        Me.tbStep.Name = "tbStep"
        Me.tbStep.ReadOnly = True
        Me.tbStep.Size = New System.Drawing.Size(32, 20)
        Me.tbStep.TabIndex = 3
        Me.tbStep.Text = "0"
        '
        'tbScript
        '
        Me.tbScript.Enabled = False
        Me.tbScript.Location = New System.Drawing.Point(112, 112)
        Me.tbScript.Multiline = True
        Me.tbScript.Name = "tbScript"
        Me.tbScript.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbScript.Size = New System.Drawing.Size(312, 280)
        Me.tbScript.TabIndex = 5
        Me.tbScript.Text = ""
        '
        'toolBar
        '
        Me.toolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.toolBtnFirst, Me.ToolBarButton5, Me.toolBtnPrev, Me.ToolBarButton6, Me.toolBtnNext, Me.ToolBarButton7, Me.toolBtnLast, Me.ToolBarButton1, Me.toolBtnAdd, Me.ToolBarButton3, Me.toolBtnDelete, Me.ToolBarButton2, Me.toolBtnSave, Me.ToolBarButton4, Me.toolExecute})
        Me.toolBar.ButtonSize = New System.Drawing.Size(32, 32)
        Me.toolBar.DropDownArrows = True
        Me.toolBar.Enabled = False
        Me.toolBar.ImageList = Me.imgCommandButtons
        Me.toolBar.Name = "toolBar"
        Me.toolBar.ShowToolTips = True
        Me.toolBar.Size = New System.Drawing.Size(432, 41)
        Me.toolBar.TabIndex = 9
        '
        'toolBtnFirst
        '
        Me.toolBtnFirst.ImageIndex = 0
        Me.toolBtnFirst.ToolTipText = "First Step"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnPrev
        '
        Me.toolBtnPrev.ImageIndex = 1
        Me.toolBtnPrev.ToolTipText = "Previous Step"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnNext
        '
        Me.toolBtnNext.ImageIndex = 2
        Me.toolBtnNext.ToolTipText = "Next Step"
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnLast
        '
        Me.toolBtnLast.ImageIndex = 3
        Me.toolBtnLast.ToolTipText = "Last Step"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnAdd
        '
        Me.toolBtnAdd.ImageIndex = 4
        Me.toolBtnAdd.ToolTipText = "Insert Step "
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnDelete
        '
        Me.toolBtnDelete.ImageIndex = 5
        Me.toolBtnDelete.ToolTipText = "Delect Current Step"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolBtnSave
        '
        Me.toolBtnSave.ImageIndex = 6
        Me.toolBtnSave.ToolTipText = "Save Script"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolExecute
        '
        Me.toolExecute.ImageIndex = 7
        Me.toolExecute.ToolTipText = "Execute Script"
        '
        'imgCommandButtons
        '
        Me.imgCommandButtons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgCommandButtons.ImageSize = New System.Drawing.Size(32, 32)
        Me.imgCommandButtons.ImageStream = CType(resources.GetObject("imgCommandButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgCommandButtons.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbMsg
        '
        Me.tbMsg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbMsg.Location = New System.Drawing.Point(0, 400)
        Me.tbMsg.Name = "tbMsg"
        Me.tbMsg.ReadOnly = True
        Me.tbMsg.Size = New System.Drawing.Size(416, 20)
        Me.tbMsg.TabIndex = 10
        Me.tbMsg.Text = ""
        '
        'lblCommand
        '
        Me.lblCommand.Location = New System.Drawing.Point(8, 80)
        Me.lblCommand.Name = "lblCommand"
        Me.lblCommand.Size = New System.Drawing.Size(64, 16)
        Me.lblCommand.TabIndex = 11
        Me.lblCommand.Text = "Command :"
        Me.lblCommand.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep
        '
        Me.lblStep.Location = New System.Drawing.Point(8, 56)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(64, 16)
        Me.lblStep.TabIndex = 12
        Me.lblStep.Text = "Step :"
        Me.lblStep.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblScript
        '
        Me.lblScript.Location = New System.Drawing.Point(8, 112)
        Me.lblScript.Name = "lblScript"
        Me.lblScript.Size = New System.Drawing.Size(64, 16)
        Me.lblScript.TabIndex = 13
        Me.lblScript.Text = "Script :"
        Me.lblScript.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdDataScript
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblScript, Me.lblStep, Me.lblCommand, Me.tbMsg, Me.toolBar, Me.tbScript, Me.tbStep, Me.cbCommand})
        Me.Name = "Enterprise Data Manager"
        Me.Size = New System.Drawing.Size(432, 424)
        Me.ResumeLayout(False)

    End Sub

End Class
