' Stand-in for SQL Server (not the real product): starts the TDS listener over the PostgreSQL engine.
' Options: --puerto 1433, --postgres "<Npgsql connection string>", --base Nombre=ruta/al/script.sql (repeated).
Imports System.Threading

Module Program
    Sub Main(args As String())
        Dim puerto = 1433
        Dim cadenaPostgres = ""
        Dim bases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim i = 0
        Do While i < args.Length
            Dim opcion = args(i)
            If i + 1 >= args.Length Then Falla("Option " & opcion & " needs a value")
            Dim valor = args(i + 1)
            Select Case opcion
                Case "--puerto" : puerto = CInt(valor)
                Case "--postgres" : cadenaPostgres = valor
                Case "--base"
                    Dim igual = valor.IndexOf("="c)
                    If igual <= 0 Then Falla("--base wants Nombre=ruta/al/script.sql, not " & valor)
                    bases(valor.Substring(0, igual)) = valor.Substring(igual + 1)
                Case Else
                    Falla("Unknown option " & opcion)
            End Select
            i += 2
        Loop
        Dim motor As New MotorPostgres(cadenaPostgres, bases)
        Dim servidor As New ServidorTds(motor, puerto)
        servidor.Inicia()
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & puerto)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub Falla(mensaje As String)
        Console.Error.WriteLine(mensaje)
        Console.Error.WriteLine("Usage: SqlServer --puerto 1433 --postgres ""<Npgsql connection string>"" --base Nombre=ruta/al/script.sql ...")
        Environment.Exit(2)
    End Sub
End Module
