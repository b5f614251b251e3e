' NUnit fixture that runs WindowsUtil against the real machine, using the print spooler service
' and live Word instances started through COM automation. setUp kills any running Word so that
' process counts start at zero. teardown kills Word again and tries to restart the spooler, so a
' failed spooler test does not leave it stopped. Tests assign the shared KILL_TIMEOUT, and the new
' value stays in place for whatever runs next.
Imports NUnit.Framework
Imports System.Diagnostics
Imports IxneLia.SharedCode2.WindowsUtil
Imports System.Runtime.InteropServices
Imports System.ServiceProcess

<TestFixture()> _
Public Class WindowsUtilTest

   Private Declare Function StartService Lib "advapi32.dll" Alias "StartServiceA" (ByVal hService As Integer, ByVal dwNumServiceArgs As Integer, ByVal lpServiceArgVectors As Integer) As Integer
   Private Declare Function ControlService Lib "advapi32.dll" (ByVal hService As Integer, ByVal dwControl As Integer, ByRef lpServiceStatus As modAPI.SERVICE_STATUS) As Integer

   Private numberOfWords As Int16 = 12
   Dim _wordApplication As Object
   ''' <summary>
   ''' Builds the ProgID "Word.Application.11", so CreateObject needs that versioned ProgID
   ''' registered.
   ''' </summary>
   Dim wordVersion As Int16 = 11

   <Test()> Public Sub GetPrinterNames()
      ' Passes as long as the call does not throw; the returned list is not inspected.
      Dim printerNames As ArrayList = WindowsUtil.getPrinterNames()
   End Sub

   <Test()> Public Sub GetPrinterNames_SpoolerNotStarted()

      Dim printerNames As ArrayList

      Dim serviceController As New ServiceController
      serviceController.ServiceName = "spooler"

      Try
         serviceController.Stop()
      Catch ex As Exception
         ''nutt'n
      End Try

      Try
         printerNames = WindowsUtil.getPrinterNames()
         Assert.Fail("An exception should have been thrown")
      Catch ex As AssertionException
         Throw
      Catch ex As Exception
         ''expected
      Finally
         ' The restart is tried even when an assertion fails, and teardown tries it again.
         Try
            serviceController.Start()
         Catch ex As System.Exception
            ''nutt'n
         End Try
      End Try

   End Sub

   <Test()> _
   <Category("HardwareTest")> _
   Public Sub testKillTimeout0()

      Log.logEvent("Testing kill timeout, test can take a while")

      ' Starts numberOfWords (12) instances. Each CreateObject overwrites _wordApplication, so
      ' only the last object stays referenced.
      For I As Int16 = 1 To numberOfWords
         _wordApplication = CreateObject("Word.Application." & wordVersion)
      Next

      ' With a zero timeout, killProcess returns right after Kill, so at least one WINWORD process
      ' is expected to still be listed below.
      KILL_TIMEOUT = 0
      Dim wordProcess() As Process = Diagnostics.Process.GetProcessesByName("WINWORD")

      For I As Int16 = 0 To wordProcess.Length - 1
         Try
            killProcess(wordProcess(I))
         Catch ex As Exception
            ''do nothing, this is intentional here
         End Try
      Next

      Assert.IsTrue(Diagnostics.Process.GetProcessesByName("WINWORD").Length > 0)

   End Sub


   <Test()> Public Sub testKillTimeout10Seconds()

      Log.logEvent("Testing kill timeout, test can take a while")

      For I As Int16 = 1 To numberOfWords
         _wordApplication = CreateObject("Word.Application." & wordVersion)
      Next

      ' Restores the shared timeout, which also undoes a 0 left by testKillTimeout0. Each kill
      ' must then finish within 10 seconds for the assert inside the loop to pass.
      KILL_TIMEOUT = 10000
      Dim wordProcess() As Process = Diagnostics.Process.GetProcessesByName("WINWORD")

      For I As Int16 = 0 To wordProcess.Length - 1
         Try
            Assert.IsTrue(killProcess(wordProcess(I)))
         Catch ex As AssertionException
            Throw
         Catch ex As Exception
            ''do nothing, this is intentional here
         End Try
      Next

      Assert.AreEqual(0, Diagnostics.Process.GetProcessesByName("WINWORD").Length)

   End Sub

   <Test()> Public Sub testGetNumberOfProcessesRunning()

      ' Depends on setUp having killed every Word process. The count then rises by one with each
      ' CreateObject.
      Assert.AreEqual(0, getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
      Assert.IsFalse(isProcessRunning(WordUtil.WORD_PROCESS_NAME))

      _wordApplication = CreateObject("Word.Application." & wordVersion)
      Assert.AreEqual(1, getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
      Assert.IsTrue(isProcessRunning(WordUtil.WORD_PROCESS_NAME))

      _wordApplication = CreateObject("Word.Application." & wordVersion)
      Assert.AreEqual(2, getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
      Assert.IsTrue(isProcessRunning(WordUtil.WORD_PROCESS_NAME))

      WordUtil.KillWordApplications()

      Assert.AreEqual(0, getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
      Assert.IsFalse(isProcessRunning(WordUtil.WORD_PROCESS_NAME))

   End Sub

   <SetUp()> Public Sub setUp()
      WordUtil.KillWordApplications()
   End Sub

   <TearDown()> Public Sub teardown()

      'stop all word-applications
      WordUtil.KillWordApplications()

      Dim serviceController As New ServiceController
      serviceController.ServiceName = "spooler"

      Try
         serviceController.Start()
      Catch ex As Exception
         ''lalala
      End Try
   End Sub

End Class
