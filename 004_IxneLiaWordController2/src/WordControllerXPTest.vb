' Reruns the inherited Word controller tests with the version string "10.0".
Imports NUnit.Framework

<TestFixture()> Public Class WordControllerXPTest
    Inherits WordController2003Test

    Protected Overrides Function GetWordApplicationVersion() As String
        Return "10.0"
    End Function

End Class
