' Checks that the factory returns a controller and reports Word as installed.
Imports NUnit.Framework
<TestFixture()> Public Class WordControllerFactoryTest

    <Test()> Public Sub Test()
        Assert.IsNotNull(WordControllerFactory.getWordController())
    End Sub

    <Test()> Public Sub WordInstalledTest()
        Assert.IsTrue(WordControllerFactory.wordInstalled())
    End Sub

End Class
