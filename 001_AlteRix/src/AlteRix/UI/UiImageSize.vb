' Image sizes whose numeric value equals the pixel size, e.g. Regular_32 is 32.
Namespace AlteRix.UI
Public Enum UiImageSize
    Tiny_16 = 16
    Smaller_20 = 20
    Small_24 = 24
    Regular_32 = 32
    Big_48 = 48
End Enum


End Namespace
