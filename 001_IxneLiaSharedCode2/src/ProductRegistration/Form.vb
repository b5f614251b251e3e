' Registration dialog that loads the stored name and company from RegistrationInfo when shown and
' writes them back when OK is pressed with a non-empty name. Errors while loading are only logged,
' since the dialog can simply be cancelled, while errors while saving show a message box.
Option Explicit On
Option Strict On
Namespace ProductRegistration
Public Class Form

    Public WriteOnly Property ApplicationName() As String
        Set(ByVal Value As String)
            Me.Text = "Register " & Value
        End Set
    End Property

#Region "Data properties (text)"

    Friend Property RegistrationName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal Value As String)
            txtName.Text = Value
        End Set
    End Property

    Friend Property RegistrationCompany() As String
        Get
            Return txtCompany.Text
        End Get
        Set(ByVal Value As String)
            txtCompany.Text = Value
        End Set
    End Property

#End Region

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Only a truly empty name is rejected: a name of spaces passes, and after the warning the
        ' dialog stays open so the user can correct it.
        If txtName.Text = "" Then
            MsgBox("Please fillout the Name field before you continue.", MsgBoxStyle.Exclamation)
        Else
            SaveRegistrationInfo()
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Escape and Enter map to Cancel and OK through CancelButton and AcceptButton.
        Me.CancelButton = cmdCancel
        Me.AcceptButton = cmdOK
        CenterToParent()
        'load the registration data
        Try
            txtName.Text = RegistrationInfo.Name
            txtCompany.Text = RegistrationInfo.Company
        Catch ex As Exception
            'this dialog is easily cancelable;
            'Just log the error; don't show it.
            Log.logEvent("Registration ERROR while Reading fields:: " & ex.ToString)
        End Try
        txtName.Select()
        txtName.Focus()
    End Sub

    Private Sub SaveRegistrationInfo()
        Try
            RegistrationInfo.Name = txtName.Text
            RegistrationInfo.Company = txtCompany.Text
            ' DialogResult becomes OK only after both values are stored, so a caller that checks
            ' for OK does not see a failed save as confirmed. If the company write throws, the
            ' name has already been saved.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch excp As Exception
            MsgBox("An unexpected error while trying to save Registration information.")
        End Try
    End Sub

End Class
End Namespace
