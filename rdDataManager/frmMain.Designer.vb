Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents mmMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents miFile As System.Windows.Forms.MenuItem
    Friend WithEvents miExit As System.Windows.Forms.MenuItem
    Friend WithEvents miNewScript As System.Windows.Forms.MenuItem
    Friend WithEvents rdScriptEdit As rdDataScript.rdDataScript
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents miDeleteScript As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp As System.Windows.Forms.MenuItem
    Friend WithEvents gbAvailableScripts As System.Windows.Forms.GroupBox
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents miAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ofFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents miRegister As System.Windows.Forms.MenuItem
    Friend WithEvents cbScripts As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents odFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents miImportScript As System.Windows.Forms.MenuItem
    Friend WithEvents miExportScript As System.Windows.Forms.MenuItem
    Friend WithEvents miSupportWebsite As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mmMainMenu = New System.Windows.Forms.MainMenu
        Me.miFile = New System.Windows.Forms.MenuItem
        Me.miNewScript = New System.Windows.Forms.MenuItem
        Me.miDeleteScript = New System.Windows.Forms.MenuItem
        Me.miImportScript = New System.Windows.Forms.MenuItem
        Me.miExportScript = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.miExit = New System.Windows.Forms.MenuItem
        Me.miHelp = New System.Windows.Forms.MenuItem
        Me.miSupportWebsite = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.miRegister = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.miAbout = New System.Windows.Forms.MenuItem
        Me.gbAvailableScripts = New System.Windows.Forms.GroupBox
        Me.cbScripts = New System.Windows.Forms.ComboBox
        Me.odFile = New System.Windows.Forms.SaveFileDialog
        Me.ofFile = New System.Windows.Forms.OpenFileDialog
        Me.rdScriptEdit = New rdDataScript.rdDataScript
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.gbAvailableScripts.SuspendLayout()
        Me.SuspendLayout()
        '
        'mmMainMenu
        '
        Me.mmMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFile, Me.miHelp})
        '
        'miFile
        '
        Me.miFile.Index = 0
        Me.miFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miNewScript, Me.miDeleteScript, Me.miImportScript, Me.miExportScript, Me.MenuItem4, Me.miExit})
        Me.miFile.Text = "&File"
        '
        'miNewScript
        '
        Me.miNewScript.Index = 0
        Me.miNewScript.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.miNewScript.Text = "&New Script"
        '
        'miDeleteScript
        '
        Me.miDeleteScript.Index = 1
        Me.miDeleteScript.Text = "&Delete Script"
        '
        'miImportScript
        '
        Me.miImportScript.Index = 2
        Me.miImportScript.Text = "&Import Script"
        '
        'miExportScript
        '
        Me.miExportScript.Index = 3
        Me.miExportScript.Text = "&Export Script"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'miExit
        '
        Me.miExit.Index = 5
        Me.miExit.Text = "E&xit"
        '
        'miHelp
        '
        Me.miHelp.Index = 1
        Me.miHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miSupportWebsite, Me.MenuItem9, Me.miRegister, Me.MenuItem14, Me.miAbout})
        Me.miHelp.Text = "&Help"
        '
        'miSupportWebsite
        '
        Me.miSupportWebsite.Index = 0
        Me.miSupportWebsite.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.miSupportWebsite.Text = "Technical Support Website"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.Text = "-"
        '
        'miRegister
        '
        Me.miRegister.Index = 2
        Me.miRegister.Text = "Register Data Manger"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 3
        Me.MenuItem14.Text = "-"
        '
        'miAbout
        '
        Me.miAbout.Index = 4
        Me.miAbout.Text = "&About Briletix, Inc."
        '
        'gbAvailableScripts
        '
        Me.gbAvailableScripts.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbScripts})
        Me.gbAvailableScripts.Location = New System.Drawing.Point(8, 8)
        Me.gbAvailableScripts.Name = "gbAvailableScripts"
        Me.gbAvailableScripts.Size = New System.Drawing.Size(456, 48)
        Me.gbAvailableScripts.TabIndex = 4
        Me.gbAvailableScripts.TabStop = False
        Me.gbAvailableScripts.Text = " Available Scripts "
        '
        'cbScripts
        '
        Me.cbScripts.Location = New System.Drawing.Point(8, 16)
        Me.cbScripts.Name = "cbScripts"
        Me.cbScripts.Size = New System.Drawing.Size(440, 21)
        Me.cbScripts.TabIndex = 4
        '
        'odFile
        '
        Me.odFile.FileName = "doc1"
        '
        'rdScriptEdit
        '
        Me.rdScriptEdit.currentScript = ""
        Me.rdScriptEdit.Location = New System.Drawing.Point(16, 56)
        Me.rdScriptEdit.managementConnectString = Nothing
        Me.rdScriptEdit.Name = "rdScriptEdit"
        Me.rdScriptEdit.Size = New System.Drawing.Size(448, 416)
        Me.rdScriptEdit.TabIndex = 5
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 481)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdScriptEdit, Me.gbAvailableScripts})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mmMainMenu
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.gbAvailableScripts.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
