Imports System.Drawing

''' <summary>
''' Test helper: draws the plate block code that the OCR engine stand-in reads (documented at the
''' top of stubs/vaxocr_api_dotnet/PlateCode.cs).
''' </summary>
Friend Module PlateCode

    ''' <summary>
    ''' Draws the code of plate with its top-left corner at (left, top), in square cells of the given
    ''' side, on a white margin of one cell; returns its box: left, top, right, bottom.
    ''' </summary>
    Public Function Draw(graphics As Graphics, plate As String, left As Integer, top As Integer, cell As Integer) As Integer()
        Dim columns = plate.Length + 4
        graphics.FillRectangle(Brushes.White, left - cell, top - cell, (columns + 2) * cell, 14 * cell)
        graphics.FillRectangle(Brushes.Black, left, top, columns * cell, 12 * cell)
        graphics.FillRectangle(Brushes.White, left + cell, top + cell, (columns - 2) * cell, 10 * cell)
        For i = 0 To plate.Length - 1
            For bit = 0 To 7
                If (AscW(plate(i)) >> (7 - bit) And 1) = 1 Then
                    graphics.FillRectangle(Brushes.Black, left + (i + 2) * cell, top + (bit + 2) * cell, cell, cell)
                End If
            Next
        Next
        Return {left, top, left + columns * cell, top + 12 * cell}
    End Function

End Module
