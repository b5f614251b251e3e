Imports System.IO
Imports System.Threading

''' <summary>
''' Deletes, on a background thread, the files in Directory that were last written more than
''' MaxAgeDays days ago: once when started, then every CleanIntervalMinutes until stopped.
''' </summary>
Public Class DirectoryCleaner
    Public Directory As String
    ''' <summary>
    ''' Whole days, kept as text.
    ''' </summary>
    Public MaxAgeDays As String = "1"
    Private Const CleanIntervalMinutes As Integer = 60

    Private _thread As Thread
    ''' <summary>
    ''' start resets it and stop sets it. Once it is set, the WaitOne in Run returns True at once,
    ''' so stop does not wait out the hour.
    ''' </summary>
    Private _stopSignal As New ManualResetEvent(False)

    Public ReadOnly Property DirectoryCleanerRunning() As Boolean
        Get
            Return _thread IsNot Nothing AndAlso _thread.IsAlive
        End Get
    End Property

    Public Sub start()
        ' A second call while the thread is alive does nothing, so start does not launch a second
        ' cleaning thread while one is still alive.
        If DirectoryCleanerRunning Then Return
        _stopSignal.Reset()
        _thread = New Thread(AddressOf Run)
        _thread.Name = "DirectoryCleaner"
        ' As a background thread it does not keep the process alive if stop is never called.
        _thread.IsBackground = True
        _thread.Start()
    End Sub

    Public Sub [stop]()
        _stopSignal.Set()
        If _thread IsNot Nothing Then _thread.Join()
    End Sub

    Private Sub Run()
        Do
            ' Clean runs before the first wait, so starting cleans at once. WaitOne(3600000)
            ' returns False on timeout, which loops again, and True when stopped.
            Clean()
        Loop Until _stopSignal.WaitOne(CleanIntervalMinutes * 60000)
    End Sub

    Private Sub Clean()
        ' With MaxAgeDays "1" at 10:00, the cutoff is 10:00 the day before, and only files written
        ' earlier than that go.
        Dim oldest As DateTime = DateTime.Now.AddDays(-CInt(MaxAgeDays))
        Try
            ' GetFiles lists only the folder's own files, not its subfolders. A missing or
            ' unreadable folder lands in the outer Catch and is logged.
            For Each file As String In IO.Directory.GetFiles(Directory)
                If IO.File.GetLastWriteTime(file) < oldest Then
                    ' The inner Try means a file that cannot be deleted is logged, and the
                    ' remaining files are still tried.
                    Try
                        IO.File.Delete(file)
                        Log.logEvent("DirectoryCleaner deleted " & file, LogFile.LogLevel.Verbose)
                    Catch ex As Exception
                        Log.logEvent("DirectoryCleaner could not delete " & file & ": " & ex.Message)
                    End Try
                End If
            Next
        Catch ex As Exception
            Log.logEvent("DirectoryCleaner could not read " & Directory & ": " & ex.Message)
        End Try
    End Sub
End Class
