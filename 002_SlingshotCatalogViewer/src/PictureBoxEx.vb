''' <summary>
''' Draws the assigned Icon at the control's top-left corner instead of the normal paint. Setting
''' Icon invalidates the control so the next paint shows the new icon, and with no icon painting
''' falls back to the base control.
''' </summary>
Public Class PictureBoxEx

	Public Sub New()
		MyBase.New()

		'Cet appel est requis par le Concepteur Windows Form.
		InitializeComponent()

	End Sub

	Private mIcon As Icon

	Public Property Icon() As Icon
		Get
			Return mIcon
		End Get
		Set(ByVal Newmicon As Icon)
			mIcon = Newmicon
			Me.Invalidate()
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        If mIcon Is Nothing Then
            MyBase.OnPaint(pe)
        Else
            pe.Graphics.DrawIcon(mIcon, 0, 0)
        End If
	End Sub

End Class
