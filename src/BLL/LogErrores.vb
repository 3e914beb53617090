' Records program errors in a local SQL Server table, Errores. When that insert fails, it falls
' back to tab-separated .log files in an Errores folder beside the executable. MueveErrores later
' loads those files into the table and deletes them. SubeErrores runs MueveErrores, bulk-copies
' the whole local table to a remote server and truncates it after a successful copy. BorraErrores
' and LeeErrores delete or read this program's table rows together with every log file. The module
' shares the connection strings, the version, and _IdCliente and _IdUnidad; only SubeErrores fills
' the two ids, and ConneccionRemota must be set before it is called.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading.Thread
Imports System.Configuration.ConfigurationManager


Namespace BLL
Public Module LogErrores
    ''' <summary>
    ''' Fixed when the module starts: the executable's directory plus \Errores, so C:\App gives
    ''' C:\App\Errores.
    ''' </summary>
    Private DirErroresCyravan As String = My.Application.Info.DirectoryPath & "\Errores"

    ''' <summary>
    ''' Read once from configuration when the module is first used; ConneccionLocal can replace it
    ''' for every later call.
    ''' </summary>
    Private _EstaConn As String = ConnectionStrings("CyravanConnectionString").ConnectionString
    Private _ConnRemoto As String = ""

    Public Property ConneccionLocal() As String
        Get
            Return _EstaConn
        End Get
        Set(ByVal value As String)
            _EstaConn = value
        End Set
    End Property

    Public Property ConneccionRemota() As String
        Get
            Return _ConnRemoto
        End Get
        Set(ByVal value As String)
            _ConnRemoto = value
        End Set
    End Property

    Private _Version As String = My.Settings.Version
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' Both stay 0 until SubeErrores reads Numeros, and EscribeError stamps each row and file line
    ''' with their values at that moment.
    ''' </summary>
    Private _IdCliente As Integer = 0
    Private _IdUnidad As Integer = 0

    ''' <summary>
    ''' The row with IdNumero 3 supplies the client id, and any other row returned, which the IN
    ''' filter limits to 4, supplies the unit id. Errors are swallowed and leave the ByRef arguments
    ''' as they were.
    ''' </summary>
    Friend Sub LeeClienteyUnidad(ByRef IdCliente As Integer, ByRef IdUnidad As Integer)

        Dim Conn As New SqlConnection(_EstaConn)
        Dim Cmd As New SqlCommand
        Dim Dr As SqlDataReader = Nothing

        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn
        Cmd.CommandText = "SELECT * FROM Numeros WHERE IdNumero IN (3,4)"

        Try
            Conn.Open()
            Dr = Cmd.ExecuteReader
            If Dr.HasRows Then
                While Dr.Read
                    If Dr("IdNumero") = 3 Then
                        IdCliente = CType(Dr("Valor"), Integer)
                    Else
                        IdUnidad = CType(Dr("Valor"), Integer)
                    End If
                End While
            End If
            Dr.Close()

        Catch ex As Exception

        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Tries the SQL insert first and returns at once when it succeeds; only when opening or
    ''' executing fails does it append a line to a log file. Errors in both the insert and the file
    ''' write are caught here.
    ''' </summary>
    Public Sub EscribeError(ByVal Texto As String, Optional ByVal Tipo As String = "O")

        ' Created up front so the file fallback below has a folder; if creation fails, the later
        ' file write's own error is caught as well.
        If Not Directory.Exists(DirErroresCyravan) Then
            Try
                Directory.CreateDirectory(DirErroresCyravan)
            Catch ex As Exception

            End Try
        End If

        Dim Conn As New SqlConnection(_EstaConn)
        Dim Cmd As New SqlCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn
        Cmd.CommandText = "INSERT Errores(Programa, Version, Computadora, IdCliente, IdUnidad, FechaHora, Tipo, Texto) VALUES(@Programa, @Version, @Computadora, @IdCliente, @IdUnidad, @FechaHora, @Tipo, @Texto)"
        Cmd.Parameters.AddWithValue("@Programa", If(My.Application.Info.ProductName, ""))
        Cmd.Parameters.AddWithValue("@Version", If(_Version, ""))
        Cmd.Parameters.AddWithValue("@Computadora", If(My.Computer.Name, ""))
        Cmd.Parameters.AddWithValue("@IdCliente", _IdCliente)
        Cmd.Parameters.AddWithValue("@IdUnidad", _IdUnidad)
        ' Uses the same hundredths-of-a-second format that the file fallback writes, so
        ' MueveErrores can send file values in the same form.
        Cmd.Parameters.AddWithValue("@FechaHora", Now.ToString("yyyy-MM-dd HH:mm:ss.ff"))
        Cmd.Parameters.AddWithValue("@Tipo", If(Tipo, ""))
        Cmd.Parameters.AddWithValue("@Texto", If(Texto, ""))
        Try
            Conn.Open()
            Cmd.ExecuteNonQuery()
            Conn.Close()
            Exit Sub
        Catch ex As Exception
            ' Se va por el archivo
        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try
        ' No se pudo insetar en SQL. Lo grabamos en archivo

        Dim Hilo As String = CurrentThread.ManagedThreadId
        ' One file per computer and managed thread: machine PC1 on thread 7 writes Log_PC1_7.log,
        ' so each thread appends to its own file.
        Dim Archivo As String = DirErroresCyravan & "\Log_" & My.Computer.Name & "_" & Hilo & ".log"
        Try
            Dim Sw As StreamWriter = New StreamWriter(Archivo, True)
            ' Exactly eight tab-separated fields. Readers skip any line whose split count differs,
            ' so line breaks in Texto are written as spaces; a tab inside it still makes the line
            ' unreadable to them.
            Sw.WriteLine(My.Application.Info.ProductName & vbTab & _Version & vbTab & My.Computer.Name & vbTab & _IdCliente & vbTab & _IdUnidad & vbTab & Now.ToString("yyyy-MM-dd HH:mm:ss.ff") & vbTab & Tipo & vbTab & Texto.Replace(vbCrLf, " ").Replace(vbLf, " "))
            Sw.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts every eight-field line of each .log file into the local table, then deletes the
    ''' file. If the connection cannot be opened, it returns at once and leaves the files for a
    ''' later call.
    ''' </summary>
    Public Sub MueveErrores()

        Dim Conn As New SqlConnection(_EstaConn)
        Dim Cmd As New SqlCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn
        Dim Sr As StreamReader
        Try
            Conn.Open()
        Catch ex As Exception
            If Conn.State = ConnectionState.Open Then Conn.Close()
            Exit Sub
        End Try

        Sr = Nothing

        If Directory.Exists(DirErroresCyravan) Then

            Dim Archivos As String() = Directory.GetFiles(DirErroresCyravan, "*.log", SearchOption.TopDirectoryOnly)
            For Each Archivo As String In Archivos
                Try
                    Sr = New StreamReader(Archivo)
                Catch ex As Exception
                    Continue For
                End Try
                While Not Sr.EndOfStream
                    Dim Renglon As String() = Split(Sr.ReadLine, vbTab)
                    ' Lines with any other field count are dropped, matching the layout
                    ' EscribeError writes. Each insert's failure is ignored, so one bad line does
                    ' not stop the rest.
                    If Renglon.Length = 8 Then
                        Cmd.CommandText = "INSERT Errores(Programa, Version, Computadora, IdCliente, IdUnidad, FechaHora, Tipo, Texto) VALUES(@Programa, @Version, @Computadora, @IdCliente, @IdUnidad, @FechaHora, @Tipo, @Texto)"
                        ' The same command is reused for every line, so the previous line's
                        ' parameters must be cleared first.
                        Cmd.Parameters.Clear()
                        Cmd.Parameters.AddWithValue("@Programa", Renglon(0))
                        Cmd.Parameters.AddWithValue("@Version", Renglon(1))
                        Cmd.Parameters.AddWithValue("@Computadora", Renglon(2))
                        Cmd.Parameters.AddWithValue("@IdCliente", Renglon(3))
                        Cmd.Parameters.AddWithValue("@IdUnidad", Renglon(4))
                        Cmd.Parameters.AddWithValue("@FechaHora", Renglon(5))
                        Cmd.Parameters.AddWithValue("@Tipo", Renglon(6))
                        Cmd.Parameters.AddWithValue("@Texto", Renglon(7))
                        Try
                            Cmd.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                    End If
                End While
                Sr.Close()
                Try
                    ' The file is deleted once its last line has been read, whatever the
                    ' individual inserts returned.
                    IO.File.Delete(Archivo)
                Catch ex As Exception

                End Try

            Next
        End If
        If Conn.State = ConnectionState.Open Then Conn.Close()
    End Sub

    ''' <summary>
    ''' Reads both ids from Numeros and requires them to be nonzero. File entries are moved into the
    ''' local table first so they are included in the upload.
    ''' </summary>
    Public Sub SubeErrores()
        LeeClienteyUnidad(_IdCliente, _IdUnidad)
        If _IdCliente = 0 Or _IdUnidad = 0 Then Exit Sub
        MueveErrores()

        Dim ExitoBulk As Boolean = True
        ' Both connections are opened outside any Try, so a failure to open either one reaches the
        ' caller.
        Using ConnCentral As New SqlConnection(_ConnRemoto)
            ConnCentral.Open()


            Using ConnLocal As New SqlConnection(_EstaConn)
                ConnLocal.Open()

                Dim Cmd As New SqlCommand
                Cmd.Connection = ConnLocal
                Cmd.CommandTimeout = 120000

                ' Le ponemos el #cliente y el #unidad

                Cmd.CommandText = "SELECT IdError, " & _IdCliente & ", " & _IdUnidad & ", FechaHora, Texto COLLATE SQL_Latin1_General_CP1_CI_AS as Mensaje, " & _
                                    " Programa COLLATE SQL_Latin1_General_CP1_CI_AS, Version COLLATE SQL_Latin1_General_CP1_CI_AS, Computadora COLLATE SQL_Latin1_General_CP1_CI_AS, Tipo COLLATE SQL_Latin1_General_CP1_CI_AS" & _
                                    " FROM Errores "

                ' The ids are written into the query as literal columns, so ids 12 and 3 give
                ' SELECT IdError, 12, 3, FechaHora, and every uploaded row carries them.
                ' SqlBulkCopy without column mappings matches columns by position, so this column
                ' order must match the remote Errores table.
                Dim Dr As SqlDataReader = Nothing
                Try
                    Dr = Cmd.ExecuteReader
                Catch ex As Exception
                    If ConnLocal.State = ConnectionState.Open Then ConnLocal.Close()
                    Exit Sub
                End Try

                ' Le insertamos el BackUp en la Centra con el BULK Tiene que ser misma estructura y tambien las mismas columnas 
                Using BulkCopy As SqlBulkCopy = New SqlBulkCopy(ConnCentral.ConnectionString, SqlBulkCopyOptions.Default)
                    BulkCopy.DestinationTableName = "Errores" ' La Tabla remota
                    Try
                        BulkCopy.BulkCopyTimeout = 600 ' 10 minutos máximo
                        BulkCopy.BatchSize = 3000
                        BulkCopy.WriteToServer(Dr)
                        ' The reader is closed before Cmd runs TRUNCATE, because an open reader on
                        ' ConnLocal blocks further commands on it unless the connection enables
                        ' multiple active result sets.
                        Dr.Close()
                    Catch ex As Exception
                        ExitoBulk = False
                        If ConnCentral.State = ConnectionState.Open Then ConnCentral.Close()
                        Dr.Close()
                    End Try
                    ' The local table is emptied only when WriteToServer completed; otherwise its
                    ' rows stay and are sent again on the next call.
                    If ExitoBulk Then

                        Try
                            Cmd.CommandText = "TRUNCATE TABLE Errores"
                            Cmd.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                    End If
                End Using

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Deletes this program's rows from the local table, then every .log file in the folder
    ''' whichever program wrote it. Returns a message that lists each outcome on separate lines.
    ''' </summary>
    Public Function BorraErrores() As String
        Dim Retorno As String = ""

        Dim Conn As New SqlConnection(_EstaConn)
        Dim Cmd As New SqlCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn
        Cmd.CommandText = "DELETE FROM Errores WHERE Programa = @Programa"
        Cmd.Parameters.AddWithValue("@Programa", If(My.Application.Info.ProductName, ""))
        Try
            Conn.Open()
            Cmd.ExecuteNonQuery()
            Retorno = "Errores borrados de la tabla Errores !!!"
        Catch ex As Exception
            Retorno = "No se pudieron borrar los errores de la tabla Errores" & vbCrLf & ex.Message
        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try

        ' Borramos Cuanto archivo de errores existiese en el directorio
        If Not Directory.Exists(DirErroresCyravan) Then Return Retorno

        Dim Archivos As String() = Directory.GetFiles(DirErroresCyravan, "*.log", SearchOption.TopDirectoryOnly)
        For Each Archivo As String In Archivos
            Try
                File.Delete(Archivo)
                Retorno = Retorno & vbCrLf & "Archivo de errores: " & vbCrLf & Archivo & " borrado !!!"
            Catch ex As Exception
                Retorno = Retorno & vbCrLf & "No se pudieron borrar los errores del archivo: " & vbCrLf & Archivo & ex.Message
            End Try
        Next
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns one table: this program's rows from the local Errores table, marked "Tabla Errores",
    ''' followed by the eight-field lines of every .log file, marked with the file path. A failure
    ''' reading the SQL table is ignored, and then only file rows come back.
    ''' </summary>
    Public Function LeeErrores() As DataTable

        Dim Retorno As New DataTable
        Retorno.Columns.Add(New DataColumn("Origen", Type.GetType("System.String")))
        Retorno.Columns.Add(New DataColumn("Computadora", Type.GetType("System.String")))
        Retorno.Columns.Add(New DataColumn("Tipo", Type.GetType("System.String")))
        Retorno.Columns.Add(New DataColumn("FechaHora", Type.GetType("System.DateTime")))
        Retorno.Columns.Add(New DataColumn("Mensaje", Type.GetType("System.String")))

        Retorno.Rows.Clear()

        Dim Conn As New SqlConnection(_EstaConn)
        Dim Cmd As New SqlCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn
        Cmd.CommandText = "SELECT * FROM Errores WHERE Programa = @Programa"
        Cmd.Parameters.AddWithValue("@Programa", If(My.Application.Info.ProductName, ""))
        Dim Dr As SqlDataReader = Nothing
        Dim DrRet As DataRow = Nothing
        Try
            Conn.Open()
            Dr = Cmd.ExecuteReader
            If Dr.HasRows Then
                While Dr.Read
                    DrRet = Retorno.NewRow
                    DrRet("Origen") = "Tabla Errores"
                    DrRet("Computadora") = Dr("Computadora")
                    DrRet("Tipo") = Dr("Tipo")
                    DrRet("FechaHora") = Dr("FechaHora")
                    DrRet("Mensaje") = Dr("Texto")
                    Retorno.Rows.Add(DrRet)
                End While
            End If
            Dr.Close()
        Catch ex As Exception

        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try

        ' Leemos Cuanto archivo de errores existiese en el directorio
        Dim Sr As StreamReader = Nothing
        If Directory.Exists(DirErroresCyravan) Then
            Dim Archivos As String() = Directory.GetFiles(DirErroresCyravan, "*.log", SearchOption.TopDirectoryOnly)
            For Each Archivo As String In Archivos

                Try
                    Sr = New StreamReader(Archivo)
                Catch ex As Exception
                    Continue For
                End Try
                While Not Sr.EndOfStream
                    Dim Renglon As String() = Split(Sr.ReadLine, vbTab)
                    If Renglon.Length = 8 Then
                        DrRet = Retorno.NewRow
                        DrRet("Origen") = Archivo
                        DrRet("Computadora") = Renglon(2)
                        DrRet("Tipo") = Renglon(6)
                        ' The DataTable converts this text to the DateTime column; text it cannot
                        ' convert throws out of the method.
                        DrRet("FechaHora") = Renglon(5)
                        DrRet("Mensaje") = Renglon(7)
                        Retorno.Rows.Add(DrRet)
                    End If
                End While
                Sr.Close()
            Next
        End If

        Return Retorno

    End Function

End Module
End Namespace
