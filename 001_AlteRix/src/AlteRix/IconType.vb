' Icon shown in a dialog box, from information through to error.
Namespace AlteRix
Public Enum IconType
    Info
    Question
    Tip
    Exclamation
    ErrorBox
End Enum
End Namespace
