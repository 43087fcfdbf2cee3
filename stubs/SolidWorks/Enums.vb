' Stand-in for the CAD system's API constants (SolidWorks.Interop.swconst): only the enumerations and
' members that the add-in names. The values are this stand-in's own choice; preference keys stay clear of
' the plain numbers the add-in passes (104, 198).

Namespace SolidWorks.Interop.swconst

    Public Enum swLengthUnit_e
        swMM = 0
        swMETER = 2
        swINCHES = 3
    End Enum

    Public Enum swArrowStyle_e
        swNO_ARROWHEAD = 1
    End Enum

    Public Enum swUserPreferenceIntegerValue_e
        swDetailingArrowStyleForDimensions = 2001
    End Enum

    Public Enum swUserPreferenceToggle_e
        swSelectionThruTransparency = 1001
        swDisplaySketches = 1002
        swInputDimValOnCreate = 1003
    End Enum

    Public Enum swDocumentTypes_e
        swDocPART = 1
        swDocDRAWING = 3
    End Enum

    Public Enum swWindowState_e
        swWindowRestored = 0
        swWindowMinimized = 1
        swWindowMaximized = 2
    End Enum

    Public Enum swInConfigurationOpts_e
        swThisConfiguration = 1
    End Enum

End Namespace
