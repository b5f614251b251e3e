''' <summary>
''' A message window with no buttons. Callers set its caption through Title and its label text
''' through Message, and neither value can be read back.
''' </summary>
Public Class FormButtonLessMsg

#Region "Properties"

    Public WriteOnly Property Title() As String
        Set(ByVal val As String)
            Me.Text = val
        End Set
    End Property

    Public WriteOnly Property Message() As String
        Set(ByVal val As String)
            Me.lblMessage.Text = val
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub FormButtonLessMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#End Region

End Class
