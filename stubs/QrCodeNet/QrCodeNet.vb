' Stand-in for Gma.QrCodeNet (the QrCode.Net package; not the real library): QrEncoder, QrCode, BitMatrix and the
' GraphicsRenderer members the code calls. The modules come from QRCoder, so the codes are real QR codes.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports QRCoder

Namespace Gma.QrCodeNet.Encoding

    Public Enum ErrorCorrectionLevel
        M
    End Enum

    ''' <summary>Módulos del código, sin zona de silencio; True es un módulo oscuro.</summary>
    Public Class BitMatrix
        Private ReadOnly _modulos As Boolean(,)

        Public Sub New(ByVal modulos As Boolean(,))
            _modulos = modulos
        End Sub

        Default Public ReadOnly Property Item(ByVal i As Integer, ByVal j As Integer) As Boolean
            Get
                Return _modulos(i, j)
            End Get
        End Property

        Public ReadOnly Property Width As Integer
            Get
                Return _modulos.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return _modulos.GetLength(1)
            End Get
        End Property
    End Class

    Public Class QrCode
        Public Sub New(ByVal matrix As BitMatrix)
            Me.Matrix = matrix
        End Sub

        Public ReadOnly Property Matrix As BitMatrix
    End Class

    Public Class QrEncoder
        ''' <summary>M es el único nivel que se pide.</summary>
        Public Sub New(ByVal nivel As ErrorCorrectionLevel)
        End Sub

        Public Function Encode(ByVal contenido As String) As QrCode
            Using generador As New QRCodeGenerator
                Using datos As QRCodeData = generador.CreateQrCode(contenido, QRCodeGenerator.ECCLevel.M)
                    ' QRCoder deja 4 módulos de silencio alrededor; la matriz de QrCode.Net no los lleva.
                    Const silencio As Integer = 4
                    Dim lado As Integer = datos.ModuleMatrix.Count - 2 * silencio
                    Dim modulos(lado - 1, lado - 1) As Boolean
                    For y As Integer = 0 To lado - 1
                        For x As Integer = 0 To lado - 1
                            modulos(x, y) = datos.ModuleMatrix(y + silencio)(x + silencio)
                        Next
                    Next
                    Return New QrCode(New BitMatrix(modulos))
                End Using
            End Using
        End Function
    End Class

End Namespace

Namespace Gma.QrCodeNet.Encoding.Windows.Render

    Public Enum QuietZoneModules
        Two = 2
    End Enum

    Public Class FixedModuleSize
        Public Sub New(ByVal moduleSize As Integer, ByVal quietZoneModules As QuietZoneModules)
            Me.ModuleSize = moduleSize
            Me.QuietZoneModules = quietZoneModules
        End Sub

        Public ReadOnly Property ModuleSize As Integer
        Public ReadOnly Property QuietZoneModules As QuietZoneModules
    End Class

    Public Class GraphicsRenderer
        Private ReadOnly _tamano As FixedModuleSize
        Private ReadOnly _oscuro As Brush
        Private ReadOnly _claro As Brush

        Public Sub New(ByVal tamano As FixedModuleSize, ByVal darkBrush As Brush, ByVal lightBrush As Brush)
            _tamano = tamano
            _oscuro = darkBrush
            _claro = lightBrush
        End Sub

        ''' <summary>Dibuja la matriz, un cuadro de ModuleSize píxeles por módulo, y la guarda en el formato dado.</summary>
        Public Sub WriteToStream(ByVal matrix As BitMatrix, ByVal formato As ImageFormat, ByVal stream As Stream)
            Dim modulo As Integer = _tamano.ModuleSize
            Dim margen As Integer = CInt(_tamano.QuietZoneModules) * modulo
            Dim lado As Integer = matrix.Width * modulo + 2 * margen
            Using bmp As New Bitmap(lado, lado)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.FillRectangle(_claro, 0, 0, lado, lado)
                    For y As Integer = 0 To matrix.Height - 1
                        For x As Integer = 0 To matrix.Width - 1
                            If matrix(x, y) Then g.FillRectangle(_oscuro, margen + x * modulo, margen + y * modulo, modulo, modulo)
                        Next
                    Next
                End Using
                bmp.Save(stream, formato)
            End Using
        End Sub
    End Class

End Namespace
