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
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents rdScriptEdit As rdDataScript.rdDataScript
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents gbAvailableScripts As System.Windows.Forms.GroupBox
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ofFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents cbScripts As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents odFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mmMainMenu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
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
        Me.mmMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem5, Me.MenuItem12, Me.MenuItem13, Me.MenuItem4, Me.MenuItem2})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.MenuItem3.Text = "&New Script"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "&Delete Script"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 2
        Me.MenuItem12.Text = "&Import Script"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 3
        Me.MenuItem13.Text = "&Export Script"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "E&xit"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem15, Me.MenuItem9, Me.MenuItem11, Me.MenuItem14, Me.MenuItem10})
        Me.MenuItem8.Text = "&Help"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 0
        Me.MenuItem15.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.MenuItem15.Text = "Technical Support Website"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.Text = "-"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "Register Data Manger"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 3
        Me.MenuItem14.Text = "-"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 4
        Me.MenuItem10.Text = "&About Briletix, Inc."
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
