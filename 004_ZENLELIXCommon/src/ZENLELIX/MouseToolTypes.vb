' Lists the tools a mouse can act as.
Option Strict Off
Option Explicit On
Imports ZENLELIX.Common
Namespace Global.ZENLELIX
Public Enum MouseToolTypes
        ''' <summary>
        ''' Only None is fixed at 0; the other members take the following values in order, so
        ''' inserting or reordering members changes their numbers.
        ''' </summary>
        None = 0
        Pointer
        SelectPointer
        DrawArea
        DrawLine
        DrawLine2
        Pan
        ZoomTool
        Camera
        HorizontalPlane
        UserDefinedPlane
End Enum

End Namespace
