''' <summary>
''' Help > About: the splash's labels, set the same way by frmMain, under its own title.
''' </summary>
Public Class frmAbout
    Inherits frmSplash

    Public Sub New()
        MyBase.New()
        Me.Text = "About Enterprise Data Manager"
    End Sub

End Class
