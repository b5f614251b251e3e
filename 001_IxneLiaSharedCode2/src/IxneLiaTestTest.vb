' Checks that the base fixture reads non-empty login names and passwords from the test-constants
' ini.
Imports NUnit.Framework
<TestFixture()> Public Class IxneLiaTestTest
    Inherits IxneLiaTest

    <Test()> Public Sub GenerateTempFilename()
        Assert.IsTrue(UserNameIxnelia.Length > 0)
        Assert.IsTrue(PasswordIxnelia.Length > 0)
        Assert.IsTrue(UserNameManager.Length > 0)
        Assert.IsTrue(PasswordManager.Length > 0)
    End Sub

End Class
