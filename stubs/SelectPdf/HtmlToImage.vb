' Stand-in for SelectPdf.HtmlToImage (commercial, Windows-only; not the real library): ConvertHtmlString draws the
' text lines of the HTML, wrapped to the page width asked, black on white.
Imports System.Drawing
Imports System.Net
Imports System.Text.RegularExpressions

Namespace SelectPdf

    Public Class HtmlToImage
        Private Const Margen As Integer = 4

        Public Sub New(ByVal webPageWidth As Integer)
            Me.WebPageWidth = webPageWidth
        End Sub

        Public Property WebPageWidth As Integer

        ''' <summary>
        ''' Unlike SelectPdf, which lays out and renders the page as a browser does (CSS, images,
        ''' colours, fonts), this stub draws only the visible text in a fixed 8-point sans-serif
        ''' font; table cells are joined by two spaces, and the image height grows with the number
        ''' of wrapped lines.
        ''' </summary>
        Public Function ConvertHtmlString(ByVal htmlString As String) As Image
            Dim lineas As List(Of String) = LineasDeTexto(htmlString)
            Using fuente As New Font(FontFamily.GenericSansSerif, 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                Dim ancho As Integer = Math.Max(WebPageWidth, 2 * Margen + 10)
                Dim partidas As New List(Of String)
                Using medida As New Bitmap(1, 1)
                    Using g As Graphics = Graphics.FromImage(medida)
                        For Each l As String In lineas
                            partidas.AddRange(Parte(l, g, fuente, ancho - 2 * Margen))
                        Next
                    End Using
                End Using
                Dim alto As Integer = CInt(Math.Ceiling(fuente.GetHeight(96.0F)))
                Dim img As New Bitmap(ancho, Math.Max(1, partidas.Count) * alto + 2 * Margen)
                Using g As Graphics = Graphics.FromImage(img)
                    g.Clear(Color.White)
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    For i As Integer = 0 To partidas.Count - 1
                        g.DrawString(partidas(i), fuente, Brushes.Black, Margen, Margen + i * alto)
                    Next
                End Using
                Return img
            End Using
        End Function

        ''' <summary>El texto visible del HTML, un renglón por párrafo, título, salto o renglón de tabla.</summary>
        Private Shared Function LineasDeTexto(ByVal html As String) As List(Of String)
            Dim t As String = Regex.Replace(html, "<(head|style|script)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            t = Regex.Replace(t, "\s+", " ")
            t = Regex.Replace(t, "<br\s*/?>|</(p|div|h[1-6]|tr|li|table|title)\s*>", vbLf, RegexOptions.IgnoreCase)
            t = Regex.Replace(t, "</t[dh]\s*>", "  ", RegexOptions.IgnoreCase)
            t = Regex.Replace(t, "<[^>]*>", "")
            t = WebUtility.HtmlDecode(t)
            Dim lineas As New List(Of String)
            For Each l As String In t.Split(ChrW(10))
                l = l.Trim
                If l.Length > 0 Then lineas.Add(l)
            Next
            Return lineas
        End Function

        Private Shared Function Parte(ByVal linea As String, ByVal g As Graphics, ByVal f As Font, ByVal ancho As Integer) As List(Of String)
            Dim lista As New List(Of String)
            Dim actual As String = ""
            For Each palabra As String In linea.Split(" "c)
                Dim prueba As String = If(actual.Length = 0, palabra, actual & " " & palabra)
                If actual.Length > 0 AndAlso g.MeasureString(prueba, f).Width > ancho Then
                    lista.Add(actual)
                    actual = palabra
                Else
                    actual = prueba
                End If
            Next
            lista.Add(actual)
            Return lista
        End Function
    End Class

End Namespace
