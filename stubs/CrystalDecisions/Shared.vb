' Stand-in for CrystalDecisions.Shared (not the real library): the connection, parameter-value and export types the code uses.

Namespace CrystalDecisions.Shared

    Public Enum ExportFormatType
        PortableDocFormat = 5
        HTML40 = 7
    End Enum

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property IntegratedSecurity As Boolean
    End Class

    Public Class TableLogOnInfo
        Public Property TableName As String = ""
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public MustInherit Class ParameterValue
    End Class

    Public Class ParameterDiscreteValue
        Inherits ParameterValue
        Public Property Value As Object
    End Class

    ''' <summary>
    ''' Valores de un parámetro; un parámetro puede recibir varios valores discretos.
    ''' </summary>
    Public Class ParameterValues
        Inherits List(Of ParameterValue)
    End Class

    Public Class ParameterField
        Public Property Name As String = ""
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)
    End Class

End Namespace
