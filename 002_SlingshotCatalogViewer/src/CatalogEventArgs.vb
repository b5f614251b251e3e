Imports SharedCodeCS2

''' <summary>
''' Describes one change to the catalog tree. All fields are public and can be changed by any
''' listener.
''' </summary>
Public Class SentCatalogEventArgs
    Inherits EventArgs
    Public [Date] As String
    Public Action As ActionType = ActionType.Other
    Public Handler As String
    Public HashedFile As String
    Public Physician As String

    ''' <summary>
    ''' Members are numbered from 0 in declared order. Inserting a member shifts the numbers of
    ''' those after it.
    ''' </summary>
    Public Enum ActionType
        FileAdded
        FileRemoved
        DateAdded
        DateRemoved
        HandlerAdded
        HandlerRemoved
        PhysicianAdded
        PhysicianRemoved
        Other
    End Enum

    Public Overrides Function ToString() As String
        Dim NewOutput As String = ""
        ' Concatenating the enum with & writes its numeric value, so FileAdded appears as 0.
        NewOutput &= "Action = " & Action
        NewOutput &= "; Handler = " & Handler
        NewOutput &= "; Date = " & Me.Date
        NewOutput &= "; Physician = " & Physician
        NewOutput &= "; HashedFile = " & HashedFile
        Return NewOutput
    End Function

    ''' <summary>
    ''' Arguments are in the order action, handler, date, physician, hashedFile, which differs from
    ''' the order ToString prints.
    ''' </summary>
    Public Sub New(ByVal action As ActionType, ByVal handler As String, ByVal [date] As String, ByVal physician As String, ByVal hashedFile As String)
        Me.Action = action
        Me.Handler = handler
        Me.Date = [date]
        Me.Physician = physician
        Me.HashedFile = hashedFile
    End Sub
End Class

''' <summary>
''' Progress of a catalog load. A listener sets Cancel to stop the load. The constructor never sets
''' Cancel, so it starts False.
''' </summary>
Public Class SentCatalogLoadingProgressArgs
    Inherits EventArgs

    ''' <summary>
    ''' Set to true if you want to cancel the loading progress
    ''' </summary>
    Public Cancel As Boolean
    Public FilesSoFar As Integer
    Public HashedFile As String
    Public Loaded As Boolean
    Public Message As String
    Public TotalFilesFound As Integer

    ''' <summary>
    ''' Initializes a new instance of the SentCatalogLoadingProgressArgs class
    ''' </summary>
    ''' <param name="hashedfile">The HashedFile value should be the filename for the internal tree with the FileExt stripped off</param>
    ''' <param name="filesSoFar">The FilesSoFar value represents the number of items loaded so far</param>
    ''' <param name="totalFiles">The TotalFilesFound value represents the total number of items to load (including dirs, files etc)</param>
    ''' <param name="message">The Message value is the text to send</param>
    ''' <param name="loaded">The Loaded value should be simply be true when the process is completed</param>
    Public Sub New(ByVal hashedfile As String, ByVal filesSoFar As Integer, ByVal totalFiles As Integer, ByVal message As String, ByVal loaded As Boolean)
        Me.HashedFile = hashedfile
        ' The totalFiles parameter fills TotalFilesFound.
        Me.TotalFilesFound = totalFiles
        Me.FilesSoFar = filesSoFar
        Me.Message = message
        Me.Loaded = loaded
    End Sub

    Public Overrides Function ToString() As String
        Dim NewOutput As String = ""
        NewOutput &= "HashedFile = " & HashedFile
        NewOutput &= "; TotalFilesFound = " & TotalFilesFound
        NewOutput &= "; FilesSoFar = " & FilesSoFar
        NewOutput &= "; Message = " & Message
        NewOutput &= "; Loaded = " & Loaded
        Return NewOutput
    End Function
End Class
