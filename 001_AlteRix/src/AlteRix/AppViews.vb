' Display modes for listing applications: icons, or large/small icons with details.
Namespace AlteRix
Public Enum AppViews
    Icons
    LargeIconsDetails
    SmallIconsDetails
End Enum
End Namespace
