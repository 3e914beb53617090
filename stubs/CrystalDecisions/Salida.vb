' Stand-in renderer for the Crystal Reports runtime (not the real library): writes a report as HTML or as PDF
' (PDFsharp) with its name, text objects, parameter values and the rows of its data-source tables, and prints
' the PDF on a CUPS queue with lp.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Friend Class Salida

        ''' <summary>Un bloque del reporte: un título y sus renglones; en una tabla el primer renglón es el encabezado.</summary>
        Private Class Bloque
            Public Titulo As String
            Public EsTabla As Boolean
            Public Filas As New List(Of Object())
        End Class

        Private Shared ReadOnly Invariante As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>
        ''' Formula fields are never evaluated or shown, and text objects are listed without regard
        ''' to any section; the real engine evaluates the formulas placed on the report and leaves
        ''' out suppressed sections.
        ''' </summary>
        Private Shared Function Bloques(ByVal rep As ReportDocument) As List(Of Bloque)
            Dim lista As New List(Of Bloque)

            Dim textos As New Bloque
            For Each o As ReportObject In rep.ReportDefinition.ReportObjects
                Dim t As TextObject = TryCast(o, TextObject)
                If t IsNot Nothing AndAlso Not String.IsNullOrEmpty(t.Text) Then textos.Filas.Add(New Object() {t.Text})
            Next
            If textos.Filas.Count > 0 Then lista.Add(textos)

            If rep.DataDefinition.ParameterFields.Count > 0 Then
                Dim pars As New Bloque With {.Titulo = "Parámetros", .EsTabla = True}
                pars.Filas.Add(New Object() {"Parámetro", "Valor"})
                For Each p As ParameterFieldDefinition In rep.DataDefinition.ParameterFields
                    Dim valores As New List(Of String)
                    For Each v As ParameterValue In p.CurrentValues
                        Dim d As ParameterDiscreteValue = TryCast(v, ParameterDiscreteValue)
                        If d IsNot Nothing Then valores.Add(Texto(d.Value))
                    Next
                    pars.Filas.Add(New Object() {p.Name, String.Join(" / ", valores)})
                Next
                lista.Add(pars)
            End If

            AgregaTablas(rep, "", lista)
            For Each s As ReportDocument In rep.Subreports
                ' A subreport is hidden only when a section with the subreport's own name is
                ' suppressed; the real engine hides it by the suppression of whichever section
                ' holds it, whatever that section is named.
                Dim seccion As Section = rep.ReportDefinition.Sections(s.Name)
                If seccion Is Nothing OrElse Not seccion.SectionFormat.EnableSuppress Then AgregaTablas(s, s.Name & " - ", lista)
            Next
            Return lista
        End Function

        Private Shared Sub AgregaTablas(ByVal rep As ReportDocument, ByVal prefijo As String, ByVal lista As List(Of Bloque))
            Dim ds As DataSet = rep.Datos
            If ds Is Nothing Then Exit Sub
            For Each t As Table In rep.Database.Tables
                If Not ds.Tables.Contains(t.Name) Then Continue For
                Dim dt As DataTable = ds.Tables(t.Name)
                Dim campos As String()
                If t.Campos Is Nothing Then
                    campos = New String(dt.Columns.Count - 1) {}
                    For i As Integer = 0 To dt.Columns.Count - 1
                        campos(i) = dt.Columns(i).ColumnName
                    Next
                Else
                    campos = t.Campos
                End If

                Dim b As New Bloque With {.Titulo = prefijo & t.Name, .EsTabla = True}
                Dim encabezado(campos.Length - 1) As Object
                For i As Integer = 0 To campos.Length - 1
                    encabezado(i) = campos(i).Substring(campos(i).IndexOf("."c) + 1)
                Next
                b.Filas.Add(encabezado)
                For Each fila As DataRow In Filtra(rep, dt, t.Filtro)
                    Dim celdas(campos.Length - 1) As Object
                    For i As Integer = 0 To campos.Length - 1
                        Dim v As Object = ValorDeCampo(ds, fila, campos(i))
                        If TypeOf v Is Byte() Then celdas(i) = v Else celdas(i) = Texto(v)
                    Next
                    b.Filas.Add(celdas)
                Next
                lista.Add(b)
            Next
        End Sub

        Private Shared Function Filtra(ByVal rep As ReportDocument, ByVal dt As DataTable, ByVal filtro As String) As IEnumerable(Of DataRow)
            If String.IsNullOrEmpty(filtro) Then Return dt.Select()
            Dim expresion As String = filtro
            For Each p As ParameterFieldDefinition In rep.DataDefinition.ParameterFields
                Dim valor As String = ""
                If p.CurrentValues.Count > 0 Then valor = Texto(CType(p.CurrentValues(0), ParameterDiscreteValue).Value)
                expresion = expresion.Replace("{?" & p.Name & "}", valor.Replace("'", "''"))
            Next
            ' {tabla.Columna} es, como en Campos, el valor (en texto) del renglón enlazado: se evalúa en una copia de la tabla
            ' con una columna por referencia.
            Dim enlaces As MatchCollection = Regex.Matches(expresion, "\{([^}]+)\}")
            If enlaces.Count > 0 Then
                dt = dt.Copy()
                For i As Integer = 0 To enlaces.Count - 1
                    dt.Columns.Add("Enlace" & i, GetType(String))
                    For Each r As DataRow In dt.Rows
                        r("Enlace" & i) = Texto(ValorDeCampo(rep.Datos, r, enlaces(i).Groups(1).Value))
                    Next
                    expresion = expresion.Replace(enlaces(i).Value, "Enlace" & i)
                Next
            End If
            Try
                Return dt.Select(expresion)
            Catch ex As Exception
                ' Un filtro que no aplica a estos datos (columna ausente, parámetro vacío) muestra todo.
                Return dt.Select()
            End Try
        End Function

        ''' <summary>
        ''' "tabla.Columna" toma Columna del renglón de tabla que coincide en la primera columna que comparten;
        ''' "tabla.otra.Columna" sigue de tabla a otra de la misma manera.
        ''' </summary>
        Private Shared Function ValorDeCampo(ByVal ds As DataSet, ByVal fila As DataRow, ByVal campo As String) As Object
            Dim partes As String() = campo.Split("."c)
            For i As Integer = 0 To partes.Length - 2
                If Not ds.Tables.Contains(partes(i)) Then Return DBNull.Value
                fila = FilaEnlazada(ds.Tables(partes(i)), fila)
                If fila Is Nothing Then Return DBNull.Value
            Next
            If fila.Table.Columns.Contains(partes(partes.Length - 1)) Then Return fila(partes(partes.Length - 1))
            Return DBNull.Value
        End Function

        Private Shared Function FilaEnlazada(ByVal otra As DataTable, ByVal fila As DataRow) As DataRow
            For Each c As DataColumn In otra.Columns
                If fila.Table.Columns.Contains(c.ColumnName) Then
                    Dim buscado As String = Texto(fila(c.ColumnName))
                    For Each r As DataRow In otra.Rows
                        If Texto(r(c)) = buscado Then Return r
                    Next
                    Return Nothing
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function Texto(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is Decimal Then Return CDec(v).ToString("0.00", Invariante)
            If TypeOf v Is Double OrElse TypeOf v Is Single Then Return CDbl(v).ToString("0.##", Invariante)
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm", Invariante)
            If TypeOf v Is Byte() Then Return "[imagen]"
            Return Convert.ToString(v, Invariante)
        End Function

#Region "HTML"
        Friend Shared Function Html(ByVal rep As ReportDocument) As String
            Dim sb As New StringBuilder
            sb.AppendLine("<!DOCTYPE html>")
            sb.AppendLine("<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(rep.Name) & "</title>")
            sb.AppendLine("<style>body{font-family:sans-serif;font-size:12px}table{border-collapse:collapse;margin-bottom:8px}td,th{border:1px solid #999;padding:1px 4px;text-align:left}</style>")
            sb.AppendLine("</head><body>")
            sb.AppendLine("<h1>" & WebUtility.HtmlEncode(rep.Name) & "</h1>")
            For Each b As Bloque In Bloques(rep)
                If b.Titulo IsNot Nothing Then sb.AppendLine("<h2>" & WebUtility.HtmlEncode(b.Titulo) & "</h2>")
                If b.EsTabla Then
                    sb.AppendLine("<table>")
                    For i As Integer = 0 To b.Filas.Count - 1
                        sb.Append("<tr>")
                        For Each c As Object In b.Filas(i)
                            Dim etiqueta As String = If(i = 0, "th", "td")
                            sb.Append("<" & etiqueta & ">" & CeldaHtml(c) & "</" & etiqueta & ">")
                        Next
                        sb.AppendLine("</tr>")
                    Next
                    sb.AppendLine("</table>")
                Else
                    For Each f As Object() In b.Filas
                        sb.AppendLine("<p>" & CeldaHtml(f(0)) & "</p>")
                    Next
                End If
            Next
            sb.AppendLine("</body></html>")
            Return sb.ToString
        End Function

        Private Shared Function CeldaHtml(ByVal c As Object) As String
            Dim bytes As Byte() = TryCast(c, Byte())
            If bytes IsNot Nothing Then
                Return "<img alt=""imagen"" src=""data:" & TipoDeImagen(bytes) & ";base64," & Convert.ToBase64String(bytes) & """>"
            End If
            Return WebUtility.HtmlEncode(CStr(c)).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>")
        End Function

        Private Shared Function TipoDeImagen(ByVal b As Byte()) As String
            If b.Length > 3 AndAlso b(0) = &H89 AndAlso b(1) = &H50 Then Return "image/png"
            If b.Length > 3 AndAlso b(0) = &HFF AndAlso b(1) = &HD8 Then Return "image/jpeg"
            If b.Length > 3 AndAlso b(0) = &H42 AndAlso b(1) = &H4D Then Return "image/bmp"
            Return "application/octet-stream"
        End Function
#End Region

#Region "PDF"
        Private Shared ReadOnly Candado As New Object

        Friend Shared Function Pdf(ByVal rep As ReportDocument) As Byte()
            SyncLock Candado
                ' Sin fuentes de Windows, PDFsharp usa las que trae su propio paquete.
                If GlobalFontSettings.FontResolver Is Nothing Then
                    GlobalFontSettings.FontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver()
                End If
            End SyncLock

            ' Hoja carta.
            Dim ancho As Double = 612, alto As Double = 792
            ' Every page is letter size with fixed margins whatever the report's page settings;
            ' the real export uses the report's own paper size and margins.
            Const margen As Double = 36

            Dim doc As New PdfDocument
            doc.Info.Title = rep.Name
            Dim fuente As New XFont("Arial", 9)
            Dim negrita As New XFont("Arial", 9, XFontStyleEx.Bold)
            Dim titulo As New XFont("Arial", 14, XFontStyleEx.Bold)
            Dim renglon As Double = 12
            Dim gfx As XGraphics = Nothing
            Dim y As Double = 0

            Dim NuevaPagina = Sub()
                                  If gfx IsNot Nothing Then gfx.Dispose()
                                  Dim pagina As PdfPage = doc.AddPage()
                                  pagina.Width = XUnit.FromPoint(ancho)
                                  pagina.Height = XUnit.FromPoint(alto)
                                  gfx = XGraphics.FromPdfPage(pagina)
                                  y = margen
                              End Sub
            Dim Escribe = Sub(t As String, f As XFont, x As Double)
                              If y + renglon > alto - margen Then NuevaPagina()
                              gfx.DrawString(t, f, XBrushes.Black, x, y + renglon - 3)
                          End Sub

            NuevaPagina()
            Escribe(rep.Name, titulo, margen)
            y += renglon * 2

            For Each b As Bloque In Bloques(rep)
                If b.Titulo IsNot Nothing Then
                    y += renglon / 2
                    Escribe(b.Titulo, negrita, margen)
                    y += renglon
                End If
                If Not b.EsTabla Then
                    For Each f As Object() In b.Filas
                        For Each linea As String In Parte(CStr(f(0)), gfx, fuente, ancho - 2 * margen)
                            Escribe(linea, fuente, margen)
                            y += renglon
                        Next
                    Next
                    Continue For
                End If

                ' Columnas del ancho de su texto más largo, hasta repartir el ancho de la página.
                Dim n As Integer = b.Filas(0).Length
                Dim anchos(n - 1) As Double
                For Each f As Object() In b.Filas
                    For i As Integer = 0 To n - 1
                        anchos(i) = Math.Max(anchos(i), gfx.MeasureString(CeldaPdf(f(i)), fuente).Width + 8)
                    Next
                Next
                Dim disponible As Double = ancho - 2 * margen
                Dim total As Double = 0
                For Each a As Double In anchos
                    total += a
                Next
                If total > disponible Then
                    For i As Integer = 0 To n - 1
                        anchos(i) = anchos(i) * disponible / total
                    Next
                End If

                For k As Integer = 0 To b.Filas.Count - 1
                    Dim f As Object() = b.Filas(k)
                    Dim partes(n - 1) As List(Of String)
                    Dim alturas As Integer = 1
                    For i As Integer = 0 To n - 1
                        partes(i) = Parte(CeldaPdf(f(i)), gfx, fuente, anchos(i) - 4)
                        alturas = Math.Max(alturas, partes(i).Count)
                    Next
                    If y + renglon * alturas > alto - margen Then NuevaPagina()
                    Dim x As Double = margen
                    For i As Integer = 0 To n - 1
                        Dim imagen As Byte() = TryCast(f(i), Byte())
                        If imagen IsNot Nothing AndAlso DibujaImagen(gfx, imagen, x, y, ancho, alto, margen) Then
                            x += anchos(i)
                            Continue For
                        End If
                        Dim yy As Double = y
                        For Each linea As String In partes(i)
                            gfx.DrawString(linea, If(k = 0, negrita, fuente), XBrushes.Black, x, yy + renglon - 3)
                            yy += renglon
                        Next
                        x += anchos(i)
                    Next
                    y += renglon * alturas
                Next
            Next
            gfx.Dispose()

            Using ms As New MemoryStream
                doc.Save(ms, False)
                Return ms.ToArray
            End Using
        End Function

        Private Shared Function CeldaPdf(ByVal c As Object) As String
            If TypeOf c Is Byte() Then Return "[imagen]"
            Return CStr(c)
        End Function

        ''' <summary>Dibuja la imagen en su propio renglón de la página (150 puntos de ancho como máximo).</summary>
        Private Shared Function DibujaImagen(ByVal gfx As XGraphics, ByVal bytes As Byte(), ByVal x As Double, ByRef y As Double, ByVal ancho As Double, ByVal alto As Double, ByVal margen As Double) As Boolean
            Try
                Dim png As New MemoryStream
                Using bmp As New System.Drawing.Bitmap(New MemoryStream(bytes))
                    bmp.Save(png, System.Drawing.Imaging.ImageFormat.Png)
                End Using
                png.Position = 0
                Dim img As XImage = XImage.FromStream(png)
                Dim w As Double = Math.Min(150, ancho - x - margen)
                Dim h As Double = w * img.PixelHeight / img.PixelWidth
                gfx.DrawImage(img, x, y, w, h)
                y += h
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Parte un texto en renglones que caben en el ancho dado.</summary>
        Private Shared Function Parte(ByVal t As String, ByVal gfx As XGraphics, ByVal f As XFont, ByVal ancho As Double) As List(Of String)
            Dim lineas As New List(Of String)
            For Each parrafo As String In t.Replace(vbCrLf, vbLf).Split(New Char() {ChrW(10)})
                Dim actual As String = ""
                For Each palabra As String In parrafo.Split(" "c)
                    Dim prueba As String = If(actual.Length = 0, palabra, actual & " " & palabra)
                    If actual.Length > 0 AndAlso gfx.MeasureString(prueba, f).Width > ancho Then
                        lineas.Add(actual)
                        actual = palabra
                    Else
                        actual = prueba
                    End If
                Next
                lineas.Add(actual)
            Next
            Return lineas
        End Function
#End Region

        ''' <summary>Imprime el PDF del reporte con lp en la cola dada (la predeterminada si viene vacía).</summary>
        Friend Shared Sub Imprime(ByVal rep As ReportDocument, ByVal cola As String, ByVal copias As Integer)
            Dim archivo As String = Path.Combine(Path.GetTempPath(), "crystal-" & Guid.NewGuid.ToString("N") & ".pdf")
            File.WriteAllBytes(archivo, Pdf(rep))
            Try
                Dim args As New StringBuilder
                If Not String.IsNullOrEmpty(cola) Then args.Append("-d " & Comillas(cola) & " ")
                args.Append("-n " & copias & " -t " & Comillas(rep.Name) & " " & Comillas(archivo))
                Dim psi As New ProcessStartInfo("lp", args.ToString)
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.RedirectStandardError = True
                Using p As Process = Process.Start(psi)
                    Dim salida As String = p.StandardOutput.ReadToEnd
                    Dim errores As String = p.StandardError.ReadToEnd
                    p.WaitForExit()
                    If p.ExitCode <> 0 Then
                        Throw New Exception("No se pudo imprimir en " & cola & ": " & (errores & " " & salida).Trim)
                    End If
                End Using
            Finally
                Try
                    File.Delete(archivo)
                Catch
                End Try
            End Try
        End Sub

        Private Shared Function Comillas(ByVal s As String) As String
            Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

    End Class

End Namespace
