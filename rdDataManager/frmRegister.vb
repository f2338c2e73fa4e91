''' <summary>
''' Help > Register: stores the name, company and key typed through the owning frmMain. The key
''' is checked at the next start, not here.
''' </summary>
Public Class frmRegister

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If CType(Owner, frmMain).writeRegistryKeys(Trim(tbName.Text), Trim(tbCompany.Text), Trim(tbKey.Text), Nothing, Nothing) Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
