' Stand-in for the CAD program's constants: only the members the macro uses.
Namespace SolidWorks.Interop.swconst

    Public Enum swDocumentTypes_e
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swComponentSuppressionState_e
        swComponentSuppressed = 0
        swComponentFullyResolved = 2
    End Enum

    Public Enum swInConfigurationOpts_e
        swAllConfiguration = 1
    End Enum
End Namespace
