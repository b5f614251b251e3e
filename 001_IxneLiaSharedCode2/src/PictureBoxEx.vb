''' <summary>
''' Draws the assigned Icon at the top-left corner in place of normal painting; with no icon it
''' paints as its base class does.
''' </summary>
Public Class PictureBoxEx

    Public Sub New()
        InitializeComponent()
    End Sub

    Dim mIcon As Icon
    Public Property Icon() As Icon
        Get
            Return mIcon
        End Get
        Set(ByVal value As Icon)
            mIcon = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        If mIcon Is Nothing Then MyBase.OnPaint(pe) Else pe.Graphics.DrawIcon(mIcon, 0, 0)
    End Sub
End Class
