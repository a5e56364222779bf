' Window style codes for showing a window normally, maximized or minimized, with focus.
Imports System
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic

Public Enum WshWindowStyle
    WshNormalFocus = 1
    WshMaximizedFocus = 3
    WshMinimizedFocus = 7
End Enum
