''' <summary>
''' Window layout that is saved to the file named by File. All fields are value types, so a new
''' instance has zero sizes, widths and position, and a Normal window state. Formatter-based
''' serialization stores the private fields by name, so renaming or retyping one changes how a file
''' written earlier is read back.
''' </summary>
<Serializable()> Public Class FormMainSettings
    Private _splitterPosition As Integer
    Private _headerFilenameWidth As Integer
    Private _headerStatusWidth As Integer
    Private _headerSizeWidth As Integer
    Private _headerHandlerWidth As Integer

    Private _headerDateWidth As Integer

    Private _headerVoiceIDWidth As Integer
    Private _headerAgeWidth As Integer


    Private _width As Integer
    Private _height As Integer
    Private _state As FormWindowState
    Private _location As Point

    ''' <summary>
    ''' Built on every read from TheClient.localUserDirectory, so it follows any change to that
    ''' directory. The file name "uiset.main.bin" is fixed.
    ''' </summary>
    ReadOnly Property File As String
        Get
            Return TheClient.localUserDirectory & "\uiset.main.bin"
        End Get
    End Property
    Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Property State() As FormWindowState
        Get
            Return _state
        End Get
        Set(ByVal value As FormWindowState)
            _state = value
        End Set
    End Property
    Property Location() As Point
        Get
            Return _location
        End Get
        Set(ByVal value As Point)
            _location = value
        End Set
    End Property


    Property HeaderFilenameWidth() As Integer
        Get
            Return _headerFilenameWidth
        End Get
        Set(ByVal value As Integer)
            _headerFilenameWidth = value
        End Set
    End Property
    Property HeaderStatusWidth() As Integer
        Get
            Return _headerStatusWidth
        End Get
        Set(ByVal value As Integer)
            _headerStatusWidth = value
        End Set
    End Property
    Property HeaderSizeWidth() As Integer
        Get
            Return _headerSizeWidth
        End Get
        Set(ByVal value As Integer)
            _headerSizeWidth = value
        End Set
    End Property

    Property HeaderHandlerWidth() As Integer
        Get
            Return _headerHandlerWidth
        End Get
        Set(ByVal value As Integer)
            _headerHandlerWidth = value
        End Set
    End Property
    Property HeaderDateWidth() As Integer
        Get
            Return _headerDateWidth
        End Get
        Set(ByVal value As Integer)
            _headerDateWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Splitter distance, kept with the column widths so the whole layout is restored together.
    ''' </summary>
    Property SplitterPosition() As Integer
        Get
            Return _splitterPosition
        End Get
        Set(ByVal value As Integer)
            _splitterPosition = value
        End Set
    End Property

    Property HeaderVoiceIDWidth() As Integer
        Get
            Return _headerVoiceIDWidth
        End Get
        Set(ByVal value As Integer)
            _headerVoiceIDWidth = value
        End Set
    End Property
    Property HeaderAgeWidth() As Integer
        Get
            Return _headerAgeWidth
        End Get
        Set(ByVal value As Integer)
            _headerAgeWidth = value
        End Set
    End Property
End Class
