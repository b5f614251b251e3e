' Message dialog whose write-only properties set the caption and label text; on load it centers
' itself on its owner or on the screen.
Option Strict On
Option Explicit On
Public Class FormSimpleMsg

#Region "Properties"

    Public WriteOnly Property Title() As String
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            Me.lblMessage.Text = Value
        End Set
    End Property

#End Region

    Private Sub FormSimpleMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A minimized owner has no useful bounds to center on, so the screen is used then, as it
        ' is when no owner is set.
        If Me.Owner IsNot Nothing AndAlso Me.Owner.WindowState <> FormWindowState.Minimized Then
            CenterToParent()
        Else
            CenterToScreen()
        End If
    End Sub
End Class
