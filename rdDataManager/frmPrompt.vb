''' <summary>
''' Asks for one line of text under the caption frmMain sets in lblCaption.
''' </summary>
Public Class frmPrompt

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public ReadOnly Property PromptText() As String
        Get
            Return tbPrompt.Text
        End Get
    End Property

    ''' <summary>
    ''' True unless the dialog was closed with OK: Cancel and the window's close box both cancel.
    ''' </summary>
    Public ReadOnly Property Canceled() As Boolean
        Get
            Return Me.DialogResult <> DialogResult.OK
        End Get
    End Property

End Class
