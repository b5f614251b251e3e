' Enumerations for an auto-closing message box: the button set, icon, dialog kind, which button
' gets focus or acts as default, and the answer returned.
Namespace AutoCloseMsgBox

    Public Enum FocusOnClose
        YesBttn = 0
        NoBttn = 1
        OkBttn = 2
        [Default] = 3
        ''' <summary>
        ''' These aliases equal 0 and 1, so they compare equal to YesBttn and NoBttn.
        ''' </summary>
        PYesButton = YesBttn
        PNoButton = NoBttn
    End Enum

    Public Enum Buttons
        YesNo
        Ok
    End Enum

    Public Enum IconType
        Info
        Exclamation
        Critical
        Question
        UpdateAgent
    End Enum

    ''' <summary>
    ''' Members match FocusOnClose name for name, 0 to 3.
    ''' </summary>
    Public Enum DefaultBttn
        Yes = 0
        No = 1
        Ok = 2
        [Default] = 3
    End Enum

    Public Enum DialogType
        Question
        OkOnly
        OkCancel
        ''' <summary>
        ''' An alias of Question (0), not a separate kind.
        ''' </summary>
        YesNo = Question
    End Enum

    Public Enum Result
        Yes
        No
        YesAndFutureIgnore
        NoAndFutureIgnore
        Ok
        OkAndFutureIgnore
        AutoClose
        AutoCloseAndFutureIgnore
        ' Names the update notice reads: P is a plain answer, the others had "ignore" ticked.
        PYes = Yes
        PNo = No
        PTimeoutYes = AutoClose
        PTimeoutNo = AutoCloseAndFutureIgnore
    End Enum

End Namespace
