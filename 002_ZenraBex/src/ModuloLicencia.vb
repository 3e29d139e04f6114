''' <summary>
''' La licencia que VerificarSerial guarda en DsPedCon (una fila: fecha de la verificación,
''' vencimiento y días) y que los temporizadores consultan.
''' </summary>
Module ModuloLicencia

    Public DiasDisponibles As Integer = 0

    Private _FechaDiaActual As Date

    ''' <summary>
    ''' Solo el día: la hora no cuenta al compararla con la fecha de la última verificación.
    ''' </summary>
    Public Property FechaDiaActual As Date
        Get
            Return _FechaDiaActual
        End Get
        Set(value As Date)
            _FechaDiaActual = value.Date
        End Set
    End Property

    ''' <summary>
    ''' Fecha (yyyy-MM-dd) de la última verificación guardada; "" si no hay ninguna.
    ''' </summary>
    Public Function BuscarFechaLic() As String
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT date_now FROM DsPedCon", CadenaConex)
        If dt.Rows.Count > 0 Then Return dt.Rows(0)("date_now")
        Return ""
    End Function

    ''' <summary>
    ''' Días de licencia guardados por la última verificación; 0 si no hay ninguna.
    ''' </summary>
    Public Function BuscarDiasLic() As Integer
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT day FROM DsPedCon", CadenaConex)
        If dt.Rows.Count > 0 Then Return CInt(dt.Rows(0)("day"))
        Return 0
    End Function

End Module
