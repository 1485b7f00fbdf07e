Imports iTextSharp.text
Imports iTextSharp.text.pdf

''' <summary>
''' Pied de page justifié des rapports PDF : à la fin de chaque page, une ligne dans la marge du
''' bas, la date et l'heure d'impression à gauche et "Page N" à droite.
''' </summary>
Public Class PdfFooter
    Inherits PdfPageEventHelper

    Public Overrides Sub OnEndPage(writer As PdfWriter, document As Document)
        Dim police = FontFactory.GetFont("Helvetica", 8)
        Dim y = document.BottomMargin / 2
        ColumnText.ShowTextAligned(writer.DirectContent, Element.ALIGN_LEFT,
            New Phrase(DateTime.Now.ToString("dd/MM/yyyy HH:mm"), police), document.Left, y, 0)
        ColumnText.ShowTextAligned(writer.DirectContent, Element.ALIGN_RIGHT,
            New Phrase("Page " & writer.PageNumber, police), document.Right, y, 0)
    End Sub
End Class
