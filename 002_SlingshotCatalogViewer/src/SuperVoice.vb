' SuperVoice adds local-file tracking to the inherited Voice record: the file path, size, status
' with its display text, and references to a handler and a list item. Setting FilePath derives
' filename and size, and setting Status derives StatusText. MoveToFolder moves the file under a
' free name, carries along a sibling .txt header, and only then updates LastKnownFilePath and
' FilePath. GetVoice builds a plain Voice from the current values, with date and size turned into
' strings.
Imports System.IO
Imports IxneLia.SharedCode2

Public Class SuperVoice
    Inherits Voice

#Region "Private Variables"

    Private _filepath As String
    Private _status As Enumerations2.VoiceStatus
    Private _statusText As String
    Private _lastKnownFilePath As String
    Private _sentDateTime As Date
    Private _pathDiff As String
    Private _filesize As Integer
    Private _handlerPtr As VoiceHandler
    Private _listViewItemPtr As VoiceListViewItem


#End Region

#Region "Public Properties"

    Public ReadOnly Property NameOfFile As String
        Get
            Return Path.GetFileName(_filepath)
        End Get
    End Property

    Public Property FilePath As String
        Get
            Return _filepath
        End Get
        Set(value As String)
            ' A null path is stored as "" so Folder and NameOfFile always see a string. The setter
            ' also refreshes the inherited filename and reads the size from disk, so FileSize
            ' reflects the file at assignment time.
            If value Is Nothing Then
                _filepath = ""
            Else
                _filepath = value
            End If
            filename = Path.GetFileName(_filepath)
            _filesize = FileUtil.GetFileSize(_filepath)
        End Set
    End Property

    Public Property Status As Enumerations2.VoiceStatus
        Get
            Return _status
        End Get
        Set(value As Enumerations2.VoiceStatus)
            _status = value
            ' Only the listed values change StatusText; any other value leaves the previous text
            ' in place. StatusText can still be overwritten directly afterwards.
            Select Case _status
                Case Enumerations2.VoiceStatus.Duplicate : StatusText = "Duplicate."
                Case Enumerations2.VoiceStatus.NotSet : StatusText = ""
                Case Enumerations2.VoiceStatus.Processing : StatusText = "Processing..."
                Case Enumerations2.VoiceStatus.ReadError : StatusText = "Error: File Corrupt."
                Case Enumerations2.VoiceStatus.Reading : StatusText = "Reading..."
                Case Enumerations2.VoiceStatus.Sending : StatusText = "Sending..."
                Case Enumerations2.VoiceStatus.Sent : StatusText = "Sent."
                Case Enumerations2.VoiceStatus.TransportError : StatusText = "Error: Unable to Send."
                Case Enumerations2.VoiceStatus.WaitingToSend : StatusText = "Waiting to Send."
            End Select
        End Set
    End Property

    Public Property FileSize As Integer
        Get
            Return _filesize
        End Get
        Set(value As Integer)
            _filesize = value
        End Set
    End Property

    Public Property CreationDate As Date
        Get
            ' The date lives in the inherited string extCreationDate, so the getter depends on
            ' that text being something CDate can parse. CStr and CDate both use the current
            ' culture.
            Return CDate(extCreationDate)
        End Get
        Set(value As Date)
            extCreationDate = CStr(value)
        End Set
    End Property

    Public Property StatusText As String
        Get
            Return _statusText
        End Get
        Set(value As String)
            _statusText = value
        End Set
    End Property

    Public ReadOnly Property Folder() As String
        Get
            ' An empty path returns "" without calling FileUtil.
            If _filepath = "" Then Return ""
            Return FileUtil.GetFilePath(_filepath)
        End Get
    End Property

    Public Property LastKnownFilePath As String
        Get
            Return _lastKnownFilePath
        End Get
        Set(value As String)
            _lastKnownFilePath = value
        End Set
    End Property

    Public Property SentDateTime As Date
        Get
            Return _sentDateTime
        End Get
        Set(value As Date)
            _sentDateTime = value
        End Set
    End Property

    Public ReadOnly Property HandlerType As Enumerations2.HandlerType
        Get
            ' With no handler assigned, the type reads as Unknown instead of failing.
            If _handlerPtr Is Nothing Then Return Enumerations2.HandlerType.Unknown
            Return _handlerPtr.Type
        End Get
    End Property

    Public ReadOnly Property HandlerPtr As VoiceHandler
        Get
            Return _handlerPtr
        End Get
    End Property

    Public ReadOnly Property VoiceListViewItemPtr As VoiceListViewItem
        Get
            Return _listViewItemPtr
        End Get
    End Property
#End Region

#Region "Constructors"

    Sub New()
        MyClass.New("")
    End Sub

    Sub New(filePath As String)
        MyBase.New()

        ' Each inherited field starts from a known empty value. CreationDate goes through its
        ' property, so extCreationDate holds the text of Date.MinValue.
        Me.CreationDate = Date.MinValue
        Me.dictatingPhysician = Util.EmptyPhysician()
        Me.duration = ""
        Me.error = ""
        Me.extSystem = ""
        ' The field is set directly, bypassing the FilePath setter, so no size lookup happens.
        ' FileSize stays 0 until FilePath is assigned.
        Me._filepath = If(filePath, "")
        Me.filename = Path.GetFileName(Me._filepath)
        Me.FileSize = 0
        Me.filetype = ""
        Me.installId = ""
        Me.mrn = ""
        Me.priority = ""
        Me.sourceDevice = ""
        Me.transAccount = ""
        Me.transId = ""
        Me.voiceId = ""
        Me.worktype = Util.EmptyVoiceWorktype()
        Me._status = Enumerations2.VoiceStatus.NotSet
    End Sub

    Sub New(filepath As String, ByRef handlerPtr As VoiceHandler)
        MyClass.New(filepath)
        ' Keeps the reference passed in; the handler is shared with the caller.
        _handlerPtr = handlerPtr
    End Sub
#End Region

    Public Overrides Function ToString() As String
        Dim rtn As String = "File: " & FilePath
        rtn &= "; Size: " & FileUtil.FormatFileSize(FileSize)
        rtn &= "; Date: " & CreationDate
        ' Handler, worktype and physician parts are added only when those objects exist.
        If HandlerPtr IsNot Nothing Then
            rtn &= "; Handler: " & Handlers.HandlerDescription(HandlerPtr.Type)
        End If
        rtn &= "; Account: " & extSystem
        rtn &= "; MRN: " & mrn
        If Not worktype Is Nothing Then rtn &= "; Worktype: " & worktype.id
        If Not dictatingPhysician Is Nothing Then rtn &= "; Physician: " & dictatingPhysician.id

        Return rtn
    End Function

    Public Function GetVoice() As Voice
        Dim rtn As New Voice
        ' The date and size are converted to strings. Physician and worktype are assigned as the
        ' same objects this instance holds.
        rtn.creationDate = Me.CreationDate.ToString
        rtn.dictatingPhysician = Me.dictatingPhysician
        rtn.duration = Me.duration
        rtn.error = Me.error
        rtn.extSystem = Me.extSystem
        rtn.filename = Me.filename
        rtn.filesize = Me.FileSize.ToString
        rtn.filetype = filetype
        rtn.installId = installId
        rtn.mrn = mrn
        rtn.priority = Me.priority
        rtn.sourceDevice = Me.sourceDevice
        rtn.transAccount = Me.transAccount
        rtn.transId = Me.transId
        rtn.voiceId = Me.voiceId
        rtn.worktype = Me.worktype
        Return rtn
    End Function

    Public Sub SetHandlerPtr(ByRef _handlerPtr As VoiceHandler)
        ' The parameter shadows the field, so Me is needed to reach the field.
        Me._handlerPtr = _handlerPtr
    End Sub

    Public Sub SetVoiceListViewItemPtr(ByRef _listitemPtr As VoiceListViewItem)
        _listViewItemPtr = _listitemPtr
    End Sub

    Public Function MoveToFolder(ByVal toFolder As String) As String
        ' The target folder is created if it is missing, so the move does not fail on a new
        ' folder.
        If Not IO.Directory.Exists(toFolder) Then
            'Create the folder:
            IO.Directory.CreateDirectory(toFolder)
        End If
        'Target file name:
        Dim toPath As String = IO.Path.Combine(toFolder, Me.filename)
        Dim f As String = Path.GetFileNameWithoutExtension(FilePath)
        Dim e = Path.GetExtension(FilePath)
        ' A name clash is resolved by numbering the base name. For example, if "a.wav" exists, "a
        ' (1).wav" is tried, then "a (2).wav", until one is free.
        If IO.File.Exists(toPath) Then
            'Create a unique file to move to:
            Dim i As Integer = 1
            While IO.File.Exists(toPath)
                toPath = IO.Path.Combine(toFolder, f & " (" & i & ")" & e)
                i += 1
            End While
        End If

        ' If this move throws, the exception propagates and FilePath is left unchanged.
        IO.File.Move(FilePath, toPath)

        'Move a header file if it exists:
        ArchiveHeaderFile(f & ".txt", toFolder)

        ' The old path is saved first. Assigning FilePath then recomputes filename and size from
        ' the new location.
        LastKnownFilePath = FilePath
        FilePath = toPath

        Return toPath
    End Function

    Private Sub ArchiveHeaderFile(headerFileName As String, toFolder As String)
        ' The header shares the voice file's base name with a .txt extension. Its free name is
        ' chosen independently, so its "(n)" suffix may differ from the voice file's.
        Dim fl As String = IO.Path.Combine(Path.GetDirectoryName(FilePath), headerFileName)
        Try
            If IO.File.Exists(fl) Then
                Dim tofl As String = IO.Path.Combine(toFolder, Path.GetFileName(fl))
                If IO.File.Exists(tofl) Then
                    Dim f As String = Path.GetFileNameWithoutExtension(headerFileName)
                    Dim e = Path.GetExtension(headerFileName)
                    Dim i As Integer = 1
                    While IO.File.Exists(tofl)
                        tofl = IO.Path.Combine(toFolder, f & " (" & i & ")" & e)
                        i += 1
                    End While
                End If
                IO.File.Move(fl, tofl)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
