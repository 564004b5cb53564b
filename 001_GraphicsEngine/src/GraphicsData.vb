' Describes an unmanaged pixel buffer whose length GetLength gives as rows times stride; for
' example, Height 4 and Stride 16 give 64.
Imports System.Runtime.InteropServices

Public Structure GraphicsData
    Public Data As IntPtr           'Must call Marshal.AllocHGlobal and Marshal.FreeHGlobal()
    Public Size As GraphicsSize
    Public Stride As Integer

#Region "Methods"
    Public Function GetLength() As Integer
        Return Size.Height * Stride
    End Function
#End Region
End Structure
