Imports Microsoft.Office.Interop

''' <summary>
''' The use cases of the datasheets, one item per datasheet sheet.
''' </summary>
Public Class Anwendungsfälle
    Inherits List(Of Anwendungsfall)

    ''' <summary>
    ''' Adds the sheet's use case, read from the keyword rows in column 1 and the texts in column
    ''' intSpalte: the name from ##Dateiname##, and the ##Text## rows that follow the ##Kapitel##
    ''' rows "Anwendungsfall" and "Funktionsbeschreibung".
    ''' </summary>
    Public Sub Hinzu(xlWorkSheet As Excel.Worksheet, intSpalte As Integer)
        Dim inArray(,) As Object = xlWorkSheet.UsedRange.Value
        Dim objAnwendungsfall As New Anwendungsfall
        Dim strKapitel As String = ""
        For intZeile = 1 To UBound(inArray)
            If IsNothing(inArray(intZeile, 1)) Then Continue For
            Select Case inArray(intZeile, 1).Split(vbLf)(0)
                Case "##Dateiname##"
                    objAnwendungsfall.strMyName = inArray(intZeile, intSpalte)
                Case "##Kapitel##"
                    strKapitel = inArray(intZeile, intSpalte)
                Case "##Text##"
                    If strKapitel = "Anwendungsfall" Then objAnwendungsfall.strMyUseCase = inArray(intZeile, intSpalte)
                    If strKapitel = "Funktionsbeschreibung" Then objAnwendungsfall.strMyFunktionsbeschreibung = inArray(intZeile, intSpalte)
                    strKapitel = ""
            End Select
        Next
        Add(objAnwendungsfall)
    End Sub
End Class

Public Class Anwendungsfall
    Public strMyName As String
    Public strMyUseCase As String
    Public strMyFunktionsbeschreibung As String
End Class
