Namespace CylazaFx40.Sysatro.CAS.Domain

    Public Class Hospital
        Public Property Id As String
        Public Property Name As String
        Public Property Address As String
    End Class

    Public Class AppModule
        Public Property Code As String
        Public Property Name As String
        Public Property Link As String
    End Class

    ''' <summary>The hospital and module a user has saved as defaults; Nothing where none is saved.</summary>
    Public Class UserDefault
        Public Property UserName As String
        Public Property HospitalId As String
        Public Property ModuleCode As String
    End Class

    Public Class License
        Public Property Info As String
        Public Property Company As String
        Public Property SerialNumber As String
    End Class

End Namespace
