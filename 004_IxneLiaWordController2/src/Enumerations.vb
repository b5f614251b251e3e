Namespace Enumerations

    ''' <summary>
    ''' NotSet and Unknown come before the releases, so NotSet is 0 and Office2000 is 2.
    ''' </summary>
    Public Enum OfficeVersion
        NotSet
        Unknown
        Office2000
        OfficeXP
        Office2003
        Office2007
        Office2010
        Office2013
        Office2016
    End Enum

    Public Enum WordWindowState
        ''' <summary>
        ''' These take 0 to 2, and the two aliases below share 0 and 1.
        ''' </summary>
        WINDOW_STATE_NORMAL
        WINDOW_STATE_MINIMIZE
        WINDOW_STATE_MAXIMIZE
        ' The names the report code uses.
        WordWindowStateVisible = WINDOW_STATE_NORMAL
        WordWindowStateMinimized = WINDOW_STATE_MINIMIZE
    End Enum

    Public Enum WordApplicationProperty
        NAME
        VERSION
        STARTUP_FOLDER
        DOCUMENT_COUNT
        VISIBLE
    End Enum

End Namespace
