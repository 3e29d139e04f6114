Imports ZenraBex

''' <summary>
''' Jobs 10-12: the service under its own OnStart and OnStop, and its timers with the licence
''' refused by the licence stand-in.
''' </summary>
Public Class ServicioTests

    ''' <summary>
    ''' Service1's own OnStart and OnStop are called by name on a prepared database. The first test
    ''' checks the licence URL, the serial, the refusal entry and that every sync timer runs, then
    ''' that OnStop stops them all. The second test fires two Elapsed handlers by hand after
    ''' stopping, and checks that with no licence days only warnings are logged and queued rows
    ''' stay. Temporizadores names the seven timers, each read from its field with a leading
    ''' underscore.
    ''' </summary>
    Private Shared ReadOnly Temporizadores As String() = {"tim_Reg_Syncher", "tim_Reg_Syncher_1", "tim_Reg_Syncher_2", "tim_Reg_Syncher_3", "tim_Reg_Syncher_4", "tim_Reg_Syncher_5", "tim_Reg_Syncher_6"}

    <Fact>
    Public Sub ArrancaConLicenciaRechazadaYSeDetiene()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        Dim servicio As New Service1
        Invocar(servicio, "OnStart", New Object() {New String() {}})
        Try
            Assert.Equal("http://127.0.0.1:" & PuertoLicencia & "/", ZenraBex.ModulePrincipal.UrlWeb)
            Assert.Equal("SN-0001", ZenraBex.ModulePrincipal.LicSaint)
            Assert.Contains(Log(cadena), Function(l) l.Contains("(403)"))
            Assert.Contains("TRY CATCH LICENCIA", File.ReadAllText(Path.Combine("C:", "IxbeLio", "Log_try.txt")))
            Assert.All(Temporizadores, Sub(t) Assert.True(CType(Campo(servicio, "_" & t), Timers.Timer).Enabled))
        Finally
            ' OnStop runs in Finally, so the timers stop even when an assert fails.
            Invocar(servicio, "OnStop")
        End Try
        Assert.All(Temporizadores, Sub(t) Assert.False(CType(Campo(servicio, "_" & t), Timers.Timer).Enabled))
    End Sub

    <Fact>
    Public Sub SinDiasDeLicenciaSoloRegistraElAviso()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        IxbeLioMonitor.BaseDatos.NonQuery("UPDATE SAEXIS SET Existen = 7 WHERE CodProd = 'P001'", cadena)
        Dim servicio As New Service1
        Invocar(servicio, "OnStart", New Object() {New String() {}})
        Invocar(servicio, "OnStop")
        ' The timers do nothing in the minute from 23:59.
        Do While Now.TimeOfDay >= New TimeSpan(23, 59, 0)
            Threading.Thread.Sleep(1000)
        Loop
        Invocar(servicio, "tim_Reg_Syncher_1_Elapsed", Nothing, Nothing)
        Invocar(servicio, "tim_Reg_Syncher_Elapsed", Nothing, Nothing)
        Assert.Equal(0, DiasDisponibles)
        ' Entries containing "(403)" collapse to that text, and the others are cut to 16
        ' characters, exactly "LICENCIA VENCIDA". So the log must be a refusal, the warning and
        ' another refusal, in that order. An entry shorter than 16 characters would throw.
        Assert.Equal({"(403)", "LICENCIA VENCIDA", "(403)"}, Log(cadena).Select(Function(l) If(l.Contains("(403)"), "(403)", l.Substring(0, 16))))
        ' The SAEXIS change stays queued because nothing was uploaded.
        Assert.Equal(1, IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM DsPedSaExis", cadena).Rows.Count)
    End Sub

End Class
