' Builds list view rows for voice files and tree nodes for grouping them. Each row keeps its
' values in fields and copies a formatted form into the subitem at a column index the class holds,
' so a subclass can move columns by reassigning those indexes before any setter runs. Setting
' Status stamps a removal time from a per-status span, and Refresh copies every value from an
' attached SuperVoice. Tree nodes carry a fixed type, and small interfaces let physician and date
' nodes return their parent date and handler nodes.
#Region "VoiceListViewItem"

Public Class VoiceListViewItem
	Inherits ListViewItem

	Protected _status As Enumerations2.VoiceStatus
	Protected _statusText As String
	Protected _filePath As String
	Protected _handlerText As String
	''' <summary>
	''' Keeps its default until Status is set to Duplicate, ReadError or Sent; other statuses leave
	''' it unchanged.
	''' </summary>
	Protected _expireFromList As DateTime
	Protected _fileSize As Integer
	Protected _fileDate As DateTime

	''' <summary>
	''' Column positions used by the setters; subitem 0 is the item's own Text, so the filename
	''' column shares it.
	''' </summary>
	Protected _filenameColIndex As Short = 0
	Protected _sizeColIndex As Short = 1
	Protected _statusTextColIndex As Short = 2
	Protected _handlerColIndex As Short = 3
	Protected _dateColIndex As Short = 4

	Protected _handlerPtr As VoiceHandler
	Protected _superVoicePtr As SuperVoice

	''' <summary>
	''' Adds five empty subitems so that indexes 1 to 4 exist before any setter writes to them.
	''' </summary>
	Public Sub New()
		Me.SubItems.Add("")
		Me.SubItems.Add("")
		Me.SubItems.Add("")
		Me.SubItems.Add("")
		Me.SubItems.Add("")
	End Sub

	Public Sub New(ByVal filePath As String)
		Me.New()
		_filePath = filePath
		' Fills column 0 through Text directly rather than through the FilePath setter.
		Me.Text = IxneLia.SharedCode2.FileUtil.GetFileName(filePath)
	End Sub

	Public Property Status() As Enumerations2.VoiceStatus
		Get
			Return _status
		End Get
		Set(ByVal Value As Enumerations2.VoiceStatus)
			_status = Value
			' Milliseconds of the span are dropped, and no column is updated here.
			Select Case _status
				Case Enumerations2.VoiceStatus.Duplicate
					' The whole minutes and the Seconds part of the span are added, e.g. a span of
					' 2 min 30 s set at 10:00:00 gives 10:02:30.
					_expireFromList = Now.AddMinutes(Math.Truncate(TheClient2.RemoveDuplicateFromGridTS.TotalMinutes))
					_expireFromList = _expireFromList.AddSeconds(TheClient2.RemoveDuplicateFromGridTS.Seconds)

				Case Enumerations2.VoiceStatus.ReadError
					_expireFromList = Now.AddMinutes(Math.Truncate(TheClient2.RemoveReadErrorFromGridTS.TotalMinutes))
					_expireFromList = _expireFromList.AddSeconds(TheClient2.RemoveReadErrorFromGridTS.Seconds)

				Case Enumerations2.VoiceStatus.Sent
					_expireFromList = Now.AddMinutes(Math.Truncate(TheClient2.RemoveSentFromGridTS.TotalMinutes))
					_expireFromList = _expireFromList.AddSeconds(TheClient2.RemoveSentFromGridTS.Seconds)
			End Select
		End Set
	End Property

	Public Property StatusText() As String
		Get
			Return _statusText
		End Get
		Set(ByVal Value As String)
			_statusText = Value
			Me.SubItems(_statusTextColIndex).Text = _statusText
		End Set
	End Property

	Public Property FilePath() As String
		Get
			Return _filePath
		End Get
		Set(ByVal Value As String)
			_filePath = Value
			Me.SubItems(_filenameColIndex).Text = IxneLia.SharedCode2.FileUtil.GetFileName(_filePath)
		End Set
	End Property

	Public Property HandlerText() As String
		Get
			Return _handlerText
		End Get
		Set(ByVal Value As String)
			_handlerText = Value
			Me.SubItems(_handlerColIndex).Text = Value
		End Set
	End Property

	Public Property FileSize() As Integer
		Get
			Return _fileSize
		End Get
		Set(ByVal Value As Integer)
			_fileSize = Value
			Me.SubItems(_sizeColIndex).Text = IxneLia.SharedCode2.FileUtil.FormatFileSize(_fileSize)
		End Set
	End Property

	Public Property FileDate() As DateTime
		Get
			Return _fileDate
		End Get
		Set(ByVal Value As DateTime)
			_fileDate = Value
			' Joins the short date and the short time with a space.
			Me.SubItems(_dateColIndex).Text = _fileDate.ToShortDateString & " " & _fileDate.ToShortTimeString
		End Set
	End Property

	'--the date the voice should be removed from the display control
	Public ReadOnly Property ExpireFromListView() As DateTime
		Get
			Return _expireFromList
		End Get
	End Property

	Public ReadOnly Property Handler() As VoiceHandler
		Get
			Return _handlerPtr
		End Get
	End Property

	''' <summary>
	''' Only stores the reference; HandlerText is set separately and is not derived from it.
	''' </summary>
	Public Sub SetHandlerPtr(ByRef ptr As VoiceHandler)
		_handlerPtr = ptr
	End Sub

	Public ReadOnly Property SuperVoice() As SuperVoice
		Get
			Return _superVoicePtr
		End Get
	End Property

	Public Sub SetSuperVoicePtr(ByRef ptr As SuperVoice)
		_superVoicePtr = ptr
	End Sub

	''' <summary>
	''' Does nothing when no SuperVoice is attached. Because Status is set on every call, a
	''' Duplicate, ReadError or Sent row gets a fresh removal time each time it is refreshed.
	''' </summary>
	Public Overridable Sub Refresh()

		If _superVoicePtr IsNot Nothing Then
			Me.FilePath = _superVoicePtr.FilePath
			Me.FileSize = _superVoicePtr.FileSize
			Me.StatusText = _superVoicePtr.StatusText
			Me.Status = _superVoicePtr.Status
			Me.HandlerText = Handlers.HandlerDescription(_superVoicePtr.HandlerType)
			Me.FileDate = _superVoicePtr.CreationDate
		End If
	End Sub
End Class

'--used by catalog viewer 
Public Class VoiceSentListViewItem
	Inherits VoiceArchiveListViewItem

	''' <summary>
	''' Stays 0 until the private constructor sets it to 1.
	''' </summary>
	Protected _voiceidTextColIndex As Short
	Protected _voiceId As String
	''' <summary>
	''' Kept only in the field; no column shows it.
	''' </summary>
	Protected _key As String

	Public Property VoiceId() As String
		Get
			Return _voiceId
		End Get
		Set(ByVal Value As String)
			_voiceId = Value
			Me.SubItems(_voiceidTextColIndex).Text = Value
		End Set
	End Property

	Public Property Key() As String
		Get
			Return _key
		End Get
		Set(value As String)
			_key = value
		End Set
	End Property

	Private Sub New()
		' The base receives an empty path; the public constructor sets the path and the name
		' afterwards.
		MyBase.New("")

		'--setup the columns in the list view
		Me.SubItems.Add("")
		Me.SubItems.Add("")
		Me.SubItems.Add("")
		Me.SubItems.Add("")

		'--the column indexes
		_filenameColIndex = 0
		' Filename, voice id, date, age and size occupy columns 0 to 4, so the inherited setters
		' write to these positions.
		_voiceidTextColIndex = 1
		_dateColIndex = 2
		_ageTextColIndex = 3
		_sizeColIndex = 4
	End Sub

	Public Sub New(ByVal filePath As String)
		Me.New()
		_filePath = filePath
		Me.Text = IxneLia.SharedCode2.FileUtil.GetFileName(filePath)
	End Sub

	''' <summary>
	''' Only recomputes the age and does not call the base Refresh, so nothing is copied from a
	''' SuperVoice here.
	''' </summary>
	Public Overrides Sub Refresh()
		UpdateAge()
	End Sub
End Class
#End Region

Public Interface IPhysicianTreeNode
	''' <summary>
	''' Returns the date node above a physician node; IDateTreeNode does the same one level up, from
	''' date to handler.
	''' </summary>
	Function GetParentDateNode() As VoiceTreeNode
End Interface

Public Interface IDateTreeNode
	Function GetParentHandlerNode() As VoiceTreeNode
End Interface

' Marks a handler node; it has no parent to give.
Public Interface IHandlerVoiceTreeNode
End Interface

#Region "VoiceTreeNode"

''' <summary>
''' this is used to group the same kind of items in the tree
''' a tree node can then hold a collection of other tree nodes
''' which can be more VoiceTreeNodes or ICSQueueItems
''' 
''' </summary>
Public Class VoiceTreeNode
	Inherits TreeNode

	Public Enum [Type]
		Root
		Handler
		[Date]
		Physician
		AllPhysician
		Other
	End Enum

	Private _nodeType As [Type]
	''' <summary>
	''' Free-form identifier that this class neither sets nor checks.
	''' </summary>
	Public Property [ID]() As String

	''' <summary>
	''' The type can only be set here; NodeType exposes it read-only.
	''' </summary>
	Public Sub New(ByVal nodetype As [Type])
		_nodeType = nodetype
	End Sub

	Public ReadOnly Property NodeType() As [Type]
		Get
			Return _nodeType
		End Get
	End Property
End Class
Public Interface ICatalogListener

	''' <summary>
	''' Receives each catalog change, while ShowProgress receives loading progress.
	''' </summary>
	Sub ReflectChange(ByVal sender As Object, ByVal e As SentCatalogEventArgs)
	Sub ShowProgress(ByVal sender As Object, ByVal e As SentCatalogLoadingProgressArgs)
End Interface
#End Region
