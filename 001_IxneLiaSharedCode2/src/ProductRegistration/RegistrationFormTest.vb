Imports NUnit.Framework

Namespace ProductRegistration

<TestFixture()> Public Class RegistrationFormTest
    Inherits TempFolderTest

    ''' <summary>
    ''' OK with no Name only brings up a message; with a Name the form saves Name and Company
    ''' through Config and closes with OK.
    ''' </summary>
    <Test()> Public Sub NameRequiredThenSaved()
        Dim form As New Form()
        Dim clicks As Integer
        Dim messages As Integer
        EveryTick(Sub(forms)
                      For Each f As System.Windows.Forms.Form In forms
                          If f IsNot form Then
                              messages += 1
                              f.Close()
                          End If
                      Next
                      If clicks = messages AndAlso form.Visible Then
                          If clicks = 1 Then form.txtName.Text = "Ann Example"
                          form.txtCompany.Text = "Example Co"
                          clicks += 1
                          form.BeginInvoke(New MethodInvoker(AddressOf form.cmdOK.PerformClick))
                      End If
                  End Sub)

        Assert.AreEqual(DialogResult.OK, form.ShowDialog())
        Assert.AreEqual(1, messages)
        Assert.AreEqual("Ann Example", Config.getSetting("Registration", "Name"))
        Assert.AreEqual("Example Co", Config.getSetting("Registration", "Company"))
    End Sub

End Class

End Namespace
