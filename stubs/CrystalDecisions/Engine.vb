' Stand-in for CrystalDecisions.CrystalReports.Engine (not the real library): the definition objects and collections the code reads and sets.
Imports System.Collections.ObjectModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>
    ''' Lo que tiene nombre dentro de un reporte (parámetros, fórmulas, secciones, objetos, tablas).
    ''' </summary>
    Public Interface IConNombre
        ReadOnly Property Name As String
    End Interface

    ''' <summary>
    ''' Colección con índice por posición y por nombre; un nombre que no existe da Nothing.
    ''' </summary>
    Public Class ColeccionPorNombre(Of T As IConNombre)
        Inherits Collection(Of T)

        Default Public Overloads ReadOnly Property Item(ByVal nombre As String) As T
            Get
                For Each x As T In Me
                    If String.Equals(x.Name, nombre, StringComparison.OrdinalIgnoreCase) Then Return x
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class ParameterFieldDefinition
        Implements IConNombre

        Private ReadOnly _nombre As String
        Private _valores As New ParameterValues

        Public Sub New(ByVal nombre As String)
            _nombre = nombre
        End Sub

        Public ReadOnly Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
        End Property

        Public ReadOnly Property ParameterFieldName As String
            Get
                Return _nombre
            End Get
        End Property

        Public ReadOnly Property CurrentValues As ParameterValues
            Get
                Return _valores
            End Get
        End Property

        ''' <summary>
        ''' Toma una copia de los valores dados; una colección vacía borra los anteriores.
        ''' </summary>
        Public Sub ApplyCurrentValues(ByVal valores As ParameterValues)
            _valores = New ParameterValues
            If valores IsNot Nothing Then _valores.AddRange(valores)
        End Sub
    End Class

    Public Class ParameterFieldDefinitions
        Inherits ColeccionPorNombre(Of ParameterFieldDefinition)
    End Class

    Public Class FormulaFieldDefinition
        Implements IConNombre

        Private ReadOnly _nombre As String

        Public Sub New(ByVal nombre As String, ByVal texto As String)
            _nombre = nombre
            Text = texto
        End Sub

        Public ReadOnly Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
        End Property

        Public Property Text As String
    End Class

    Public Class FormulaFieldDefinitions
        Inherits ColeccionPorNombre(Of FormulaFieldDefinition)
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class SectionFormat
        Public Property EnableSuppress As Boolean
    End Class

    Public Class Section
        Implements IConNombre

        Private ReadOnly _nombre As String

        Public Sub New(ByVal nombre As String)
            _nombre = nombre
        End Sub

        Public ReadOnly Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
        End Property

        Public ReadOnly Property SectionFormat As New SectionFormat
    End Class

    Public Class Sections
        Inherits ColeccionPorNombre(Of Section)
    End Class

    Public Class ReportObject
        Implements IConNombre

        Private ReadOnly _nombre As String

        Public Sub New(ByVal nombre As String)
            _nombre = nombre
        End Sub

        Public ReadOnly Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
        End Property
    End Class

    Public Class TextObject
        Inherits ReportObject

        Public Sub New(ByVal nombre As String, ByVal texto As String)
            MyBase.New(nombre)
            Text = texto
        End Sub

        Public Property Text As String
    End Class

    Public Class ReportObjects
        Inherits ColeccionPorNombre(Of ReportObject)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    ''' <summary>
    ''' Una tabla del reporte. Campos dice qué columnas se muestran ("tabla.Columna" toma la columna de
    ''' otra tabla del DataSet por la primera columna que comparten); Nothing muestra todas. Filtro es una expresión de DataView en la que
    ''' {?Parametro} se cambia por el primer valor del parámetro y {tabla.Columna} por el de ese campo.
    ''' </summary>
    Public Class Table
        Implements IConNombre

        Private ReadOnly _nombre As String
        Private _logon As New TableLogOnInfo

        Public Sub New(ByVal nombre As String, ByVal servidor As String, ByVal campos As String(), ByVal filtro As String)
            _nombre = nombre
            _logon.TableName = nombre
            _logon.ConnectionInfo.ServerName = servidor
            Me.Campos = campos
            Me.Filtro = filtro
        End Sub

        Public ReadOnly Property Name As String Implements IConNombre.Name
            Get
                Return _nombre
            End Get
        End Property

        Public ReadOnly Property LogOnInfo As TableLogOnInfo
            Get
                Return _logon
            End Get
        End Property

        Public Sub ApplyLogOnInfo(ByVal info As TableLogOnInfo)
            _logon = New TableLogOnInfo
            _logon.TableName = _nombre
            _logon.ConnectionInfo.ServerName = info.ConnectionInfo.ServerName
            _logon.ConnectionInfo.IntegratedSecurity = info.ConnectionInfo.IntegratedSecurity
        End Sub

        Friend Property Campos As String()
        Friend Property Filtro As String
    End Class

    Public Class Tables
        Inherits ColeccionPorNombre(Of Table)
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property DissociatePageSizeAndPrinterPaperSize As Boolean

        ''' <summary>
        ''' El HTML y el PDF de este renderizador no dependen del papel, así que no se toma nada (leer
        ''' PageSettings.PaperSize en Mono sin impresoras lanza InvalidPrinterException).
        ''' </summary>
        Public Sub CopyFrom(ByVal impresora As System.Drawing.Printing.PrinterSettings, ByVal pagina As System.Drawing.Printing.PageSettings)
        End Sub
    End Class

    Public Class Subreports
        Inherits ColeccionPorNombre(Of ReportDocument)
    End Class

End Namespace
