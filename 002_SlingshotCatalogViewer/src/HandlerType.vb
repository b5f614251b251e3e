Partial Public Class Enumerations2
    ''' <summary>
    ''' Member names become thread names through ToString, for example "Captions_ReadFiles".
    ''' Renaming a member renames its threads.
    ''' </summary>
    Public Enum HandlerType
        ''' <summary>
        ''' This indicates the handler is for Speech files.
        ''' </summary>
        Speech
        ''' <summary>
        ''' This indicates the handler is for Captions files.
        ''' </summary>
        Captions
        Dbase
        ' The recorder handlers named by Handlers, the catalog files and the tree.
        Olympus4000
        Delimited
        GenericVoiceTransporter
        Olympus3000
        Olympus330
        SpeechMike
        Grundig756FX
        DVI
        Other
        Unknown
    End Enum
End Class
