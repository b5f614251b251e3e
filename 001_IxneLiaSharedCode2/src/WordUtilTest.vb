' NUnit fixture for WordUtil. It checks file-type detection on sample documents under
' TestDataDirectory, and it checks the Word counting and killing helpers against live Word
' instances started through COM. setUp and teardown both kill every WINWORD process, so each test
' starts and ends with none running.
Imports IxneLia.SharedCode2.FileUtil
Imports NUnit.Framework
Imports System.IO
Imports IxneLia.SharedCode2.WindowsUtil

<TestFixture()> _
Public Class WordUtilTest
   Inherits IxneLiaTest


   Dim _wordApplication As Object
   Dim wordVersion As Int16 = 11

   ''' <summary>
   ''' IsWord2007 compares only the first four bytes with a fixed header, so the compatibility-mode
   ''' .docx is expected to pass just like the plain one.
   ''' </summary>
   <Test()> Public Sub IsWord2007()

      Assert.IsFalse(WordUtil.IsWord2007(System.IO.Path.Combine(TestDataDirectory, "SharedCode2/isWord2007/Word 97-2003.doc")))

      Assert.IsTrue(WordUtil.IsWord2007(System.IO.Path.Combine(TestDataDirectory, "SharedCode2/isWord2007/Word 2007.docx")))

      Assert.IsTrue(WordUtil.IsWord2007(System.IO.Path.Combine(TestDataDirectory, "SharedCode2/isWord2007/Word 2007 Compatibility Mode.docx")))

   End Sub

   <Test()> Public Sub testGetWordsRunningAndNumber()

      Assert.AreEqual(0, WordUtil.getNumberOfWordsRunning)
      Assert.IsFalse(WordUtil.AreAnyWordsRunning)

      _wordApplication = CreateObject("Word.Application." & wordVersion)
      Assert.AreEqual(1, WordUtil.getNumberOfWordsRunning)
      Assert.IsTrue(WordUtil.AreAnyWordsRunning)

      _wordApplication = CreateObject("Word.Application." & wordVersion)
      Assert.AreEqual(2, WordUtil.getNumberOfWordsRunning)
      Assert.IsTrue(WordUtil.AreAnyWordsRunning)

      WordUtil.KillWordApplications()
      Assert.AreEqual(0, WordUtil.getNumberOfWordsRunning)
      Assert.IsFalse(WordUtil.AreAnyWordsRunning)

   End Sub

   <SetUp()> Public Sub setUp()
      WordUtil.KillWordApplications()

   End Sub

   <TearDown()> Public Sub teardown()
      WordUtil.KillWordApplications()
   End Sub
End Class
