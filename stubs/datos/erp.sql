-- Stand-in data: the ERP's tables that the monitor and the service read and write, with the
-- columns they name, and a few rows. Loaded by the SQL Server stand-in (--script BASE=erp.sql).
CREATE TABLE SACONF (Descrip varchar(80) NOT NULL, NroSerial varchar(25) NULL, Factor decimal(28,4) DEFAULT 0 NOT NULL, FactorM decimal(28,4) DEFAULT 0 NOT NULL, IdVersion int DEFAULT 0 NOT NULL, Direc1 varchar(80) NULL, Direc2 varchar(80) NULL, Email varchar(60) NULL, Telef varchar(40) NULL, RIF varchar(30) NULL, KeySerial varchar(40) NULL, MesCurso varchar(10) NULL);
INSERT INTO SACONF (Descrip, NroSerial, Factor, FactorM, IdVersion, Direc1, Direc2, Email, Telef, RIF, KeySerial, MesCurso) VALUES ('COMERCIAL EL PUENTE', 'SN-0001', 36.5, 36.5, 9, 'Av. Principal 1', 'Local 2', 'ventas@elpuente.test', '0212-5550101', 'J-12345678-9', 'K-0001', '202612');
GO
CREATE TABLE SSUSRS (CodUsua varchar(10) NOT NULL, Descrip varchar(50) NOT NULL, SData1 varchar(250) NOT NULL, SData2 varchar(250) NOT NULL, SData3 varchar(250) NOT NULL, CodVend varchar(15) NULL);
INSERT INTO SSUSRS (CodUsua, Descrip, SData1, SData2, SData3, CodVend) VALUES ('001', 'ADMINISTRADOR', 'a1', 'a2', 'a3', '01');
INSERT INTO SSUSRS (CodUsua, Descrip, SData1, SData2, SData3, CodVend) VALUES ('002', 'CAJERO', 'b1', 'b2', 'b3', NULL);
GO
CREATE TABLE SAVEND (CodVend varchar(10) NOT NULL, Descrip varchar(60) NOT NULL, Activo smallint DEFAULT 1 NOT NULL);
INSERT INTO SAVEND (CodVend, Descrip, Activo) VALUES ('01', 'VENDEDOR OFICINA', 1);
INSERT INTO SAVEND (CodVend, Descrip, Activo) VALUES ('02', 'VENDEDOR CALLE', 0);
GO
CREATE TABLE SAZONA (CodZona varchar(10) NOT NULL, Descrip varchar(40) NOT NULL, Activo smallint DEFAULT 1 NOT NULL);
INSERT INTO SAZONA (CodZona, Descrip, Activo) VALUES ('CCS', 'CARACAS', 1);
GO
CREATE TABLE SACLIE (CodClie varchar(15) NOT NULL, Descrip varchar(60) NULL, ID3 varchar(25) NULL, Direc1 varchar(60) NULL, Direc2 varchar(60) NULL, Email varchar(60) NULL, Telef varchar(30) NULL, CodZona varchar(10) NULL, CodVend varchar(10) NULL, Activo smallint DEFAULT 1 NOT NULL, FechaE datetime NULL, TipoCli int DEFAULT 0 NOT NULL, TipoPVP int DEFAULT 0 NOT NULL, EsCredito smallint DEFAULT 0 NOT NULL, LimiteCred decimal(28,4) DEFAULT 0 NOT NULL, DiasCred int DEFAULT 0 NOT NULL, PRIMARY KEY (CodClie));
INSERT INTO SACLIE (CodClie, Descrip, ID3, Direc1, Direc2, Email, Telef, CodZona, CodVend, Activo, FechaE) VALUES ('C001', 'CLIENTE UNO', 'V-1111111', 'Calle 1', NULL, 'uno@cliente.test', '0414-1111111', 'CCS', '01', 1, '2026-01-10 09:00:00');
INSERT INTO SACLIE (CodClie, Descrip, ID3, Direc1, Direc2, Email, Telef, CodZona, CodVend, Activo, FechaE) VALUES ('C002', 'CLIENTE DOS', 'V-2222222', NULL, NULL, NULL, NULL, NULL, NULL, 1, '2026-02-11 10:30:00');
GO
CREATE TABLE SADEPO (CodUbic varchar(10) NOT NULL, Descrip varchar(40) NOT NULL, Activo smallint DEFAULT 1 NOT NULL);
INSERT INTO SADEPO (CodUbic, Descrip, Activo) VALUES ('01', 'DEPOSITO PRINCIPAL', 1);
GO
CREATE TABLE SAINSTA (CodInst int NOT NULL, Descrip varchar(40) NULL, CodAlte varchar(200) NULL, Nivel int DEFAULT 0 NOT NULL, InsPadre int DEFAULT 0 NOT NULL, Descto decimal(28,4) DEFAULT 0 NOT NULL, DEsComp smallint DEFAULT 0 NOT NULL, DEsSeri smallint DEFAULT 0 NOT NULL, DEsLote smallint DEFAULT 0 NOT NULL, DEsComi smallint DEFAULT 0 NOT NULL, TipoIns smallint DEFAULT 0 NOT NULL);
INSERT INTO SAINSTA (CodInst, Descrip, CodAlte, Nivel, InsPadre) VALUES (1, 'VIVERES', NULL, 1, 0);
GO
CREATE TABLE SAPROD (CodProd varchar(15) NOT NULL, Descrip varchar(40) NULL, CodInst int DEFAULT 0 NOT NULL, Activo smallint DEFAULT 1 NOT NULL, Descrip2 varchar(40) NULL, Descrip3 varchar(40) NULL, Refere varchar(15) NULL, Marca varchar(20) NULL, Unidad varchar(3) NULL, UndEmpaq varchar(3) NULL, CantEmpaq decimal(28,4) DEFAULT 0 NOT NULL, Precio1 decimal(28,5) DEFAULT 0 NULL, Precio2 decimal(28,5) DEFAULT 0 NULL, Precio3 decimal(28,5) DEFAULT 0 NULL, PrecioU decimal(28,5) DEFAULT 0 NULL, PrecioU2 decimal(28,5) DEFAULT 0 NULL, PrecioU3 decimal(28,5) DEFAULT 0 NULL, CostAct decimal(28,4) DEFAULT 0 NOT NULL, CostPro decimal(28,4) DEFAULT 0 NOT NULL, CostAnt decimal(28,4) DEFAULT 0 NOT NULL, Existen decimal(28,4) DEFAULT 0 NOT NULL, ExUnidad decimal(28,4) DEFAULT 0 NOT NULL, Compro decimal(28,4) DEFAULT 0 NOT NULL, Pedido decimal(28,4) DEFAULT 0 NOT NULL, Minimo decimal(28,4) DEFAULT 0 NOT NULL, Maximo decimal(28,4) DEFAULT 0 NOT NULL, Tara decimal(28,4) DEFAULT 0 NOT NULL, DEsComp smallint DEFAULT 0 NOT NULL, DEsComi smallint DEFAULT 0 NOT NULL, DEsSeri smallint DEFAULT 0 NOT NULL, DEsLote smallint DEFAULT 0 NOT NULL, DEsVence smallint DEFAULT 0 NOT NULL, EsImport smallint DEFAULT 0 NOT NULL, EsExento smallint DEFAULT 0 NOT NULL, EsEnser smallint DEFAULT 0 NOT NULL, EsOferta smallint DEFAULT 0 NOT NULL, EsPesa smallint DEFAULT 0 NOT NULL, EsEmpaque smallint DEFAULT 0 NOT NULL, ExDecimal smallint DEFAULT 0 NOT NULL, DiasEntr int DEFAULT 0 NOT NULL, Peso decimal(28,4) DEFAULT 0 NOT NULL, Volumen decimal(28,4) DEFAULT 0 NOT NULL, UndVol varchar(3) NULL, EsReten smallint DEFAULT 0 NOT NULL, DiasTole int DEFAULT 0 NOT NULL, PRIMARY KEY (CodProd));
INSERT INTO SAPROD (CodProd, Descrip, CodInst, Marca, Unidad, Precio1, Precio2, Precio3, PrecioU, CostAct, CostPro, Existen, ExUnidad) VALUES ('P001', 'ARROZ 1KG', 1, 'DEL CAMPO', 'UND', 2.5, 2.4, 2.3, 2.5, 1.8, 1.8, 120, 0);
INSERT INTO SAPROD (CodProd, Descrip, CodInst, Marca, Unidad, Precio1, Precio2, Precio3, PrecioU, CostAct, CostPro, Existen, ExUnidad, EsExento) VALUES ('P002', 'HARINA 1KG', 1, NULL, 'UND', 1.9, 1.85, 1.8, 1.9, 1.2, 1.2, 80, 0, 1);
GO
CREATE TABLE SAPROD_01 (CodProd varchar(15) NOT NULL, NroUnico int NOT NULL, FecTrn datetime NULL, Deposito varchar(20) NULL, Piso varchar(10) NULL, Pasillo varchar(10) NULL, Estante varchar(10) NULL, Entrepano varchar(10) NULL, Puesto varchar(10) NULL);
INSERT INTO SAPROD_01 (CodProd, NroUnico, FecTrn, Deposito, Piso, Pasillo, Estante, Entrepano, Puesto) VALUES ('P001', 1, '2026-03-01 08:00:00', '01', '1', 'A', '3', '2', '7');
GO
CREATE TABLE SAEXIS (CodProd varchar(15) NOT NULL, CodUbic varchar(10) NOT NULL, Existen decimal(28,4) DEFAULT 0 NOT NULL, ExUnidad decimal(28,4) DEFAULT 0 NOT NULL, CantPed decimal(28,4) DEFAULT 0 NOT NULL, UnidPed decimal(28,4) DEFAULT 0 NOT NULL, CantCom decimal(28,4) DEFAULT 0 NOT NULL, UnidCom decimal(28,4) DEFAULT 0 NOT NULL, PRIMARY KEY (CodProd, CodUbic));
INSERT INTO SAEXIS (CodProd, CodUbic, Existen) VALUES ('P001', '01', 120);
INSERT INTO SAEXIS (CodProd, CodUbic, Existen) VALUES ('P002', '01', 80);
GO
CREATE TABLE SASERV (CodServ varchar(15) NOT NULL, CodInst int DEFAULT 0 NOT NULL, Descrip varchar(40) NULL, Descrip2 varchar(40) NULL, Descrip3 varchar(40) NULL, Clase varchar(10) NULL, Activo smallint DEFAULT 1 NOT NULL, Unidad varchar(6) NULL, Precio1 decimal(28,5) DEFAULT 0 NULL, Precio2 decimal(28,5) DEFAULT 0 NULL, Precio3 decimal(28,5) DEFAULT 0 NULL, Costo decimal(28,4) DEFAULT 0 NOT NULL, EsExento smallint DEFAULT 0 NOT NULL, UsaServ smallint DEFAULT 0 NOT NULL, EsVenta smallint DEFAULT 1 NOT NULL);
INSERT INTO SASERV (CodServ, CodInst, Descrip, Unidad, Precio1, Costo) VALUES ('S001', 1, 'FLETE', 'SER', 10, 5);
GO
CREATE TABLE SATAXES (CodTaxs varchar(5) NOT NULL, Descrip varchar(40) NULL, MtoTax decimal(28,4) DEFAULT 0 NOT NULL);
INSERT INTO SATAXES (CodTaxs, Descrip, MtoTax) VALUES ('IVA', 'IMPUESTO AL VALOR AGREGADO', 16);
GO
CREATE TABLE SATAXPRD (CodProd varchar(15) NOT NULL, CodTaxs varchar(5) NOT NULL, Monto decimal(28,4) NOT NULL, EsPorct smallint DEFAULT 0 NOT NULL);
INSERT INTO SATAXPRD (CodProd, CodTaxs, Monto, EsPorct) VALUES ('P001', 'IVA', 16, 1);
GO
CREATE TABLE SATAXSRV (CodServ varchar(15) NOT NULL, CodTaxs varchar(5) NOT NULL, Monto decimal(28,4) NOT NULL, EsPorct smallint DEFAULT 0 NOT NULL);
INSERT INTO SATAXSRV (CodServ, CodTaxs, Monto, EsPorct) VALUES ('S001', 'IVA', 16, 1);
GO
CREATE TABLE SASERI (CodProd varchar(15) NOT NULL, CodUbic varchar(10) NOT NULL, NroSerial varchar(40) NOT NULL);
INSERT INTO SASERI (CodProd, CodUbic, NroSerial) VALUES ('P001', '01', 'SER-0001');
GO
CREATE TABLE SAPART (CodProd varchar(15) NOT NULL, NroUnico int NOT NULL, CodAlte varchar(15) NULL, Cantidad decimal(28,4) NOT NULL, EsUnid int DEFAULT 0 NOT NULL, EsServ int DEFAULT 0 NOT NULL, EsFijo smallint DEFAULT 0 NOT NULL);
INSERT INTO SAPART (CodProd, NroUnico, CodAlte, Cantidad) VALUES ('P001', 1, 'P002', 2);
GO
CREATE TABLE SACODBAR (CodProd varchar(15) NOT NULL, CodAlte varchar(25) NOT NULL);
INSERT INTO SACODBAR (CodProd, CodAlte) VALUES ('P001', '7590000000011');
GO
CREATE TABLE SAACXC (CodClie varchar(15) NOT NULL, NroUnico int NOT NULL, FechaE datetime NOT NULL, NumeroD varchar(20) NOT NULL, TipoCxc varchar(2) NULL, Factor decimal(28,4) DEFAULT 0 NOT NULL, MontoMEx decimal(28,4) DEFAULT 0 NOT NULL, SaldoMEx decimal(28,4) DEFAULT 0 NULL, Document varchar(40) NULL, Monto decimal(28,4) DEFAULT 0 NOT NULL, MontoNeto decimal(28,4) DEFAULT 0 NOT NULL, MtoTax decimal(28,4) DEFAULT 0 NOT NULL, RetenIva decimal(28,4) DEFAULT 0 NOT NULL, OrgTax decimal(28,4) DEFAULT 0 NOT NULL, Saldo decimal(28,4) DEFAULT 0 NOT NULL, SaldoOrg decimal(28,4) DEFAULT 0 NOT NULL, SaldoAct decimal(28,4) DEFAULT 0 NOT NULL);
INSERT INTO SAACXC (CodClie, NroUnico, FechaE, NumeroD, TipoCxc, Factor, MontoMEx, SaldoMEx, Document, Monto, MontoNeto, MtoTax, Saldo, SaldoOrg, SaldoAct) VALUES ('C001', 1, '2026-11-20 11:00:00', '00000101', '10', 36.5, 100, 100, 'FACTURA 101', 3650, 3146.55, 503.45, 3650, 3650, 3650);
GO
CREATE TABLE SAFACT (TipoFac varchar(1) NOT NULL, NumeroD varchar(20) NOT NULL, NroUnico int NULL, CodSucu varchar(5) NULL, CodEsta varchar(10) NULL, CodUsua varchar(10) NULL, Signo smallint DEFAULT 1 NOT NULL, FechaT datetime NULL, Factor decimal(28,4) DEFAULT 0 NOT NULL, CodClie varchar(15) NULL, CodVend varchar(10) NULL, CodUbic varchar(10) NULL, Descrip varchar(60) NULL, Direc1 varchar(60) NULL, Direc2 varchar(60) NULL, Telef varchar(30) NULL, ID3 varchar(25) NULL, NumeroF varchar(20) NULL, Monto decimal(28,4) DEFAULT 0 NOT NULL, MtoTax decimal(28,4) DEFAULT 0 NOT NULL, Fletes decimal(28,4) DEFAULT 0 NOT NULL, TGravable decimal(28,4) DEFAULT 0 NOT NULL, TExento decimal(28,4) DEFAULT 0 NOT NULL, CostoPrd decimal(28,4) DEFAULT 0 NOT NULL, CostoSrv decimal(28,4) DEFAULT 0 NOT NULL, RetenIVA decimal(28,4) DEFAULT 0 NOT NULL, FechaI datetime NULL, FechaE datetime NULL, FechaV datetime NULL, MtoTotal decimal(28,4) DEFAULT 0 NOT NULL, Contado decimal(28,4) DEFAULT 0 NOT NULL, Credito decimal(28,4) DEFAULT 0 NOT NULL, CancelT decimal(28,4) DEFAULT 0 NOT NULL, TotalPrd decimal(28,4) DEFAULT 0 NOT NULL, Descto1 decimal(28,4) DEFAULT 0 NOT NULL, Descto2 decimal(28,4) DEFAULT 0 NOT NULL, DesctoP decimal(28,4) DEFAULT 0 NOT NULL, Notas1 varchar(60) NULL, Notas2 varchar(60) NULL, Notas3 varchar(60) NULL, Notas4 varchar(60) NULL, Notas5 varchar(60) NULL, Notas6 varchar(60) NULL, Notas7 varchar(60) NULL, Notas8 varchar(60) NULL, Notas9 varchar(60) NULL, Notas10 varchar(60) NULL, PRIMARY KEY (TipoFac, NumeroD));
INSERT INTO SAFACT (TipoFac, NumeroD, NroUnico, CodSucu, CodEsta, CodUsua, FechaT, Factor, CodClie, CodVend, CodUbic, Descrip, Monto, MtoTax, TGravable, FechaI, FechaE, FechaV, MtoTotal, Contado) VALUES ('A', '00000101', 1, '00000', 'CAJA1', '001', '2026-11-20 11:00:00', 36.5, 'C001', '01', '01', 'CLIENTE UNO', 3146.55, 503.45, 3146.55, '2026-11-20 11:00:00', '2026-11-20 11:00:00', '2026-11-20 11:00:00', 3650, 3650);
GO
CREATE TABLE SAITEMFAC (TipoFac varchar(1) NOT NULL, NumeroD varchar(20) NOT NULL, OTipo varchar(1) NULL, ONumero varchar(20) NULL, NroLinea int NOT NULL, NroLineaC int DEFAULT 0 NOT NULL, CodItem varchar(15) NOT NULL, CodUbic varchar(10) NULL, CodVend varchar(10) NULL, Descrip1 varchar(40) NULL, Descrip2 varchar(40) NULL, Descrip3 varchar(40) NULL, Descrip4 varchar(40) NULL, Descrip5 varchar(40) NULL, Descrip6 varchar(40) NULL, Descrip7 varchar(40) NULL, Descrip8 varchar(40) NULL, Descrip9 varchar(40) NULL, Descrip10 varchar(40) NULL, Signo smallint DEFAULT 1 NOT NULL, CantMayor decimal(28,4) DEFAULT 1 NOT NULL, Cantidad decimal(28,4) DEFAULT 0 NOT NULL, CantidadO decimal(28,4) DEFAULT 0 NOT NULL, ExistAnt decimal(28,4) DEFAULT 0 NOT NULL, TotalItem decimal(28,4) DEFAULT 0 NOT NULL, Precio decimal(28,4) DEFAULT 0 NOT NULL, FechaE datetime NULL, CodSucu varchar(5) NULL, MtoTax decimal(28,4) DEFAULT 0 NOT NULL, PriceO decimal(28,4) DEFAULT 0 NOT NULL, TipoPVP smallint DEFAULT 0 NOT NULL, EsServ smallint DEFAULT 0 NOT NULL, EsExento smallint DEFAULT 0 NOT NULL, UsaServ smallint DEFAULT 0 NOT NULL, EsUnid smallint DEFAULT 0 NOT NULL, DEsLote smallint DEFAULT 0 NOT NULL, DEsSeri smallint DEFAULT 0 NOT NULL, Descto decimal(28,4) DEFAULT 0 NOT NULL, PRIMARY KEY (TipoFac, NumeroD, NroLinea));
INSERT INTO SAITEMFAC (TipoFac, NumeroD, OTipo, ONumero, NroLinea, CodItem, CodUbic, CodVend, Descrip1, Cantidad, TotalItem, Precio, FechaE, CodSucu, MtoTax, PriceO) VALUES ('A', '00000101', 'A', '00000101', 1, 'P001', '01', '01', 'ARROZ 1KG', 100, 3146.55, 31.4655, '2026-11-20 11:00:00', '00000', 503.45, 31.4655);
GO
CREATE TABLE SAAGRUPOS (CodTbl varchar(20) NOT NULL, NumGrp int NOT NULL, NombreGrp varchar(40) NULL, AliasGrp varchar(40) NULL, EsTrans smallint DEFAULT 0 NOT NULL, NMeses int DEFAULT 0 NOT NULL, NMovim int DEFAULT 0 NOT NULL);
GO
CREATE TABLE SAACAMPOS (CodTbl varchar(20) NOT NULL, NumGrp int NOT NULL, NombCpo varchar(40) NOT NULL, AliasCpo varchar(60) NULL, TipoCpo int DEFAULT 0 NOT NULL, Longitud int DEFAULT 0 NOT NULL, Requerido smallint DEFAULT 0 NOT NULL, CBusqueda smallint DEFAULT 0 NOT NULL);
GO
CREATE TABLE SATABL (tablename varchar(60) NOT NULL, tablealias varchar(60) NULL);
INSERT INTO SATABL (tablename, tablealias) VALUES ('SACLIE', 'Clientes');
GO
CREATE TABLE SAFIEL (tablename varchar(60) NOT NULL, fieldname varchar(60) NOT NULL);
INSERT INTO SAFIEL (tablename, fieldname) VALUES ('SACLIE', 'CodClie');
GO
