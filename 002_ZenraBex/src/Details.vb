''' <summary>
''' Declares plain data-holder classes built only from auto-implemented public properties. None has
''' a constructor, method or validation, so every new instance holds Nothing for strings and arrays,
''' 0 for numbers and False for Booleans until a caller sets each property. The classes share no
''' state and need no order of calls. Most carry a String Evento property next to their data fields;
''' SafactDetails, SaitemfacDetails and SaseriDetails do not. Property names such as CodClie,
''' CodProd, CodUbic, CodVend and CodInst recur across classes with the same type, so a value read
''' from one can be assigned to another without conversion.
''' </summary>
Public Class SainstaDetails
    Public Property CodInst() As Integer
    Public Property Descrip() As String
    Public Property CodAlte() As String
    Public Property Nivel() As Integer
    Public Property InsPadre() As Integer
    Public Property Descto() As Double
    Public Property DEsComp() As Boolean
    Public Property DEsSeri() As Boolean
    Public Property DEsLote() As Boolean
    Public Property DEsComi() As Boolean
    Public Property DEsCorrel() As Boolean
    Public Property DigitosC() As Boolean
    Public Property DEsTabla() As Boolean
    Public Property TipoIns() As Boolean
    Public Property Evento() As String
End Class

Public Class SaclieDetails
    Public Property CodClie() As String
    Public Property Descrip() As String
    Public Property Activo() As Boolean
    Public Property Direc1() As String
    Public Property Direc2() As String
    Public Property Rif() As String
    Public Property Email() As String
    Public Property Telef() As String
    Public Property CodZona() As String
    Public Property CodVend() As String
    Public Property Evento() As String
End Class

''' <summary>
''' Shares only the String CodClie property with SaclieDetails, so CodClie is the one value the two
''' classes have in common.
''' </summary>
Public Class Saclie10Details
    Public Property CodClie() As String
    Public Property addPedido() As Boolean
    ''' <summary>
    ''' Non-nullable Double, so an unset Limite reads as 0 and cannot be told apart from a
    ''' deliberate zero.
    ''' </summary>
    Public Property Limite() As Double
    Public Property Evento() As String
End Class

Public Class SsusrsDetails
    Public Property CodUsua() As String
    Public Property Descrip() As String
    Public Property SData1() As String
    Public Property SData2() As String
    Public Property SData3() As String
    Public Property CodVend() As String
    Public Property Evento() As String
End Class

Public Class SaconfDetails
    Public Property Serial() As String
    Public Property Descrip() As String
    Public Property Direc1() As String
    Public Property Direc2() As String
    Public Property Email() As String
    Public Property Telef() As String
    Public Property RIF() As String
    Public Property Factor() As Double
    ''' <summary>
    ''' Arrays are reference types, so the getter hands back the stored array itself; changing its
    ''' elements changes the value held by this instance too.
    ''' </summary>
    Public Property Imagen() As Byte()
    Public Property Evento() As String
End Class

Public Class SadepoDetails
    Public Property CodUbic() As String
    Public Property Descrip() As String
    Public Property Activo() As Boolean
    Public Property Evento() As String
End Class

Public Class SaexisDetails
    Public Property CodProd() As String
    Public Property CodUbic() As String
    ''' <summary>
    ''' All eight quantities are Double and default to 0. No property ties ExUnidad to Existen or
    ''' the Ped and Com pairs to each other, so keeping them consistent is left to the caller.
    ''' </summary>
    Public Property Existen() As Double
    Public Property ExUnidad() As Double
    Public Property CantPed() As Double
    Public Property UnidPed() As Double
    Public Property CantCom() As Double
    Public Property UnidCom() As Double
    Public Property Evento() As String
End Class

Public Class SavendDetails
    Public Property Serial() As String
    Public Property CodVend() As String
    Public Property Descrip() As String
    Public Property Activo() As Boolean
    Public Property Evento() As String
End Class

Public Class SapartDetails
    Public Property Serial() As String
    Public Property CodProd() As String
    Public Property NroUnico() As Integer
    Public Property CodAlte() As String
    ''' <summary>
    ''' Decimal here, while quantities elsewhere in this file are Double. Double to Decimal is a
    ''' narrowing conversion, so under Option Strict On it needs CDec, and CDec throws
    ''' OverflowException for values beyond Decimal's range or for NaN.
    ''' </summary>
    Public Property Cantidad() As Decimal
    ''' <summary>
    ''' These flags are Integer here but Boolean in SaitemfacDetails. In Visual Basic CInt(True)
    ''' gives -1, not 1, and CBool turns any nonzero value into True, so copying between the two
    ''' maps True to -1.
    ''' </summary>
    Public Property EsUnid() As Integer
    Public Property EsServ() As Integer
    Public Property EsFijo() As Integer
    Public Property Evento() As String
End Class

''' <summary>
''' Every property except Signo is a String, including the ones named like amounts, factors and
''' dates. Arithmetic or date comparison therefore needs explicit parsing, and parsing with the
''' current culture can read the same text differently, for example "1,5".
''' </summary>
Public Class SafactDetails
    Public Property Serial() As String
    Public Property Tipofac() As String
    Public Property Numerod() As String
    Public Property Nrounico() As String
    Public Property Numerof() As String
    Public Property Factor() As String
    Public Property Codclie() As String
    Public Property Descrip() As String
    Public Property Monto() As String
    Public Property Mtotax() As String
    Public Property Fletes() As String
    Public Property Tgravable() As String
    Public Property Texento() As String
    Public Property Costoprd() As String
    Public Property Costosrv() As String
    Public Property Reteniva() As String
    Public Property Fechae() As String
    Public Property Mtototal() As String
    Public Property Contado() As String
    Public Property Credito() As String
    Public Property Descto1() As String
    Public Property Descto2() As String
    Public Property CodEsta() As String
    Public Property CodUsua() As String
    Public Property CodVend() As String
    Public Property Signo() As Integer
End Class

''' <summary>
''' Several names here match SafactDetails apart from letter case (TipoFac and Tipofac, NumeroD and
''' Numerod). Visual Basic treats such names as the same identifier in source, but the values here
''' are typed differently, for example Factor is Double here and String there.
''' </summary>
Public Class SaitemfacDetails
    Public Property Serial() As String
    Public Property TipoFac() As String
    Public Property NumeroD() As String
    Public Property OTipo() As String
    Public Property ONumero() As String
    Public Property Status() As String
    Public Property NroLinea() As Integer
    Public Property NroLineaC() As Integer
    Public Property CodItem() As String
    Public Property CodUbic() As String
    Public Property CodMeca() As String
    Public Property CodVend() As String
    ''' <summary>
    ''' Ten separate String properties rather than an array, so code that fills or reads them in a
    ''' loop must name each one or use reflection.
    ''' </summary>
    Public Property Descrip1() As String
    Public Property Descrip2() As String
    Public Property Descrip3() As String
    Public Property Descrip4() As String
    Public Property Descrip5() As String
    Public Property Descrip6() As String
    Public Property Descrip7() As String
    Public Property Descrip8() As String
    Public Property Descrip9() As String
    Public Property Descrip10() As String
    Public Property Refere() As String
    Public Property Signo() As Integer
    Public Property CantMayor() As Double
    Public Property Cantidad() As Double
    Public Property CantidadO() As Double
    Public Property Tara() As Double
    Public Property ExistAntU() As Double
    Public Property ExistAnt() As Double
    Public Property CantidadU() As Double
    Public Property CantidadC() As Double
    Public Property CantidadA() As Double
    Public Property CantidadUA() As Double
    Public Property TotalItem() As Double
    Public Property Costo() As Double
    Public Property Precio() As Double
    Public Property Descto() As Double
    Public Property NroUnicoL() As Integer
    Public Property NroLote() As String
    ''' <summary>
    ''' These values are held as Strings, so nothing here checks that they contain valid dates.
    ''' </summary>
    Public Property FechaE() As String
    Public Property FechaL() As String
    Public Property FechaV() As String
    Public Property EsServ() As Boolean
    Public Property EsUnid() As Boolean
    Public Property EsFreeP() As Boolean
    Public Property EsPesa() As Boolean
    Public Property EsExento() As Boolean
    Public Property UsaServ() As Boolean
    Public Property DEsLote() As Boolean
    Public Property DEsSeri() As Boolean
    Public Property DEsComp() As Boolean
    Public Property NumeroE() As String
    Public Property CodSucu() As String
    Public Property MtoTax() As Double
    Public Property PriceO() As Double
    Public Property MtoTaxO() As Double
    Public Property TipoPVP() As Integer
    Public Property Factor() As Double
    Public Property ONroLinea() As Integer
    Public Property ONroLineaC() As Integer
    Public Property CantidadT() As Double
End Class
''' <summary>
''' Holds three Strings and no Evento property, unlike most classes here.
''' </summary>
Public Class SaseriDetails
    Public Property CodProd() As String
    Public Property CodUbic() As String
    Public Property NroSerial() As String
End Class

Public Class Saprod01Details
    Public Property CodProd() As String
    Public Property NroUnico() As Integer
    ''' <summary>
    ''' Like the other date-like fields in this file, FecTrn is a String with no format enforced.
    ''' </summary>
    Public Property FecTrn() As String
    Public Property Deposito() As String
    Public Property Piso() As String
    Public Property Pasillo() As String
    Public Property Estante() As String
    Public Property Entrepano() As String
    Public Property Puesto() As String
    Public Property Evento() As String
End Class

Public Class SaservDetails
    Public Property CodServ() As String
    Public Property CodInst() As Integer
    Public Property Descrip() As String
    Public Property Descrip2() As String
    Public Property Descrip3() As String
    Public Property Clase() As String
    Public Property Activo() As Boolean
    Public Property Unidad() As String
    ''' <summary>
    ''' The three prices are binary floating point, so totals can carry rounding error; for example
    ''' 0.1 + 0.2 evaluates to 0.30000000000000004, not exactly 0.3.
    ''' </summary>
    Public Property Precio1() As Double
    Public Property Precio2() As Double
    Public Property Precio3() As Double
    Public Property Costo() As Double
    Public Property EsExento() As Boolean
    Public Property UsaServ() As Boolean
    Public Property EsVenta() As Boolean
    Public Property Evento() As String
End Class

Public Class SaacxcDetails
    Public Property CodClie() As String
    Public Property NroUnico() As Integer
    Public Property FechaE() As String
    Public Property NumeroD() As String
    Public Property TipoCxc() As String
    ''' <summary>
    ''' Factor is Double here but String in SafactDetails, so moving the value between the two needs
    ''' CDbl or ToString and can fail on text that does not parse.
    ''' </summary>
    Public Property Factor() As Double
    Public Property MontoMEx() As Double
    Public Property SaldoMEx() As Double
    Public Property Document() As String
    Public Property Monto() As Double
    Public Property MontoNeto() As Double
    Public Property MtoTax() As Double
    Public Property RetenIva() As Double
    Public Property OrgTax() As Double
    Public Property Saldo() As Double
    ''' <summary>
    ''' Saldo, SaldoOrg and SaldoAct are independent Doubles that all default to 0. No code here
    ''' derives one from another or from Monto, so callers must keep them in step.
    ''' </summary>
    Public Property SaldoOrg() As Double
    Public Property SaldoAct() As Double
    Public Property Evento() As String
End Class
