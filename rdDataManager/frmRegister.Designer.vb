Partial Class frmRegister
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

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents tbCompany As System.Windows.Forms.TextBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents tbKey As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.tbName = New System.Windows.Forms.TextBox
        Me.lblCompany = New System.Windows.Forms.Label
        Me.tbCompany = New System.Windows.Forms.TextBox
        Me.lblKey = New System.Windows.Forms.Label
        Me.tbKey = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(8, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(88, 16)
        Me.lblName.Text = "Name :"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(104, 14)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(240, 20)
        Me.tbName.TabIndex = 0
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(8, 48)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(88, 16)
        Me.lblCompany.Text = "Company :"
        Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbCompany
        '
        Me.tbCompany.Location = New System.Drawing.Point(104, 46)
        Me.tbCompany.Name = "tbCompany"
        Me.tbCompany.Size = New System.Drawing.Size(240, 20)
        Me.tbCompany.TabIndex = 1
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(8, 80)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(88, 16)
        Me.lblKey.Text = "Registration Key :"
        Me.lblKey.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbKey
        '
        Me.tbKey.Location = New System.Drawing.Point(104, 78)
        Me.tbKey.Name = "tbKey"
        Me.tbKey.Size = New System.Drawing.Size(240, 20)
        Me.tbKey.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(176, 112)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(264, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'frmRegister
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(360, 152)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblName, Me.tbName, Me.lblCompany, Me.tbCompany, Me.lblKey, Me.tbKey, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegister"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Register Data Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
