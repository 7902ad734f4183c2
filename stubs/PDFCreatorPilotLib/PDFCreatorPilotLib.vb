' Stand-in for PDFCreatorPilotLib, an outside COM PDF library that does not exist here. It hands
' the work on to PdfSharpCore: a document opened from a template page, text written from the
' page's top-left in points, pages appended from other files, and the result saved. Every font
' is served by a monospace TTF (DejaVu Sans Mono). Only the members that the print library calls
' are here. SetLicenseData checks and unlocks nothing.
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Fonts
Imports PdfSharpCore.Pdf
Imports PdfSharpCore.Pdf.IO

Public Enum fontCharset
    DEFAULT_CHARSET = 1
End Enum

Public Class PDFDocument4
    Private Documento As PdfDocument
    Private Grafica As XGraphics
    Private ReadOnly Caratteri As New List(Of XFontStyle)
    Private Carattere As XFont

    Shared Sub New()
        GlobalFontSettings.FontResolver = New FontMonospazio
    End Sub

    Public Sub SetLicenseData(Nome As String, Chiave As String)
    End Sub

    Public Sub Open(NomeFile As String, Optional Password As String = "")
        Documento = PdfReader.Open(NomeFile, PdfDocumentOpenMode.Modify)
    End Sub

    ' Answers the id that UseFont takes.
    Public Function AddFont(Nome As String, Optional Grassetto As Boolean = False, Optional Corsivo As Boolean = False, Optional Sottolineato As Boolean = False, Optional Barrato As Boolean = False, Optional Charset As fontCharset = fontCharset.DEFAULT_CHARSET) As Integer
        Dim Stile As XFontStyle = XFontStyle.Regular
        If Grassetto Then Stile = Stile Or XFontStyle.Bold
        If Corsivo Then Stile = Stile Or XFontStyle.Italic
        If Sottolineato Then Stile = Stile Or XFontStyle.Underline
        If Barrato Then Stile = Stile Or XFontStyle.Strikeout
        Caratteri.Add(Stile)
        Return Caratteri.Count - 1
    End Function

    Public Sub UseFont(IdFont As Integer, Dimensione As Double)
        Carattere = New XFont(FontMonospazio.Famiglia, Dimensione, Caratteri(IdFont))
    End Sub

    ' Writes on the first page; x and y are points from the page's top-left corner.
    Public Sub ShowTextAt(X As Double, Y As Double, Testo As String)
        If String.IsNullOrEmpty(Testo) Then Exit Sub
        If Grafica Is Nothing Then Grafica = XGraphics.FromPdfPage(Documento.Pages(0), XGraphicsPdfPageOptions.Append)
        Grafica.DrawString(Testo, Carattere, XBrushes.Black, X, Y, XStringFormats.TopLeft)
    End Sub

    ' Adds every page of another file after the pages already there.
    Public Sub Append(NomeFile As String, Password As String)
        Using Altro = PdfReader.Open(NomeFile, PdfDocumentOpenMode.Import)
            For Each Pagina As PdfPage In Altro.Pages
                Documento.AddPage(Pagina)
            Next
        End Using
    End Sub

    Public Sub SaveToFile(NomeFile As String, Apri As Boolean)
        If Grafica IsNot Nothing Then
            Grafica.Dispose()
            Grafica = Nothing
        End If
        Documento.Save(NomeFile)
    End Sub
End Class

Public Class PDFDocument4Class
    Inherits PDFDocument4
End Class

' Serves DejaVu Sans Mono (Debian package fonts-dejavu-core) for every family and style.
Friend Class FontMonospazio
    Implements IFontResolver

    Friend Const Famiglia As String = "DejaVu Sans Mono"
    Private Const FileFont As String = "/usr/share/fonts/truetype/dejavu/DejaVuSansMono.ttf"

    Public ReadOnly Property DefaultFontName As String Implements IFontResolver.DefaultFontName
        Get
            Return Famiglia
        End Get
    End Property

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo(Famiglia, isBold, isItalic)
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return System.IO.File.ReadAllBytes(FileFont)
    End Function
End Class
