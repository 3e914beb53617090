' Stand-in for the published version file (not the real server): GET /versiones/Version.xml (appSetting
' VersionURL) answers a UTF-8 byte order mark and <Versiones><Version>x</Version></Versiones>. The version
' is "3.03", the back end's own, until a test publishes another through POST /pruebas/version.
Imports System.Text
Imports System.Text.Json.Nodes

Module Versiones
    Const VersionActual As String = "3.03"
    Dim Publicada As String = VersionActual

    Public Sub Reinicia()
        Publicada = VersionActual
    End Sub

    Public Function Atiende(p As Peticion) As Respuesta
        If p.Ruta = "/versiones/Version.xml" AndAlso p.Metodo = "GET" Then
            Dim xml As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<Versiones><Version>" & Publicada & "</Version></Versiones>"
            Return Respuesta.Bytes(200, "text/xml", New UTF8Encoding(True).GetPreamble().Concat(Encoding.UTF8.GetBytes(xml)).ToArray())
        End If
        ' Test only: {"Version": "3.04"} publishes a version.
        If p.Ruta = "/pruebas/version" AndAlso p.Metodo = "POST" Then
            Dim cuerpo As JsonNode = p.CuerpoJson()
            Dim v As String = If(cuerpo Is Nothing, Nothing, Texto(cuerpo("Version")))
            If String.IsNullOrEmpty(v) Then Return Respuesta.Json(400, New JsonObject From {{"error", "Falta Version"}})
            Publicada = v
            Return Respuesta.Json(200, New JsonObject From {{"Version", Publicada}})
        End If
        Return Nothing
    End Function
End Module
