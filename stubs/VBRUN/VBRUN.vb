' Stand-in for the VB6 run-time type library VBRUN: the constants the forms name, with VB6's values.
Namespace VBRUN

    Public Enum MousePointerConstants
        vbCrosshair = 2
    End Enum

    Public Enum MouseButtonConstants
        vbLeftButton = 1
    End Enum

End Namespace
