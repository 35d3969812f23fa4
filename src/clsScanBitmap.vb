Public Class clsScanBitmap
    ''' <summary>
    ''' Returns the painted size of sText in oFont on oGraphics.
    ''' </summary>
    Public Function GetStringLengthInPixel(ByVal oGraphics As Graphics, ByVal sText As String, ByVal oFont As Font) As SizeF
        Return oGraphics.MeasureString(sText, oFont)
    End Function
End Class
