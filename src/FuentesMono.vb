Imports PdfSharp.Fonts

''' <summary>
''' Under Mono, PDFsharp can't read the system's font bytes (it asks GetDC, which Mono lacks), so
''' the receipt's fonts are served from the installed DejaVu Sans files.
''' </summary>
Class FuentesMono
    Implements IFontResolver

    Private Const Carpeta As String = "/usr/share/fonts/truetype/dejavu/"

    ''' <summary>
    ''' Registers the resolver once, only when running under Mono.
    ''' </summary>
    Public Shared Sub Registrar()
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New FuentesMono
        End If
    End Sub

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo(If(isBold, "DejaVuSans-Bold", "DejaVuSans"))
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(Carpeta & faceName & ".ttf")
    End Function
End Class
