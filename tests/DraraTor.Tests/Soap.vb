Imports System.Data.SqlClient
Imports System.Net
Imports System.Text

''' <summary>Calls the running web service as a terminal does (SOAP 1.1), and reads or writes its database.</summary>
Public Module Soap
    Public Const Url As String = "http://127.0.0.1:8080/CyravanLocalWS.asmx"
    Public Const Ns As String = "webservices.cyravan.com.mx"
    Public ReadOnly W As XNamespace = Ns
    ''' <summary>The repository's folder (the tests run from tests/DraraTor.Tests/bin/Debug/net48).</summary>
    Public ReadOnly Raiz As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
    Public Const Conexion As String = "Data Source=127.0.0.1,1433;Initial Catalog=Cyravan;User ID=drarator;Password=drarator"
    ''' <summary>The pass-phrase BLL/Empleados.vb holds; an installation encrypts its employees' passwords with it.</summary>
    Public Const FraseEmpleados As String = "<EMPLOYEE_PASSPHRASE>"

    ''' <summary>Posts the envelope for Metodo with the given parameters (name, value) and returns the XxxResult element.</summary>
    Public Function Llama(Metodo As String, ParamArray Parametros() As Object) As XElement
        Dim Cuerpo As New XElement(W + Metodo)
        For i = 0 To Parametros.Length - 1 Step 2
            Dim Valor = Parametros(i + 1)
            If TypeOf Valor Is XElement Then
                Cuerpo.Add(New XElement(W + CStr(Parametros(i)), CType(Valor, XElement).Elements()))
            Else
                Cuerpo.Add(New XElement(W + CStr(Parametros(i)), If(TypeOf Valor Is Double OrElse TypeOf Valor Is Decimal, CDec(Valor).ToString(Globalization.CultureInfo.InvariantCulture), Valor)))
            End If
        Next
        Dim Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Dim Sobre As New XDocument(New XElement(Soap + "Envelope", New XElement(Soap + "Body", Cuerpo)))
        Using Cliente As New WebClient()
            Cliente.Encoding = Encoding.UTF8
            Cliente.Headers("Content-Type") = "text/xml; charset=utf-8"
            Cliente.Headers("SOAPAction") = """" & Ns & "/" & Metodo & """"
            Dim Respuesta As String
            Try
                Respuesta = Cliente.UploadString(Url, Sobre.ToString())
            Catch ex As WebException When ex.Response IsNot Nothing
                Respuesta = New IO.StreamReader(ex.Response.GetResponseStream()).ReadToEnd()
                Throw New Exception(Metodo & " failed: " & Respuesta, ex)
            End Try
            Return XDocument.Parse(Respuesta).Descendants(W + (Metodo & "Result")).FirstOrDefault()
        End Using
    End Function

    ''' <summary>Runs SQL with @p0, @p1… parameters on the service's database; returns the first column of the first row.</summary>
    Public Function Sql(Texto As String, ParamArray Valores() As Object) As Object
        Using Cnn As New SqlConnection(Conexion), Cmd As New SqlCommand(Texto, Cnn)
            For i = 0 To Valores.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, If(Valores(i), DBNull.Value))
            Next
            Cnn.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Rows of a query, for asserting what the database holds.</summary>
    Public Function Filas(Texto As String, ParamArray Valores() As Object) As DataTable
        Using Cnn As New SqlConnection(Conexion), Cmd As New SqlCommand(Texto, Cnn)
            For i = 0 To Valores.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, If(Valores(i), DBNull.Value))
            Next
            Dim Tabla As New DataTable()
            Using Adaptador As New SqlDataAdapter(Cmd)
                Adaptador.Fill(Tabla)
            End Using
            Return Tabla
        End Using
    End Function
End Module
