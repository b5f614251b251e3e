' A list view row for one archived voice file, built on VoiceListViewItem, which holds the file
' path, date, size and handler. The constructor adds the empty subitems and maps each column to
' its subitem index; the properties read and write cells through those indices, so the two must
' agree. Refresh rebuilds the handler text and the relative-age text from the file date, and
' UpdateAge can also be called alone to keep ages current.
Imports System
Imports System.Drawing

Imports IxneLia
Imports IxneLia.SharedCode2

Public Class VoiceArchiveListViewItem
    Inherits VoiceListViewItem

#Region "MemberVariables"
    Protected _ageTextColIndex As Short
    Protected _physicianId As String
#End Region

#Region "Constructors"

    ''' <summary>
    ''' The item's own Text is subitem 0 and holds the file name; after the added subitems the
    ''' handler is at 1, the date at 2, the age at 3 and the size at 4.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _filePath = Me.FilePath
        Me.Text = FileUtil.GetFileName(Me.FilePath)

        Me.SubItems.Add("") 'Handler
        Me.SubItems.Add("") 'Date
        Me.SubItems.Add("") 'Age
        Me.SubItems.Add("") 'Size
        Me.SubItems.Add("")
        Me._filenameColIndex = 0
        Me._handlerColIndex = 1
        Me._dateColIndex = 2
        Me._ageTextColIndex = 3
        Me._sizeColIndex = 4
    End Sub

    ''' <summary>
    ''' Chaining to the parameterless constructor first creates the subitems and indices before the
    ''' path and name are set.
    ''' </summary>
    Public Sub New(ByVal filePath As String)
        Me.New()

        Me._filePath = filePath
        Me.Text = FileUtil.GetFileName(filePath)
    End Sub

#End Region

#Region "Properties"

    Public Property AgeText() As String
        Get
            Return SubItems(Me._ageTextColIndex).Text
        End Get
        Set(ByVal Value As String)
            SubItems(Me._ageTextColIndex).Text = Value
        End Set
    End Property

    Public Overridable Property PhysicianID() As String
        Get
            Return _physicianId
        End Get
        Set(ByVal Value As String)
            _physicianId = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks a unit by thresholds on the time since FileDate: 45 seconds gives "Less than 1
    ''' minute.", 90 minutes gives "1 hours, 30 minutes.", and 2 days 3 hours gives "2 days.".
    ''' </summary>
    Public Overridable Sub UpdateAge()
        Dim age As TimeSpan = Now.Subtract(Me.FileDate)
        If age.TotalMinutes < 1 Then
            Me.AgeText = "Less than 1 minute."
        ElseIf age.TotalHours < 1 Then
            If age.Minutes = 1 Then
                Me.AgeText = age.Minutes & " minute."
            Else
                Me.AgeText = age.Minutes & " minutes."
            End If

        ElseIf age.TotalDays < 1 Then
            If age.Minutes = 1 Then
                Me.AgeText = age.Hours & " hours, " & age.Minutes & " minute."
            Else
                Me.AgeText = age.Hours & " hours, " & age.Minutes & " minutes."
            End If

        Else
            If age.Days = 1 Then
                Me.AgeText = age.Days & " day."

            Else
                Me.AgeText = age.Days & " days."

            End If


        End If
    End Sub

    ' Public methods
    Public Overrides Sub Refresh()
        ' The handler's type is looked up in Handlers to get its display text, and then the age
        ' cell is recomputed.
        Me.HandlerText = Handlers.HandlerDescription(Me.Handler.Type)
        Me.UpdateAge()
    End Sub

#End Region
End Class 'VoiceArchiveListViewItem
