' Button sets a dialog can offer: OK/Cancel, Yes/No, or OK only.
Namespace AlteRix
Public Enum DialogButtons
    OkCancel
    YesNo
    OkOnly
End Enum
End Namespace
