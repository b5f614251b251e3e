Imports IxneLia.SharedCode2.FileUtil
Imports Microsoft.VisualBasic.Constants
Imports System.Runtime.Serialization.Formatters.Binary
Imports IxneLia.SharedCode2.WindowsUtil
Imports SMTP

Public Class WordUtil

   ''' <summary>
   ''' Process name without extension. Every process of this name on the machine is counted and
   ''' killed, including ones this program did not start.
   ''' </summary>
   Public Shared WORD_PROCESS_NAME As String = "WINWORD"

   ''Returns true if the passed in Word doc is Word 2007
   Public Shared Function IsWord2007(ByVal documentName As String) As Boolean

      ' Only the first four bytes are compared, so the result depends on content, not on the file
      ' extension. A file shorter than four bytes makes the index throw.
      Dim word2007DocHeader() As Byte = {&H50, &H4B, &H3, &H4}

      Dim documentBytes() As Byte = ReadFile(documentName)

      For I As Int32 = 0 To 3
         If word2007DocHeader(I) <> documentBytes(I) Then
            Return False
         End If
      Next

      Return True

   End Function

   ''Returns true if any copies of Word are currently running.
   Public Shared Function AreAnyWordsRunning() As Boolean
      Return isProcessRunning(WORD_PROCESS_NAME)
   End Function

   ''Returns the number of copies of Word currently running.
   Public Shared Function getNumberOfWordsRunning() As Int16
      Return getNumberOfProcessesRunning(WORD_PROCESS_NAME)
   End Function


   'This will find and kill by name all Word processes
   Public Shared Function KillWordApplications() As Boolean
      Return killProcessByName(WORD_PROCESS_NAME)

   End Function


End Class
