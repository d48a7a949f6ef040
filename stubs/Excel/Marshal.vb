' Part of the stand-in for Excel. The library releases every Excel object with
' Marshal.ReleaseComObject and FinalReleaseComObject; Mono refuses those calls for anything but a
' real COM object. Visual Basic finds this type in the global namespace before the file's
' Imports System.Runtime.InteropServices, so those calls come here unchanged.

''' <summary>
''' The objects of the stand-in hold no COM reference: there is nothing to free, and no reference
''' is left.
''' </summary>
Public NotInheritable Class Marshal
    Public Shared Function ReleaseComObject(o As Object) As Integer
        Return 0
    End Function

    Public Shared Function FinalReleaseComObject(o As Object) As Integer
        Return 0
    End Function
End Class
