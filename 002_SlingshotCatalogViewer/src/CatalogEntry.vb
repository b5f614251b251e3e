' Holds the metadata of one catalog file and formats it as text. The ID is taken from the key path
' in the constructor and cannot change afterwards. The handler comes either from the two-argument
' constructor or from SetHandlerPtr, and only SetHandlerPtr also fills HandlerText from the
' handler's type. Version is stored as text but exposed as an Integer. ToString and ViewProperties
' share one formatter that differs only in its field separator.
Imports System
Imports System.IO

Public Class CatalogEntry
    Public Sub New(ByVal key As String)
        ' The key becomes the file name without its extension. Example: "C:\dict\AB0012.sollatra" gives
        ' "AB0012".
        _id = Path.GetFileNameWithoutExtension(key)
    End Sub
    ''' <summary>
    ''' Chains to the one-argument constructor first, so the ID is derived from the key; it stores
    ''' the handler but leaves HandlerText unset, unlike SetHandlerPtr.
    ''' </summary>
    Public Sub New(ByVal key As String, ByRef handlerPtr As VoiceHandler)
        Me.New(key)

        _handler = handlerPtr
    End Sub

    Private _date As Date
    Property [Date]() As Date
        Get
            Return _date
        End Get
        Set(ByVal value As Date)
            _date = value
        End Set
    End Property

    Private _id As String
    ReadOnly Property EntryID() As String
        Get
            Return _id
        End Get
    End Property

    Private _filePath As String
    Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    Private _fileSize As Integer
    Property FileSize() As Integer
        Get
            Return _fileSize
        End Get
        Set(ByVal value As Integer)
            _fileSize = value
        End Set
    End Property

    Private _handler As VoiceHandler
    ReadOnly Property Handler() As VoiceHandler
        Get
            Return _handler
        End Get
    End Property

    Private _handlerText As String
    Property HandlerText() As String
        Get
            Return _handlerText
        End Get
        Set(ByVal value As String)
            _handlerText = value
        End Set
    End Property

    Private _physID As String
    Property PhysicianID() As String
        Get
            Return _physID
        End Get
        Set(ByVal value As String)
            _physID = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text; the getter returns -1 whenever the stored text is not numeric. Example:
    ''' setting 7 stores "7", which reads back as 7.
    ''' </summary>
    Private _version As String
    Property Version() As Integer
        Get
            If IsNumeric(_version) Then
                Return Convert.ToInt32(_version)
            End If
            Return -1
        End Get
        Set(ByVal value As Integer)
            _version = value.ToString()
        End Set
    End Property

    Private _voiceID As String
    Property VoiceID() As String
        Get
            Return _voiceID
        End Get
        Set(ByVal value As String)
            _voiceID = value
        End Set
    End Property

    ''' <summary>
    ''' Passing Nothing clears the handler but keeps the previous HandlerText, because the text is
    ''' refreshed only for a non-null handler.
    ''' </summary>
    Public Sub SetHandlerPtr(ByRef handlerPtr As VoiceHandler)
        _handler = handlerPtr
        If _handler IsNot Nothing Then _handlerText = _handler.Type.ToString()
    End Sub

    Public Overrides Function ToString() As String
        Return ViewProperties(False)
    End Function

    ''' <summary>
    ''' Appends the fields in a fixed order, each followed by vbCrLf when multiline or by "; "
    ''' otherwise, with nothing after the last. Handler reads the live handler's type or "[null]",
    ''' while HandlerTxt prints the stored text, so the two can disagree. Version prints the raw
    ''' stored text, not the -1 the property would give.
    ''' </summary>
    Public Function ViewProperties(Optional ByVal multiline As Boolean = True) As String
        Dim Output As String = "ID: " & _id
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "Date: " & _date.ToShortDateString()
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "File Path: " & _filePath
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "File Size: " & _fileSize
        If multiline Then Output &= vbCrLf Else Output &= "; "
        If _handler IsNot Nothing Then
            Output &= "Handler: " & _handler.Type.ToString()
        Else
            Output &= "Handler: [null]"
        End If
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "HandlerTxt: " & _handlerText
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "VoiceID: " & _voiceID
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "PhysID: " & _physID
        If multiline Then Output &= vbCrLf Else Output &= "; "
        Output &= "Version: " & _version
        Return Output
    End Function
End Class
