' Declares an NUnit fixture for the registry helpers, holding only an empty constructor.
Imports NUnit.Framework

<TestFixture()> Public Class RegistryUtilTest

    Public Sub New()
    End Sub
End Class
