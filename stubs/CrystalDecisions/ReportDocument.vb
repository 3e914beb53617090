' Stand-in for the Crystal Reports ReportDocument/ReportClass (not the real library): the report file is an XML
' description that SaveAs writes and Load reads back; ExportToDisk and PrintToPrinter render it (Salida.vb).
Imports System.IO
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IConNombre, IDisposable

        Private _nombre As String = ""
        Private _archivo As String = ""
        Private _datos As DataSet
        Private _reportDefinition As New ReportDefinition
        Private _dataDefinition As New DataDefinition
        Private _database As New Database
        Private _subreports As New Subreports
        Private ReadOnly _printOptions As New PrintOptions

        Public Sub New()
        End Sub

        Public Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
            Protected Set(ByVal value As String)
                _nombre = value
            End Set
        End Property

        Public Property FileName As String
            Get
                Return _archivo
            End Get
            Protected Set(ByVal value As String)
                _archivo = value
            End Set
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return _reportDefinition
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return _dataDefinition
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return _database
            End Get
        End Property

        Public ReadOnly Property Subreports As Subreports
            Get
                Return _subreports
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return _printOptions
            End Get
        End Property

        ''' <summary>Los parámetros del reporte, por posición.</summary>
        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                ' Builds a new collection on every read that holds only the parameter names; in
                ' the real class each field also carries its current values, which here live only
                ' in DataDefinition.ParameterFields.
                Dim lista As New ParameterFields
                For Each p As ParameterFieldDefinition In _dataDefinition.ParameterFields
                    lista.Add(New ParameterField With {.Name = p.Name})
                Next
                Return lista
            End Get
        End Property

        ''' <summary>El DataSet que se mostrará; sus tablas se buscan por el nombre de las tablas del reporte.</summary>
        Public Sub SetDataSource(ByVal datos As DataSet)
            _datos = datos
        End Sub

        Friend ReadOnly Property Datos As DataSet
            Get
                Return _datos
            End Get
        End Property

        ''' <summary>Un valor, o un arreglo de valores discretos.</summary>
        Public Sub SetParameterValue(ByVal nombre As String, ByVal valor As Object)
            Dim p As ParameterFieldDefinition = _dataDefinition.ParameterFields(nombre)
            If p Is Nothing Then Throw New ArgumentException("El reporte " & _nombre & " no tiene el parámetro " & nombre)
            Dim valores As New ParameterValues
            Dim arreglo As Array = TryCast(valor, Array)
            If arreglo IsNot Nothing AndAlso Not TypeOf valor Is Byte() Then
                For Each v As Object In arreglo
                    valores.Add(New ParameterDiscreteValue With {.Value = v})
                Next
            Else
                valores.Add(New ParameterDiscreteValue With {.Value = valor})
            End If
            p.ApplyCurrentValues(valores)
        End Sub

        ''' <summary>Descarta los valores de los parámetros; los datos se conservan.</summary>
        Public Sub Refresh()
            For Each p As ParameterFieldDefinition In _dataDefinition.ParameterFields
                p.ApplyCurrentValues(New ParameterValues)
            Next
        End Sub

        Public Sub Load(ByVal archivo As String)
            ' Por un FileStream: XDocument.Load(ruta) tomaría "C:/..." por un URI.
            Using fs As New FileStream(RutaLocal(archivo), FileMode.Open, FileAccess.Read)
                ' Reads only the XML description that SaveAs writes, not a real .rpt file as the
                ' real Load does.
                LeeDefinicion(XDocument.Load(fs).Root)
            End Using
            _archivo = archivo
        End Sub

        ''' <summary>
        ''' Writes the XML description and ignores guardarDatos; the real SaveAs writes a binary
        ''' .rpt and, when the flag is true, keeps the data in it.
        ''' </summary>
        Public Sub SaveAs(ByVal archivo As String, ByVal guardarDatos As Boolean)
            Dim doc As New XDocument(EscribeDefinicion())
            Dim ruta As String = RutaLocal(archivo)
            If Path.GetDirectoryName(ruta) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(ruta))
            Using fs As New FileStream(ruta, FileMode.Create, FileAccess.Write)
                doc.Save(fs)
            End Using
        End Sub

        Public Sub ExportToDisk(ByVal formato As ExportFormatType, ByVal archivo As String)
            ' Every format other than HTML40 gives a PDF, whereas the real engine writes the
            ' requested format, such as Excel or Word.
            If formato = ExportFormatType.HTML40 Then
                File.WriteAllText(archivo, Salida.Html(Me), New System.Text.UTF8Encoding(False))
            Else
                File.WriteAllBytes(archivo, Salida.Pdf(Me))
            End If
        End Sub

        ''' <summary>Manda el reporte en PDF a la cola de CUPS de PrintOptions.PrinterName (lp -d).</summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            ' collated, startPageN and endPageN are ignored and the whole report is printed; the
            ' real method honours the collation flag and prints only the given page range.
            Salida.Imprime(Me, _printOptions.PrinterName, Math.Max(1, nCopies))
        End Sub

        Public Sub Close()
            _datos = Nothing
            For Each s As ReportDocument In _subreports
                s.Close()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' Las rutas de Windows (C:\ReportesCyravan\X.rpt) se toman, fuera de Windows, con "/" en lugar de "\", relativas
        ''' a la carpeta actual ("C:" es una carpeta), igual que con MONO_IOMAP=all.
        ''' </summary>
        Friend Shared Function RutaLocal(ByVal ruta As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return ruta.Replace("\", "/")
            Return ruta
        End Function

#Region "Definición"
        ' Lo que usan las clases generadas de cada reporte para declarar su diseño.

        Protected Sub AgregaTabla(ByVal nombre As String, ByVal servidor As String, Optional ByVal campos As String = Nothing, Optional ByVal filtro As String = "")
            Dim lista As String() = Nothing
            If campos IsNot Nothing Then lista = campos.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
            _database.Tables.Add(New Table(nombre, servidor, lista, filtro))
        End Sub

        Protected Sub AgregaParametro(ByVal nombre As String)
            _dataDefinition.ParameterFields.Add(New ParameterFieldDefinition(nombre))
        End Sub

        Protected Sub AgregaFormula(ByVal nombre As String, ByVal texto As String)
            _dataDefinition.FormulaFields.Add(New FormulaFieldDefinition(nombre, texto))
        End Sub

        Protected Sub AgregaSeccion(ByVal nombre As String)
            _reportDefinition.Sections.Add(New Section(nombre))
        End Sub

        Protected Sub AgregaTexto(ByVal nombre As String, ByVal texto As String)
            _reportDefinition.ReportObjects.Add(New TextObject(nombre, texto))
        End Sub

        ''' <summary>Un subreporte con una tabla; los subreportes reciben su propio DataSet.</summary>
        Protected Sub AgregaSubreporte(ByVal nombre As String, ByVal tabla As String, ByVal servidor As String)
            Dim s As New ReportDocument
            s._nombre = nombre
            s.AgregaTabla(tabla, servidor)
            _subreports.Add(s)
        End Sub

        Private Function EscribeDefinicion() As XElement
            Dim e As New XElement("Reporte", New XAttribute("Nombre", _nombre))
            For Each t As Table In _database.Tables
                Dim x As New XElement("Tabla", New XAttribute("Nombre", t.Name), New XAttribute("Servidor", t.LogOnInfo.ConnectionInfo.ServerName),
                                      New XAttribute("Filtro", If(t.Filtro, "")))
                If t.LogOnInfo.ConnectionInfo.IntegratedSecurity Then x.Add(New XAttribute("SeguridadIntegrada", "true"))
                If t.Campos IsNot Nothing Then x.Add(New XAttribute("Campos", String.Join("|", t.Campos)))
                e.Add(x)
            Next
            For Each p As ParameterFieldDefinition In _dataDefinition.ParameterFields
                e.Add(New XElement("Parametro", New XAttribute("Nombre", p.Name)))
            Next
            For Each f As FormulaFieldDefinition In _dataDefinition.FormulaFields
                e.Add(New XElement("Formula", New XAttribute("Nombre", f.Name), New XAttribute("Texto", If(f.Text, ""))))
            Next
            For Each s As Section In _reportDefinition.Sections
                e.Add(New XElement("Seccion", New XAttribute("Nombre", s.Name), New XAttribute("Suprimida", s.SectionFormat.EnableSuppress)))
            Next
            For Each o As ReportObject In _reportDefinition.ReportObjects
                Dim t As TextObject = TryCast(o, TextObject)
                If t IsNot Nothing Then e.Add(New XElement("Texto", New XAttribute("Nombre", t.Name), New XAttribute("Texto", If(t.Text, ""))))
            Next
            For Each s As ReportDocument In _subreports
                e.Add(s.EscribeDefinicion())
            Next
            Return e
        End Function

        Private Sub LeeDefinicion(ByVal e As XElement)
            If e.Name.LocalName <> "Reporte" Then Throw New InvalidDataException("No es un archivo de reporte")
            _nombre = CStr(e.Attribute("Nombre"))
            _reportDefinition = New ReportDefinition
            _dataDefinition = New DataDefinition
            _database = New Database
            _subreports = New Subreports
            For Each x As XElement In e.Elements
                Select Case x.Name.LocalName
                    Case "Tabla"
                        Dim campos As String = If(x.Attribute("Campos") Is Nothing, Nothing, CStr(x.Attribute("Campos")))
                        AgregaTabla(CStr(x.Attribute("Nombre")), CStr(x.Attribute("Servidor")), campos, CStr(x.Attribute("Filtro")))
                        If x.Attribute("SeguridadIntegrada") IsNot Nothing Then
                            _database.Tables(_database.Tables.Count - 1).LogOnInfo.ConnectionInfo.IntegratedSecurity = True
                        End If
                    Case "Parametro"
                        AgregaParametro(CStr(x.Attribute("Nombre")))
                    Case "Formula"
                        AgregaFormula(CStr(x.Attribute("Nombre")), CStr(x.Attribute("Texto")))
                    Case "Seccion"
                        AgregaSeccion(CStr(x.Attribute("Nombre")))
                        _reportDefinition.Sections(_reportDefinition.Sections.Count - 1).SectionFormat.EnableSuppress = CBool(x.Attribute("Suprimida"))
                    Case "Texto"
                        AgregaTexto(CStr(x.Attribute("Nombre")), CStr(x.Attribute("Texto")))
                    Case "Reporte"
                        Dim s As New ReportDocument
                        s.LeeDefinicion(x)
                        _subreports.Add(s)
                End Select
            Next
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Base de las clases que Visual Studio genera de cada .rpt. La clase derivada declara su diseño en
    ''' su constructor; FileName es el del recurso incrustado.
    ''' </summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Sub New()
            Name = Me.GetType.Name
            FileName = "rassdk://" & Me.GetType.Name & ".rpt"
        End Sub
    End Class

End Namespace
