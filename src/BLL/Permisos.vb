' Loads one employee's permissions from the vPermisos view, one Permisos object per row, each
' holding a function id and whether that function is allowed.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration

Namespace BLL
Public Class Permisos
    Public Permiso As sPermiso 'Estructura del Permiso
    Public Structure sPermiso
        Dim IdFuncion As Integer
        Dim Permitido As Boolean
    End Structure

    Private _ListaDePermisos As List(Of Permisos)

    Public Sub New()
        With Me.Permiso
            .IdFuncion = 0
            .Permitido = False
        End With
    End Sub

    Public Sub New(ByVal IdFuncion As Integer, ByVal Permitido As Boolean)
        With Me.Permiso
            .IdFuncion = IdFuncion
            .Permitido = Permitido
        End With
    End Sub

    ''' <summary>
    ''' Queries again on every access and returns a new list. An employee with no rows, or a failed
    ''' query, gives an empty or partly filled list rather than Nothing.
    ''' </summary>
    Default Public ReadOnly Property ListaDePermisos(ByVal IdEmpleado As Integer)
        Get
            LeeTodosLosPermisos(IdEmpleado)

            Return _ListaDePermisos
        End Get
    End Property

    Private Sub LeeTodosLosPermisos(ByVal IdEmpleado As Integer)

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing

        cmd.Connection = conn
        cmd.CommandText = "SELECT * FROM vPermisos WHERE IdEmpleado = " & IdEmpleado

        _ListaDePermisos = New List(Of Permisos)
        Try
            conn.Open()
            r = cmd.ExecuteReader


            If r.HasRows Then
                While r.Read
                    ' IdFuncion and Permitido are read without DBNull checks, so a NULL in either
                    ' column ends the loop through the Catch, and the rows added so far are kept.
                    _ListaDePermisos.Add(New Permisos(CType(r("IdFuncion"), Integer), CType(r("Permitido"), Boolean)))
                End While
            End If
        Catch ex As Exception
            LogErrores.EscribeError("Error LeeTodosLosPermisos" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

    End Sub
End Class
End Namespace
