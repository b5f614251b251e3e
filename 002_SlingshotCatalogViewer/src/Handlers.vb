' Keeps the process-wide registry of voice handlers and helpers around it. InitHandlers fills
' ListOfHandlers, and HandlersRunning reads the state of every registered handler. The two
' HandlerDescription overloads turn a handler type, given as an enum value or as a name, into
' display text. The string overload resolves the name to an enum value and delegates to the enum
' overload.
Imports SharedCodeCS2

Public Module Handlers
    Private _lockObject As New Object

    ''' <summary>
    ''' Keyed by the handler type's enum name, e.g. "Olympus4000"; every value must be a
    ''' VoiceHandler, since HandlersRunning casts each one.
    ''' </summary>
    Public ListOfHandlers As New Hashtable()

    ''' <summary>
    ''' Hashtable.Add rejects a key already present, so a second call throws ArgumentException; it
    ''' must run before HandlersRunning can count anything.
    ''' </summary>
    Public Sub InitHandlers()
        ListOfHandlers.Add(Enumerations2.HandlerType.Olympus4000.ToString(), New HandlerDS4000())
    End Sub

    Function HandlersRunning() As Integer
        Dim iRunning As Integer = 0
        For Each Handler As VoiceHandler In ListOfHandlers.Values
            ' Stopping counts together with Started, so a handler that is still shutting down is
            ' reported as running.
            If Handler.State = Enumerations2.HandlerState.Started Or Handler.State = Enumerations2.HandlerState.Stopping Then
                iRunning += 1
            End If
        Next

        Return iRunning
    End Function

    ''' <summary>
    ''' A type without a Case falls out of the Select, and the function returns Nothing.
    ''' </summary>
    Public Function HandlerDescription(ByVal type As Enumerations2.HandlerType) As String
        Select Case type
            Case Enumerations2.HandlerType.GenericVoiceTransporter
                Return "Generic Voice Transporter"
            Case Enumerations2.HandlerType.Olympus3000
                Return "Olympus 3000"
            Case Enumerations2.HandlerType.Olympus330
                Return "Olympus DS-2/DS-330"
            Case Enumerations2.HandlerType.Delimited
                Return "Filename Delimited"
            Case Enumerations2.HandlerType.SpeechMike
                Return "Philips SpeechMike"
            Case Enumerations2.HandlerType.Olympus4000
                Return "Olympus Professional"
            Case Enumerations2.HandlerType.Grundig756FX
                Return "Grundig 756FX"
            Case Enumerations2.HandlerType.DVI
                Return "DVI"
            Case Enumerations2.HandlerType.Other
                Return "Other"
            Case Enumerations2.HandlerType.Unknown
                Return "Unknown"
        End Select
    End Function
    ''' <summary>
    ''' Only the listed spellings match: "Speech Mike" and "Philips SpeechMike" both map to
    ''' SpeechMike, "Grundig 756FX" needs its space, and names such as "DVI" return Nothing.
    ''' </summary>
    Public Function HandlerDescription(ByVal type As String) As String
        Select Case type
            Case "GenericVoiceTransporter"
                Return HandlerDescription(Enumerations2.HandlerType.GenericVoiceTransporter)
            Case "Olympus3000"
                Return HandlerDescription(Enumerations2.HandlerType.Olympus3000)
            Case "Olympus330"
                Return HandlerDescription(Enumerations2.HandlerType.Olympus330)
            Case "Delimited"
                Return HandlerDescription(Enumerations2.HandlerType.Delimited)
            Case "Olympus4000"
                Return HandlerDescription(Enumerations2.HandlerType.Olympus4000)
            Case "Speech Mike", "Philips SpeechMike"
                Return HandlerDescription(Enumerations2.HandlerType.SpeechMike)
            Case "Grundig 756FX"
                Return HandlerDescription(Enumerations2.HandlerType.Grundig756FX)
            Case "Other"
                Return HandlerDescription(Enumerations2.HandlerType.Other)
            Case "Unknown"
                Return HandlerDescription(Enumerations2.HandlerType.Unknown)
        End Select
    End Function

    Private Delegate Sub updateStatusInActivityListDelegate(ByVal filepath As String, ByVal status As Enumerations2.VoiceStatus, ByVal text As String)
    Private Delegate Sub addToActivityGridDelegate(ByVal filepath As String, ByVal handler As String, ByVal size As String, ByVal thedate As String, ByVal status As String)
    Private Delegate Sub outputToConsoleDelegate(ByVal message As String)

End Module
