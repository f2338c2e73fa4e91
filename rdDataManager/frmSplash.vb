''' <summary>
''' The start-up splash: frmMain fills the labels and shows it modally; OK closes it.
''' </summary>
Public Class frmSplash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
