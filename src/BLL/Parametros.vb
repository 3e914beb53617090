' Reads configuration values from the Parametros table into a list of Parametros objects, each
' wrapping one sParametro. It then appends two entries about the web-service version: id 0 with
' the locally configured version, and id -1, which is set to "S" when the version published at a
' configurable URL is newer. ListaDeParametros rebuilds that list on every access. The default
' indexer only searches the list built last, so ListaDeParametros must be read first on the same
' instance. LeeUnParametro reads one row directly and needs no prior load.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration
Imports System.Net
Imports System.Xml
Imports System.IO

Namespace BLL
Public Class Parametros
    Public Parametro As sParametro 'Estructura del Parámetro
    Public Structure sParametro
        Dim IdParametro As Integer
        Dim NombreParametro As String
        Dim Valor As String
    End Structure

    Private _ListaDeParametros As List(Of Parametros)
    Public Sub New()
        With Me.Parametro
            .IdParametro = 0
            .NombreParametro = ""
            .Valor = ""
        End With
    End Sub

    Public Sub New(ByVal IdParametro As Integer, ByVal NombreParametro As String, ByVal Valor As String)
        With Me.Parametro
            .IdParametro = IdParametro
            .NombreParametro = NombreParametro
            .Valor = Valor
        End With
    End Sub

    Default Public ReadOnly Property DameParametroPorNumero(ByVal elNumero As Integer) As String
        Get
            Dim Valorregresa As String

            ' Find returns Nothing when no entry has the id, and that becomes "". Ids 0 and -1
            ' exist only after a load has appended them, and before any read of ListaDeParametros
            ' the list itself is Nothing.
            Dim elParametro As Parametros = _ListaDeParametros.Find(Function(x) x.Parametro.IdParametro = elNumero)
            If elParametro Is Nothing Then
                Valorregresa = ""
            Else
                Valorregresa = elParametro.Parametro.Valor

            End If

            Return Valorregresa

        End Get

    End Property
    Public ReadOnly Property ListaDeParametros()
        Get
            LeeTodosLosParametros()

            Return _ListaDeParametros
        End Get

    End Property

    ''' <summary>
    ''' If no row matches, this returns IdParametro 0 with Nothing strings; if several rows match,
    ''' the last one read wins. A NULL Valor becomes "".
    ''' </summary>
    Public Function LeeUnParametro(ByVal CualParametro As Integer) As sParametro
        Dim Parametro As sParametro
        Parametro = New sParametro


        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing

        cmd.Connection = conn
        cmd.CommandText = "SELECT * FROM Parametros WHERE IdParametro = " & CualParametro
        Try
            conn.Open()
            r = cmd.ExecuteReader


            If r.HasRows Then
                While r.Read
                    Parametro.IdParametro = CType(r("IdParametro"), Integer)
                    Parametro.NombreParametro = CType(r("NombreParametro"), String)
                    Parametro.Valor = If(IsDBNull(r("Valor")), "", CType(r("Valor"), String))

                End While
            End If

        Catch ex As Exception
            LogErrores.EscribeError("Error LeeUnParametro" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()

        End Try
        Return Parametro
    End Function


    Private Sub LeeTodosLosParametros()

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing

        cmd.Connection = conn
        cmd.CommandText = "SELECT * FROM Parametros"


        ' Created before the Try, so a failed query still leaves a list to which the two version
        ' entries are appended below.
        _ListaDeParametros = New List(Of Parametros)
        Dim idultimoparametro As Integer = 0
        Try
            conn.Open()
            r = cmd.ExecuteReader


            If r.HasRows Then
                While r.Read
                    Dim Valor As String = ""

                    If Not IsDBNull(r("Valor")) Then
                        Valor = CType(r("Valor"), String)
                    End If

                    _ListaDeParametros.Add(New Parametros(CType(r("IdParametro"), Integer), CType(r("NombreParametro"), String), Valor))


                    If r("IdParametro") > idultimoparametro Then
                        idultimoparametro = CType(r("IdParametro"), Integer)
                    End If


                End While

            End If
            r.Close()

        Catch ex As Exception
            LogErrores.EscribeError("Error LeeTodosLosParametros" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try


        ' Both entries are added whether or not the table read succeeded. Id -1 starts as "" and
        ' becomes "S" only when the web version is newer.
        _ListaDeParametros.Add(New Parametros(0, "Versión del WS", My.Settings("Version")))
        _ListaDeParametros.Add(New Parametros(-1, "Hay Nueva Versión del WS", ""))


        Dim urlPath As String = If(ConfigurationManager.AppSettings("VersionURL"), "http://versiones.example/Version.xml")

        Try

            Dim request As HttpWebRequest = WebRequest.Create(urlPath)
            Dim response As HttpWebResponse = request.GetResponse()
            Dim receiveStream As Stream = response.GetResponseStream()

            ' New Byte(1000000) allocates 1,000,001 bytes. The loop stops when the stream ends or
            ' the buffer is full, so longer content is cut off.
            Dim ReadBuffer As Byte() = New Byte(1000000) {}
            Dim BytesToRead As Integer = ReadBuffer.Length
            Dim BytesRead As Integer = 0
            Dim ReadBytes As Integer

            While BytesToRead > 0
                ReadBytes = receiveStream.Read(ReadBuffer, BytesRead, BytesToRead)
                If ReadBytes = 0 Then Exit While
                BytesRead = BytesRead + ReadBytes
                BytesToRead = BytesToRead - ReadBytes
            End While
            response.Close()

            Dim myContent As String
            ' The whole buffer is decoded, including the unused zero bytes after the content, and
            ' the first three characters are dropped before XML parsing.
            myContent = System.Text.Encoding.ASCII.GetString(ReadBuffer)
            myContent = myContent.Substring(3)

            Dim strReader As StringReader = New StringReader(myContent)
            Dim elVersion As String = ""

            Dim xmlreader As XmlReader
            xmlreader = XmlReader.Create(strReader)

            ' Moves to the first Version element anywhere in the document; ReadElementString then
            ' returns its text.
            xmlreader.ReadToFollowing("Version")

            elVersion = xmlreader.ReadElementString()

            'Comparamos las versiones
            Dim VersionLocal As Integer = 0
            Dim VersionWeb As Integer = 0
            Dim Temp As String = ""


            ' Each dotted part is padded to two digits and the parts are joined, so "1.2.15" gives
            ' "010215", which is 10215. Parts above 99 keep only their last two digits. Versions
            ' with different numbers of parts don't compare by value: "1.2" gives 102, but "1.2.0"
            ' gives 10200.
            For Each NumeroVersion In Split(My.MySettings.Default.Version.ToString, ".")


                Temp &= Right("00" & NumeroVersion, 2)
            Next


            ' A non-numeric local version leaves VersionLocal at 0, so any numeric web version counts
            ' as newer.
            If IsNumeric(Temp) Then VersionLocal = CInt(Temp)

            Dim VersionesWeb As String() = elVersion.Split("."c)
            Temp = ""
            For Each numeroversion In VersionesWeb

                Temp = Temp & Right("00" & numeroversion, 2)
            Next
            ' CInt throws on a non-numeric web version; the Catch below logs it and the flag stays
            ' "".
            VersionWeb = CInt(Temp)

            ' For example, local 10215 against web 10300 sets the flag to "S", while equal values
            ' leave it "".
            If VersionLocal < VersionWeb Then
                _ListaDeParametros.Find(Function(x) x.Parametro.IdParametro = -1).Parametro.Valor = "S"

            End If
        Catch e As Exception
            ' Network, XML or format errors are only logged, and the list is still returned with
            ' the flag "". An error answer from the server is closed here.
            If TypeOf e Is WebException AndAlso CType(e, WebException).Response IsNot Nothing Then CType(e, WebException).Response.Close()
            LogErrores.EscribeError("Error LeeTodosLosParametros Final" & vbCrLf & e.Message, "O")
            Console.WriteLine(e.Message)
        End Try

    End Sub
End Class
End Namespace
