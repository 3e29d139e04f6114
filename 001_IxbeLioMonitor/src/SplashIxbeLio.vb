' Shows the startup splash window and, once per timer start, applies a database schema upgrade
' before hiding itself. On the first tick the handler stops the timer and reads the web user code
' from the per-user Visual Basic settings store. It then resolves the connection URL and runs the
' license check. Only if the hidden version label holds the one matched text does it visit every
' active branch listed in the central database, adding an extension table with its catalog entries
' and a set of journal tables, each fed by AFTER INSERT/UPDATE/DELETE triggers that copy changed
' rows tagged I, U or D. CodUsuarioWEB, UrlWeb, CadenaConex and CadenaConexSucursal are shared
' variables, and CadenaConexSucursal is overwritten for each branch. On load the form restyles
' itself and hooks a Paint handler that draws the icon and titles, using RectRedondeadoSplash for
' the rounded icon outline.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public NotInheritable Class SplashIxbeLio

    ''' <summary>
    ''' Runs the whole startup sequence from the timer: load settings, validate, optionally migrate
    ''' every active branch database, then hide the splash. The migration branch depends on
    ''' lblVersion.Text, which EstilizarSplash hides but never changes, so the designer value of
    ''' that label decides whether any SQL runs.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim ArchivoConexSistema As String = Environment.CurrentDirectory & "\"

        Dim parametro As String() = {""}

        ' The timer is stopped before any slow work so this handler runs only once per start.
        ' Without it, the migration could start again on the next interval and repeat the same DDL
        ' against every branch.
        Timer1.Stop()

        ' GetSetting returns the supplied default "" when the key has never been saved, so
        ' CodUsuarioWEB is an empty string rather than Nothing on a first run.
        CodUsuarioWEB = GetSetting("Garrarix_IxbeLio", "Counts", "CodUsuarioWEB", "")
        ' UrlWeb and CodUsuarioWEB are both assigned before ValidarLicenciaWEB is called, so the
        ' license check sees this run's values rather than older ones.
        UrlWeb = BuscarUrlConex()
        Dim LicenciaValida As Boolean = ValidarLicenciaWEB()
        Dim VersionSistema As String = BuscarVersion()


        ' The comparison is an exact string match on the label text. Any other text, including an
        ' empty one, skips the whole migration and falls through to Me.Hide.
        Select Case lblVersion.Text
            Case "8.0.0.1"
                ' Sends the log table DDL to the central database through CadenaConex, not to a
                ' branch. It gets an identity Id as its clustered primary key, so rows keep their
                ' insertion order.
                BaseDatos.NonQuery("IF OBJECT_ID('dbo.IxbeLio_Log') IS NOT NULL DROP TABLE #dbo.IxbeLio_Log " &
                                   "CREATE TABLE [dbo].[IxbeLio_Log]([Id] [int] IDENTITY(1,1) NOT NULL,[Descripcion] [varchar](400) NULL,[Fecha] [varchar](50) NULL,CONSTRAINT [IxbeLio_Log_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConex)
                ' Reads the branch list from the central database. Only rows whose Activo column
                ' equals '1' are returned, and each row supplies the server, database and
                ' credentials for one branch.
                Dim Suc As DataTable = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Suc WHERE Activo='" & "1" & "' ", CadenaConex)
                ' With no active branches there is nothing to migrate. The Else branch shows a
                ' message and ends the process instead of hiding the splash.
                If Suc.Rows.Count > 0 Then
                    For i As Integer = 0 To Suc.Rows.Count - 1
                        ' Builds a SQL Server connection string from the columns Servidor,
                        ' BaseDatos, Usuario and Clave of the current row. Every statement below
                        ' in this iteration runs against that branch, and after the loop the
                        ' shared variable holds the last branch's string.
                        CadenaConexSucursal = "Data Source=" & Suc.Rows(i)("Servidor") & ";Initial Catalog=" & Suc.Rows(i)("BaseDatos") & ";User ID =" & Suc.Rows(i)("Usuario") & ";Password=" & Suc.Rows(i)("Clave") & ""
                        ' Adds the nullable varchar(25) column NroSerialDsPed to the branch
                        ' configuration table. It must exist before the SELECT below reads it.
                        BaseDatos.NonQuery("ALTER TABLE [dbo].[SACONF] ADD NroSerialDsPed varchar(25) null ", CadenaConexSucursal)
                        Dim Datos As New DataTable
                        ' IsNull turns a NULL NroSerialDsPed into '' so the VB comparison below
                        ' can test one value for both NULL and empty.
                        Datos = BaseDatos.HacerQuery("SELECT IsNull(NroSerialDsPed,'') as NroSerialDsPed FROM SACONF ", CadenaConexSucursal)
                        ' Only the first SACONF row is inspected. If the table is empty, no copy
                        ' is made.
                        If Datos.Rows.Count > 0 Then
                            If Datos.Rows(0)("NroSerialDsPed") = "" Then
                                ' The UPDATE has no WHERE clause, so NroSerial is copied into
                                ' NroSerialDsPed on every SACONF row, not just the first. Because
                                ' it runs only while the first row's value is empty, a later start
                                ' does not overwrite a serial already copied.
                                BaseDatos.NonQuery("UPDATE SACONF SET NroSerialDsPed = NroSerial ", CadenaConexSucursal)
                            End If
                        End If
                        ' Creates the client extension table keyed by CodClie. It stores addPedido
                        ' and Limite per client, both defaulting to 0. The SACONF and SACLIE
                        ' triggers created further down read Limite from here to compute
                        ' LimiteCred.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.SACLIE_10') IS NOT NULL DROP TABLE #dbo.SACLIE_10 " &
                                           "CREATE TABLE [dbo].[SACLIE_10](" & vbTab & "[CodClie] [varchar](15) NOT NULL,[addPedido] smallint not null default 0,[Limite] [decimal](28, 5) default 0 not null, CONSTRAINT [SACLIE_10_IX0] PRIMARY KEY CLUSTERED ([CodClie] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Registers group number 10 for table SACLIE in SAAGRUPOS. The two
                        ' SAACAMPOS rows below attach the addPedido and Limite fields to that same
                        ' CodTbl and NumGrp pair.
                        BaseDatos.NonQuery("INSERT INTO SAAGRUPOS (CodTbl,NumGrp,NombreGrp,AliasGrp,EsTrans,NMeses,NMovim) VALUES ('SACLIE',10,'IxbeLio','IxbeLio',0,0,0)", CadenaConexSucursal)
                        ' Describes the addPedido column of SACLIE_10 as a field of group 10, with
                        ' the caption stored in AliasCpo. TipoCpo and Longitud are passed as
                        ' given.
                        BaseDatos.NonQuery("INSERT INTO SAACAMPOS (CodTbl,NumGrp,NombCpo,AliasCpo,TipoCpo,Longitud,Requerido,CBusqueda) VALUES ('SACLIE',10,'addPedido','Pedidos sobre limite',52,35,0,0)", CadenaConexSucursal)
                        ' Describes the Limite column of SACLIE_10 the same way, as a second field
                        ' of group 10.
                        BaseDatos.NonQuery("INSERT INTO SAACAMPOS (CodTbl,NumGrp,NombCpo,AliasCpo,TipoCpo,Longitud,Requerido,CBusqueda) VALUES ('SACLIE',10,'Limite','Limite de Crédito $',106,13,0,0)", CadenaConexSucursal)
                        ' Maps the physical table name SACLIE_10 to its display alias in SATABL.
                        BaseDatos.NonQuery("INSERT INTO SATABL (tablename,tablealias) VALUES ('SACLIE_10','Cliente:IxbeLio')", CadenaConexSucursal)
                        ' Seeds SACLIE_10 only while it is empty, so a second run adds no rows.
                        ' When seeding happens, every existing client gets one row with addPedido
                        ' 0 and Limite 0.
                        If BaseDatos.HacerQuery("SELECT * FROM SACLIE_10 ", CadenaConexSucursal).Rows.Count = 0 Then
                            ' This seeding runs before TGR_DsPedSaClie10 is created further down,
                            ' so the seeded rows are not copied into the DsPedSaClie10 journal.
                            BaseDatos.NonQuery("INSERT INTO SACLIE_10 (CodClie,addPedido,Limite) SELECT CodClie,0 as addPedido,0 as Limite FROM SACLIE ", CadenaConexSucursal)
                        End If
                        ' Journal table for stock rows. It mirrors the captured SAEXIS columns and
                        ' adds an identity Id, which orders captured changes, and Evento, which
                        ' holds the I, U or D tag written by the trigger.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaExis') IS NOT NULL DROP TABLE #dbo.DsPedSaExis " &
                                           "CREATE TABLE [dbo].[DsPedSaExis]([Id] [int] IDENTITY(1,1) NOT NULL,[CodProd] [varchar](15) NOT NULL,[CodUbic] [varchar](10) NOT NULL,[Existen] [decimal](28, 4) default 0 NOT NULL,[ExUnidad] [decimal](28, 4) default 0 NOT NULL,[CantPed] [decimal](28, 4) default 0 NOT NULL,[UnidPed] [decimal](28, 4) default 0 NOT NULL,[CantCom] [decimal](28, 4) default 0 NOT NULL,[UnidCom] [decimal](28, 4) default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaExis_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' CREATE TRIGGER is sent in its own NonQuery call because SQL Server
                        ' requires it to be the only statement in its batch. The trigger chooses
                        ' its branch from the pseudo-tables: rows only in inserted mean an insert,
                        ' rows in both mean an update, and otherwise the deleted rows are copied.
                        ' Each INSERT ... SELECT copies all affected rows, so a multi-row
                        ' statement is journaled in full. A statement that touches zero rows falls
                        ' into the last branch and inserts nothing.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaExis] ON [dbo].[SAEXIS] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); DECLARE @CODUBIC varchar(10); DECLARE @CODPROD varchar(15); SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SELECT @CODPROD = CodProd FROM INSERTED; SELECT @CODUBIC = CodUbic FROM INSERTED; SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaExis (CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,Evento) SELECT CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SELECT @CODPROD = CodProd FROM INSERTED; SELECT @CODUBIC = CodUbic FROM INSERTED; SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaExis (CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,Evento) SELECT CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,'U' FROM inserted; " &
                                           "END ELSE BEGIN SELECT @CODPROD = CodProd FROM deleted;" & vbTab &
                                           "SELECT @CODUBIC = CodUbic FROM deleted;" & vbTab &
                                           "SET @ACCION = 'U'; INSERT INTO DsPedSaExis (CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,Evento) SELECT CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,'D' FROM deleted; " &
                                           "END END ", CadenaConexSucursal)
                        ' Journal table for product rows. It repeats the captured SAPROD columns
                        ' with their types, plus the identity Id and the Evento tag.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaProd') IS NOT NULL DROP TABLE #dbo.DsPedSaProd " &
                                           "CREATE TABLE [dbo].[DsPedSaProd]([Id] [int] IDENTITY(1,1) NOT NULL,[CodProd] [varchar](15) NOT NULL,[Descrip] [varchar](40) NULL,[CodInst] [int] default 0 NOT NULL,[Activo] [smallint] default 1 NOT NULL,[Descrip2] [varchar](40) NULL,[Descrip3] [varchar](40) NULL,[Refere] [varchar](15) NULL,[Marca] [varchar](20) NULL,[Unidad] [varchar](3) NULL,[UndEmpaq] [varchar](3) NULL,[CantEmpaq] [decimal](28, 4) default 0 NOT NULL,[Precio1] [decimal](28, 5) default 0 NULL,[Precio2] [decimal](28, 5) default 0 NULL,[Precio3] [decimal](28, 5) default 0 NULL,[PrecioU] [decimal](28, 5) default 0 NULL,[PrecioU2] [decimal](28, 5) default 0 NULL,[PrecioU3] [decimal](28, 5) default 0 NULL,[CostAct] [decimal](28, 4) default 0 NOT NULL,[CostPro] [decimal](28, 4) default 0 NOT NULL,[CostAnt] [decimal](28, 4) default 0 NOT NULL,[Existen] [decimal](28, 4) default 0 NOT NULL,[ExUnidad] [decimal](28, 4) default 0 NOT NULL,[Compro] [decimal](28, 4) default 0 NOT NULL,[Pedido] [decimal](28, 4) default 0 NOT NULL,[Minimo] [decimal](28, 4) default 0 NOT NULL,[Maximo] [decimal](28, 4) default 0 NOT NULL,[Tara] [decimal](28, 4) default 0 NOT NULL,[DEsComp] [smallint] default 0 NOT NULL,[DEsComi] [smallint] default 0 NOT NULL,[DEsSeri] [smallint] default 0 NOT NULL,[DEsLote] [smallint] default 0 NOT NULL,[DEsVence] [smallint] default 0 NOT NULL,[EsImport] [smallint] default 0 NOT NULL,[EsExento] [smallint] default 0 NOT NULL,[EsEnser] [smallint] default 0 NOT NULL,[EsOferta] [smallint] default 0 NOT NULL,[EsPesa] [smallint] default 0 NOT NULL,[EsEmpaque] [smallint] default 0 NOT NULL,[ExDecimal] [smallint] default 0 NOT NULL,[DiasEntr] [int] default 0 NOT NULL,[Peso] [decimal](28, 4) default 0 NOT NULL,[Volumen] [decimal](28, 4) default 0 NOT NULL,[UndVol] [varchar](3) NULL,[EsReten] [smallint] default 0 NOT NULL,[DiasTole] [int] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaProd_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Same three-way insert/update/delete split as the stock trigger. On an
                        ' update the journal receives the new values from inserted; on a delete it
                        ' receives the removed row from deleted.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaProd] ON [dbo].[SAPROD] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); DECLARE @CODPROD varchar(15); " &
                                           "SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SELECT @CODPROD = CodProd FROM INSERTED; SET @ACCION = 'I'; INSERT INTO DsPedSaProd (CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,Evento) SELECT CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,'I' FROM inserted; END " &
                                           "ELSE IF (exists(select * from inserted)) BEGIN SELECT @CODPROD = CodProd FROM INSERTED; SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaProd (CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,Evento) SELECT CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,'U' FROM inserted; END " &
                                           "ELSE BEGIN SELECT @CODPROD = CodProd FROM deleted;" & vbTab &
                                           "SET @ACCION = 'U'; INSERT INTO DsPedSaProd (CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,Evento) SELECT CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for SAPROD_01 rows, keyed by the identity Id. CodProd and
                        ' NroUnico are stored but not constrained to be unique, so repeated
                        ' changes to one row produce several journal rows.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaProd01') IS NOT NULL DROP TABLE #dbo.DsPedSaProd01 " &
                                           "CREATE TABLE [dbo].[DsPedSaProd01]([Id] [int] IDENTITY(1,1) NOT NULL,[CodProd] [varchar](15) NOT NULL,[NroUnico] [int] NOT NULL,[FecTrn] [datetime] NULL,[Deposito] [varchar](20) NULL,[Piso] [varchar](10) NULL,[Pasillo] [varchar](10) NULL,[Estante] [varchar](10) NULL,[Entrepano] [varchar](10) NULL,[Puesto] [varchar](10) NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaProd01_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Copies every inserted, updated or deleted SAPROD_01 row into
                        ' DsPedSaProd01, tagged I, U or D by the same inserted/deleted test used
                        ' by the other triggers.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaProd01] ON [dbo].[SAPROD_01] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SET @ACCION = 'I'; INSERT INTO DsPedSaProd01 (CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,Evento) SELECT CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaProd01 (CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,Evento) SELECT CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaProd01 (CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,Evento) SELECT CodProd,NroUnico,FecTrn,Deposito,Piso,Pasillo,Estante,Entrepano,Puesto,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for service rows, mirroring the captured SASERV columns
                        ' plus the identity Id and Evento.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaServ') IS NOT NULL DROP TABLE #dbo.DsPedSaServ " &
                                           "CREATE TABLE [dbo].[DsPedSaServ]([Id] [int] IDENTITY(1,1) NOT NULL,[CodServ] [varchar](15) NOT NULL,[Descrip] [varchar](40) NULL,[CodInst] [int] default 0 NOT NULL,[Activo] [smallint] default 1 NOT NULL,[Descrip2] [varchar](40) NULL,[Descrip3] [varchar](40) NULL,[Clase] [varchar](10) NULL,[Unidad] [varchar](6) NULL,[Precio1] [decimal](28, 5) default 0 NULL,[Precio2] [decimal](28, 5) default 0 NULL,[Precio3] [decimal](28, 5) default 0 NULL,[Costo] [decimal](28, 4) default 0 NOT NULL,[EsExento] [smallint] default 0 NOT NULL,[UsaServ] [smallint] default 0 NOT NULL,[EsVenta] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaServ_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaServ] ON [dbo].[SASERV] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); DECLARE @CODSERV varchar(15); SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SELECT @CODSERV = CodServ FROM INSERTED; SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaServ (CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,Evento) " &
                                           "SELECT CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,'I' FROM inserted; END " &
                                           "ELSE IF (exists(select * from inserted)) BEGIN SELECT @CODSERV = CodServ FROM INSERTED; SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaServ (CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,Evento) " &
                                           "SELECT CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,'U' FROM inserted; END " &
                                           "ELSE BEGIN SELECT @CODSERV = CodServ FROM deleted;" & vbTab & "SET @ACCION = 'D'; " &
                                           "INSERT INTO DsPedSaServ (CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,Evento) " &
                                           "SELECT CodServ,Descrip,CodInst,Activo,Descrip2,Descrip3,Clase,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,'D' FROM deleted; END END", CadenaConexSucursal)
                        ' Journal table for the branch configuration. It includes Factor, which
                        ' the SACONF and SACLIE triggers multiply by SACLIE_10.Limite to derive
                        ' credit limits.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaConf') IS NOT NULL DROP TABLE #dbo.DsPedSaConf " &
                                           "CREATE TABLE [dbo].[DsPedSaConf]([Id] [int] IDENTITY(1,1) NOT NULL,[NroSerial] [varchar](25) NULL,[Descrip] [varchar](80) NOT NULL,[Direc1] [varchar](80) NULL,[Direc2] [varchar](80) NULL,[Email] [varchar](60) NULL,[Telef] [varchar](40) NULL,[RIF] [varchar](30) NULL,[Factor] [decimal](28, 4) default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaConf_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Besides journaling, an update of SACONF with Factor > 0 recomputes
                        ' LimiteCred for every client whose SACLIE_10.Limite is above 0, as
                        ' ROUND(Limite*Factor,2). For example, Limite 100.5 and Factor 36.1234
                        ' give 3630.40. @FACTOR is read from inserted, so with several rows one of
                        ' their values is used. Inserts and deletes do not recompute. The UPDATE
                        ' on SACLIE also fires TGR_DsPedSaClie when nested triggers are enabled on
                        ' the server.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaConf] ON [dbo].[SACONF] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); DECLARE @LIMITE decimal(28,4); " &
                                           "DECLARE @FACTOR decimal(28,4); " &
                                           "SELECT @FACTOR = Factor FROM INSERTED; " &
                                           "SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND " &
                                           "(not exists (select * from deleted))) BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaConf (NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,Evento) " &
                                           "SELECT NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaConf (NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,Evento) SELECT NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,'U' FROM inserted; " &
                                           "IF @FACTOR > 0 " &
                                           "BEGIN UPDATE SACLIE  SET SACLIE.LimiteCred = T2.Limite " &
                                           "FROM  ( SELECT ROUND(Limite*@FACTOR,2) as Limite,CodClie FROM SACLIE_10 WHERE Limite > 0  GROUP BY CodClie,Limite ) T2 " &
                                           "WHERE SACLIE.CodClie = T2.CodClie; " &
                                           "END END ELSE BEGIN SET @ACCION = 'D'; " &
                                           "INSERT INTO DsPedSaConf (NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,Evento) SELECT NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for user rows from SSUSRS. SData1 to SData3 are NOT NULL,
                        ' so the source rows must supply them.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSsUsrs') IS NOT NULL DROP TABLE #dbo.DsPedSsUsrs " &
                                           "CREATE TABLE [dbo].[DsPedSsUsrs]([Id] [int] IDENTITY(1,1) NOT NULL,[CodUsua] [varchar](10) NOT NULL,[Descrip] [varchar](50) NOT NULL,[SData1] [varchar](250) NOT NULL,[SData2] [varchar](250) NOT NULL,[SData3] [varchar](250) NOT NULL,[CodVend] [varchar](15) NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSsUsrs_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' User trigger: copies CodUsua, Descrip, the three SData columns and
                        ' CodVend for every affected row, tagged I, U or D.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSsUsrs] ON [dbo].[SSUSRS] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND " &
                                           "(not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSsUsrs (CodUsua,Descrip,SData1,SData2,SData3,CodVend,Evento) " &
                                           "SELECT CodUsua,Descrip,SData1,SData2,SData3,CodVend,'I' FROM inserted; END ELSE IF (exists(select * from inserted)) " &
                                           "BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSsUsrs (CodUsua,Descrip,SData1,SData2,SData3,CodVend,Evento) " &
                                           "SELECT CodUsua,Descrip,SData1,SData2,SData3,CodVend,'U' FROM inserted; END ELSE " &
                                           "BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSsUsrs (CodUsua,Descrip,SData1,SData2,SData3,CodVend,Evento) " &
                                           "SELECT CodUsua,Descrip,SData1,SData2,SData3,CodVend,'D' FROM deleted; END END", CadenaConexSucursal)
                        ' Journal table for warehouse rows from SADEPO, with CodUbic, Descrip,
                        ' Activo and the Evento tag.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaDepo') IS NOT NULL DROP TABLE #dbo.DsPedSaDepo " &
                                           "CREATE TABLE [dbo].[DsPedSaDepo]([Id] [int] IDENTITY(1,1) NOT NULL," & vbTab & "[CodUbic] [varchar](10) NOT NULL,[Descrip] [varchar](40) NOT NULL,[Activo] [smallint] default 1 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaDepo_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Warehouse trigger: the same inserted/deleted test decides the tag, and
                        ' all affected rows are appended in one INSERT ... SELECT per branch of
                        ' the test.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaDepo] ON [dbo].[SADEPO] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND " &
                                           "(not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaDepo (CodUbic,Descrip,Activo,Evento) " &
                                           "SELECT CodUbic,Descrip,Activo,'I' FROM inserted; END ELSE " &
                                           "IF (exists(select * from inserted)) " &
                                           "BEGIN SET @ACCION = 'U'; INSERT INTO DsPedSaDepo (CodUbic,Descrip,Activo,Evento) SELECT CodUbic,Descrip,Activo,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaDepo (CodUbic,Descrip,Activo,Evento) SELECT CodUbic,Descrip,Activo,'D' FROM deleted; END END", CadenaConexSucursal)
                        ' Journal table for SAINSTA rows. Nivel and InsPadre are stored as given,
                        ' so any hierarchy can be rebuilt from the journal.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaInsta') IS NOT NULL DROP TABLE #dbo.DsPedSaInsta " &
                                           "CREATE TABLE [dbo].[DsPedSaInsta]([Id] [int] IDENTITY(1,1) NOT NULL,[CodInst] [int] NOT NULL,[Descrip] [varchar](40) NULL,[CodAlte] [varchar](200) NULL,[Nivel] [int] NOT NULL,[InsPadre] [int] NOT NULL,[Descto] [decimal](28,4) default 0 NOT NULL,[DEsComp] [smallint] default 0 NOT NULL,[DEsSeri] [smallint] default 0 NOT NULL,[DEsLote] [smallint] default 0 NOT NULL,[DEsComi] [smallint] default 0 NOT NULL,[TipoIns] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaInsta_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' SAINSTA trigger: appends each affected row with its tag. It does no
                        ' other work.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaInsta] ON [dbo].[SAINSTA] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SET @ACCION = 'I'; INSERT INTO DsPedSaInsta (CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,Evento) " &
                                           "SELECT CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,'I' FROM inserted; END " &
                                           "ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; INSERT INTO DsPedSaInsta (CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,Evento) " &
                                           "SELECT CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,'U' FROM inserted; END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaInsta (CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,Evento) SELECT CodInst,Descrip,CodAlte,Nivel,InsPadre,Descto,DEsComp,DEsSeri,DEsLote,DEsComi,TipoIns,'D' FROM deleted; END END ", CadenaConexSucursal)

                        ' Journal table for client rows. It holds only the contact and assignment
                        ' columns listed here, not the credit limit.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaClie') IS NOT NULL DROP TABLE #dbo.DsPedSaClie " &
                                           "CREATE TABLE [dbo].[DsPedSaClie]([Id] [int] IDENTITY(1,1) NOT NULL,[CodClie] [varchar](15) NOT NULL,[Descrip] [varchar](60)  NULL,[ID3] [varchar](25)  NULL,[Direc1] [varchar](60)  NULL,[Direc2] [varchar](60)  NULL,[Email] [varchar](60)  NULL,[Telef] [varchar](30)  NULL,[CodZona] [varchar](10)  NULL,[CodVend] [varchar](10)  NULL,[Activo] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaClie_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Client trigger: after journaling an insert or update, it sets LimiteCred
                        ' to ROUND(Limite*Factor,2) when both are above 0. For example, Limite 250
                        ' and Factor 4.5 give 1125.00. @CODCLIE comes from inserted and @FACTOR
                        ' from SACONF, so a multi-row statement or multiple SACONF rows supply one
                        ' value each. A client with no SACLIE_10 row leaves @LIMITE NULL, the test
                        ' is not true, and LimiteCred is untouched. The inner UPDATE on SACLIE
                        ' re-enters this trigger only if the database has RECURSIVE_TRIGGERS on.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaClie] ON [dbo].[SACLIE] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS" &
                                           " BEGIN DECLARE @ACCION varchar(1); " &
                                           "DECLARE @LIMITE decimal(28,5);" & vbTab &
                                           "DECLARE @CODCLIE varchar(15); DECLARE @FACTOR decimal(28,5); " &
                                           "SET NOCOUNT ON; " &
                                           "SELECT @CODCLIE = CodClie FROM INSERTED; " &
                                           "SELECT @FACTOR = Factor FROM SACONF; " &
                                           "IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaClie (CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,Evento) " &
                                           "SELECT CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,'I' FROM inserted; " &
                                           "SELECT @LIMITE = Limite FROM SACLIE_10 WHERE CodClie=@CODCLIE; " &
                                           "IF @LIMITE > 0 AND @FACTOR >0 " &
                                           "BEGIN UPDATE SACLIE SET LimiteCred = ROUND(@LIMITE*@FACTOR,2) WHERE CodClie =@CODCLIE; END END ELSE IF (exists(select * from inserted)) " &
                                           "BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaClie (CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,Evento) " &
                                           "SELECT CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,'U' FROM inserted; " &
                                           "SELECT @LIMITE = Limite FROM SACLIE_10 WHERE CodClie=@CODCLIE; " &
                                           "IF @LIMITE > 0 AND @FACTOR >0 " &
                                           "BEGIN UPDATE SACLIE SET LimiteCred = ROUND(@LIMITE*@FACTOR,2) WHERE CodClie =@CODCLIE; END END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaClie (CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,Evento) SELECT CodClie,Descrip,Activo,Direc1,Direc2,ID3,Email,Telef,CodZona,CodVend,'D' FROM deleted; END END ", CadenaConexSucursal)

                        ' Journal table for SACLIE_10 rows, with addPedido, Limite and the Evento
                        ' tag.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaClie10') IS NOT NULL DROP TABLE #dbo.DsPedSaClie10 " &
                                           "CREATE TABLE [dbo].[DsPedSaClie10]([Id] [int] IDENTITY(1,1) NOT NULL,[CodClie] [varchar](15) NOT NULL,[addPedido] [smallint] default 0 NOT NULL,[Limite] [decimal](28,5) default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaClie10_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Tracks edits to SACLIE_10. Changing a client's Limite here is journaled,
                        ' but LimiteCred is recomputed only by the SACLIE and SACONF triggers, not
                        ' by this one.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaClie10] ON [dbo].[SACLIE_10] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; " &
                                           "IF ((exists(select * from inserted)) AND " &
                                           "(not exists (select * from deleted))) BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaClie10 (CodClie,addPedido,Limite,Evento) " &
                                           "SELECT CodClie,addPedido,Limite,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaClie10 (CodClie,addPedido,Limite,Evento) SELECT CodClie,addPedido,Limite,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaClie10 (CodClie,addPedido,Limite,Evento) SELECT CodClie,addPedido,Limite,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for seller rows from SAVEND.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaVend') IS NOT NULL DROP TABLE #dbo.DsPedSaVend " &
                                           "CREATE TABLE [dbo].[DsPedSaVend]([Id] [int] IDENTITY(1,1) NOT NULL,[CodVend] [varchar](10) NOT NULL,[Descrip] [varchar](60) NOT NULL,[Activo] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaVend_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Seller trigger: copies CodVend, Descrip and Activo for each affected
                        ' row, tagged I, U or D.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaVend] ON [dbo].[SAVEND] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaVend (CodVend,Descrip,Activo,Evento) SELECT CodVend,Descrip,Activo,'I' FROM inserted; END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaVend (CodVend,Descrip,Activo,Evento) SELECT CodVend,Descrip,Activo,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaVend (CodVend,Descrip,Activo,Evento) SELECT CodVend,Descrip,Activo,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for SAPART rows. Cantidad, EsUnid, EsServ and EsFijo are
                        ' NOT NULL, so the source rows must carry values for them.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaPart') IS NOT NULL DROP TABLE #dbo.DsPedSaPart " &
                                           "CREATE TABLE [dbo].[DsPedSaPart]([Id] [int] IDENTITY(1,1) NOT NULL,[CodProd] [varchar](15) NOT NULL,[NroUnico] [int] NOT NULL,[CodAlte] [varchar](15) NULL,[Cantidad] [decimal](28,4) NOT NULL,[EsUnid] [int] NOT NULL,[EsServ] [int] NOT NULL,[EsFijo] [smallint] NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaPart_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' SAPART trigger: same three-branch pattern, appending all affected rows
                        ' in one statement per branch.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaPart] ON [dbo].[SAPART] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted))) " &
                                           "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaPart (CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,Evento) SELECT CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaPart (CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,Evento) SELECT CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaPart (CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,Evento) SELECT CodProd,NroUnico,CodAlte,Cantidad,EsUnid,EsServ,EsFijo,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for product tax rows, keyed by identity Id. One product
                        ' may appear many times, once per tax code and change.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaTaxPrd') IS NOT NULL DROP TABLE #dbo.DsPedSaTaxPrd " &
                                           "CREATE TABLE [dbo].[DsPedSaTaxPrd]([Id] [int] IDENTITY(1,1) NOT NULL,[CodProd] [varchar](15) NOT NULL,[CodTaxs] [varchar](5) NOT NULL,[Monto] [decimal](28,4) NOT NULL,[EsPorct] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaTaxPrd_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' Product tax trigger: copies CodProd, CodTaxs, Monto and EsPorct with the
                        ' event tag.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaTaxPrd] ON [dbo].[SATAXPRD] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaTaxPrd (CodProd,CodTaxs,Monto,EsPorct,Evento) SELECT CodProd,CodTaxs,Monto,EsPorct,'I' FROM inserted; " &
                                           "END ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; INSERT INTO DsPedSaTaxPrd (CodProd,CodTaxs,Monto,EsPorct,Evento) " &
                                           "SELECT CodProd,CodTaxs,Monto,EsPorct,'U' FROM inserted; END ELSE BEGIN SET @ACCION = 'D'; INSERT INTO DsPedSaTaxPrd (CodProd,CodTaxs,Monto,EsPorct,Evento) SELECT CodProd,CodTaxs,Monto,EsPorct,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for service tax rows, the service counterpart of
                        ' DsPedSaTaxPrd.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaTaxSrv') IS NOT NULL DROP TABLE #dbo.DsPedSaTaxSrv " &
                                           "CREATE TABLE [dbo].[DsPedSaTaxSrv]([Id] [int] IDENTITY(1,1) NOT NULL,[CodServ] [varchar](15) NOT NULL,[CodTaxs] [varchar](5) NOT NULL,[Monto] [decimal](28,4) NOT NULL,[EsPorct] [smallint] default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaTaxSrv_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaTaxSrv] ON [dbo].[SATAXSRV] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS " &
                                           "BEGIN DECLARE @ACCION varchar(1); SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaTaxSrv (CodServ,CodTaxs,Monto,EsPorct,Evento) SELECT CodServ,CodTaxs,Monto,EsPorct,'I' FROM inserted; END " &
                                           "ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaTaxSrv (CodServ,CodTaxs,Monto,EsPorct,Evento) SELECT CodServ,CodTaxs,Monto,EsPorct,'U' FROM inserted; " &
                                           "END ELSE BEGIN SET @ACCION = 'D';" & vbTab &
                                           "INSERT INTO DsPedSaTaxSrv (CodServ,CodTaxs,Monto,EsPorct,Evento) SELECT CodServ,CodTaxs,Monto,EsPorct,'D' FROM deleted; END END ", CadenaConexSucursal)
                        ' Journal table for SAACXC rows. FechaE and NumeroD are NOT NULL, and the
                        ' amount columns default to 0.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedSaaCxC') IS NOT NULL DROP TABLE #dbo.DsPedSaaCxC " &
                                           "CREATE TABLE [dbo].[DsPedSaaCxC]([Id] [int] IDENTITY(1,1) NOT NULL,[CodClie] [varchar](15) NOT NULL,[NroUnico] [int] NOT NULL,[FechaE] [datetime] NOT NULL,[NumeroD] [varchar](20) NOT NULL,[TipoCxc] [varchar](2) NULL,[Factor] [decimal](28,4) default 0 NOT NULL,[MontoMEx] [decimal](28,4) default 0 NOT NULL,[SaldoMEx] [decimal](28,4) default 0 NOT NULL,[Document] [varchar](40)  NULL,[Monto] [decimal](28,4) default 0 NOT NULL,[MontoNeto] [decimal](28,4) default 0 NOT NULL,[MtoTax] [decimal](28,4) default 0 NOT NULL,[RetenIVA] [decimal](28,4) default 0 NOT NULL,[OrgTax] [decimal](28,4) default 0 NOT NULL,[Saldo] [decimal](28,4) default 0 NOT NULL,[SaldoOrg] [decimal](28,4) default 0 NOT NULL,[SaldoAct] [decimal](28,4) default 0 NOT NULL,[Evento] [varchar](1) NULL,CONSTRAINT [DsPedSaaCxC_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                        ' SAACXC trigger: appends each affected row with its amounts, balances and
                        ' tag, so every row change on SAACXC leaves a copy in DsPedSaaCxC.
                        BaseDatos.NonQuery("CREATE TRIGGER [dbo].[TGR_DsPedSaaCxC] ON [dbo].[SAACXC] WITH ENCRYPTION AFTER INSERT,UPDATE,DELETE AS BEGIN DECLARE @ACCION varchar(1); " &
                                           "SET NOCOUNT ON; IF ((exists(select * from inserted)) AND (not exists (select * from deleted)))" & vbTab & "BEGIN SET @ACCION = 'I'; " &
                                           "INSERT INTO DsPedSaaCxC (CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,Evento) " &
                                           "SELECT CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,'I' FROM inserted; END " &
                                           "ELSE IF (exists(select * from inserted)) BEGIN SET @ACCION = 'U'; " &
                                           "INSERT INTO DsPedSaaCxC (CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,Evento) " &
                                           "SELECT CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,'U' FROM inserted; END " &
                                           "ELSE BEGIN SET @ACCION = 'D'; " &
                                           "INSERT INTO DsPedSaaCxC (CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,Evento) " &
                                           "SELECT CodClie,NroUnico,FechaE,NumeroD,TipoCxc,Factor,MontoMEx,SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,'D' FROM deleted; END END ", CadenaConexSucursal)

                        ' Creates a three-column varchar table with no trigger. Nothing in this
                        ' handler writes rows to it.
                        BaseDatos.NonQuery("IF OBJECT_ID('dbo.DsPedCon') IS NOT NULL DROP TABLE #dbo.DsPedCon " &
                                           "CREATE TABLE [dbo].[DsPedCon]([Id] [int] IDENTITY(1,1) NOT NULL,[date_now] [varchar](200) NOT NULL,[date_exp] [varchar](200) NOT NULL,[day] [varchar](200) NOT NULL,CONSTRAINT [DsPedCon_IX0] PRIMARY KEY CLUSTERED ([Id] ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]", CadenaConexSucursal)
                    Next
                Else
                    ' Shown when the central database lists no active branch. The End statement
                    ' after it terminates the application at once, so Me.Hide is never reached.
                    MessageBox.Show("Esta es una actualización a la version IxbeLio V2, debe borrar el archivo configuracion.ini y volver a conectar el sistema.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
        End Select


        ' Hides the form rather than closing it, so the form object stays alive. This line runs
        ' whether or not the migration branch was taken.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Styling is applied in Load, before the form is first shown, so the designer look is replaced
    ''' before the user sees it.
    ''' </summary>
    Private Sub SplashIxbeLio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Estiliza el splash automáticamente con la identidad corporativa.
        EstilizarSplash()
    End Sub

    ' Estilización programática del Splash.
    Private Sub EstilizarSplash()
        ' Any exception while restyling is swallowed, leaving whatever changes were already
        ' applied. If that happens before AddHandler, nothing is painted.
        Try
            ' Removing the background image lets the solid BackColor and the painted content show
            ' instead.
            Me.BackgroundImage = Nothing
            Me.BackColor = ColorTranslator.FromHtml("#0c4d8b")

            ' The designer labels, picture and version label are hidden because PintarSplash draws
            ' their replacements. lblVersion keeps its Text, which Timer1_Tick still reads.
            Label1.Visible = False
            Label2.Visible = False
            PictureBox1.Visible = False
            lblVersion.Visible = False
            Label3.Text = "Para Bases de Datos en VES y USD"
            Label3.BackColor = ColorTranslator.FromHtml("#ee591f")
            Label3.ForeColor = Color.White
            Label3.TextAlign = ContentAlignment.MiddleCenter
            ' Places Label3 as a 24-pixel strip along the bottom edge at full client width. The
            ' size is computed once here, so a later resize would not move it.
            Label3.Location = New Point(0, Me.ClientSize.Height - 24)
            Label3.Size = New Size(Me.ClientSize.Width, 24)
            ' Raises Label3 above the other child controls so they cannot cover the strip.
            Label3.BringToFront()

            ' The handler is attached once per Load. Calling EstilizarSplash again would attach it
            ' a second time and run the painter twice per Paint.
            AddHandler Me.Paint, AddressOf PintarSplash
            ' Requests a repaint so the newly attached handler draws even if the form has already
            ' painted.
            Me.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints the whole splash on the form surface: a rounded gradient icon with a white glyph, a
    ''' two-color title, two centered subtitle lines and a right-aligned version text. The version
    ''' drawn here is a fixed literal, independent of lblVersion.Text.
    ''' </summary>
    Private Sub PintarSplash(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        ' Horizontal centering below uses the client width read at paint time, so the drawing
        ' follows the current form width.
        Dim w As Integer = Me.ClientSize.Width
        Dim colBrand As Color = ColorTranslator.FromHtml("#ee591f")
        Dim colDark As Color = ColorTranslator.FromHtml("#0c4d8b")

        ' Isotipo centrado: cuadrado redondeado naranja con degradado.
        Dim iconSize As Integer = 58
        ' Integer division centers the 58-pixel icon. For example, a width of 400 gives (400 - 58)
        ' \ 2 = 171.
        Dim centerX As Integer = (w - iconSize) \ 2
        Dim centerY As Integer = 24

        ' A corner radius of 16 with a 58-pixel square leaves 26 pixels of straight edge on each
        ' side, because each corner arc takes 32 pixels.
        Using iconPath As GraphicsPath = RectRedondeadoSplash(centerX, centerY, iconSize, iconSize, 16)
            ' The gradient brush is built on the same rectangle as the path, so the 45-degree
            ' blend spans exactly the icon from corner to corner.
            Using bgBrush As New LinearGradientBrush(New Rectangle(centerX, centerY, iconSize, iconSize),
                                                    ColorTranslator.FromHtml("#FF7A3C"), colBrand, 45F)
                g.FillPath(bgBrush, iconPath)
            End Using
        End Using

        ' Glifo: documento con lista y marca de verificación, y figura de persona en blanco
        Using glyphFill As New SolidBrush(Color.White)
            ' The nested Using blocks dispose the three pens and brushes when drawing ends. Their
            ' text is not indented, but each End Using below closes one of them.
            Using strokeDark As New Pen(colDark, 2.4F)
            Using strokeLight As New Pen(ColorTranslator.FromHtml("#C9D6E5"), 1.6F)
            Using darkFill As New SolidBrush(colDark)
                ' Round caps and joins keep the short strokes from ending square at this small
                ' size.
                strokeDark.StartCap = LineCap.Round
                strokeDark.EndCap = LineCap.Round
                strokeDark.LineJoin = LineJoin.Round
                strokeLight.StartCap = LineCap.Round
                strokeLight.EndCap = LineCap.Round

                ' All glyph coordinates are offsets from the icon's top-left corner and stay
                ' inside the 58-pixel square. This white rectangle spans x 29 to 49 and y 16 to
                ' 42.
                g.FillRectangle(glyphFill, centerX + 29, centerY + 16, 20, 26)
                ' A dark bar 8 by 4 pixels straddles the top edge of the white rectangle, from y
                ' 13 to 17.
                g.FillRectangle(darkFill, centerX + 36, centerY + 13, 8, 4)

                ' Three light lines inside the rectangle. The last one is shorter, ending at +41
                ' instead of +45.
                g.DrawLine(strokeLight, centerX + 33, centerY + 23, centerX + 45, centerY + 23)
                g.DrawLine(strokeLight, centerX + 33, centerY + 28, centerX + 45, centerY + 28)
                g.DrawLine(strokeLight, centerX + 33, centerY + 33, centerX + 41, centerY + 33)

                ' A three-point dark polyline drawn near the bottom of the rectangle, from
                ' (+33,+37) down to (+36,+40) and up to (+41,+33).
                g.DrawLines(strokeDark, New Point() {
                    New Point(centerX + 33, centerY + 37),
                    New Point(centerX + 36, centerY + 40),
                    New Point(centerX + 41, centerY + 33)
                })

                ' A 16-pixel white circle at the left forms the head.
                g.FillEllipse(glyphFill, centerX + 10, centerY + 16, 16, 16)
                ' A start angle of 180 with a 180-degree sweep fills the upper half of the 26 by
                ' 24 ellipse, so the shape spans y 34 to 46, just below the head.
                g.FillPie(glyphFill, centerX + 5, centerY + 34, 26, 24, 180, 180)
            End Using
            End Using
            End Using
        End Using

        ' Título de la marca
        Using fontTitle As New Font("Segoe UI", 26.0F, FontStyle.Bold)
            Using fontSmall As New Font("Segoe UI", 13.0F, FontStyle.Bold)
                Using fontDesc As New Font("Segoe UI", 9.5F, FontStyle.Regular)
                    Using fontVersion As New Font("Segoe UI", 9.0F, FontStyle.Bold)
                        Using bgDs As New SolidBrush(colBrand)
                            Using bgApps As New SolidBrush(Color.White)
                                Using descBrush As New SolidBrush(ColorTranslator.FromHtml("#a9c4e0"))

                                    ' Both words are measured with the same font so the pair can
                                    ' be centered as one line. The second word is then drawn
                                    ' starting at the first word's measured width.
                                    Dim tamanoDs As Single = g.MeasureString("NOVA ", fontTitle).Width
                                    Dim tamanoApps As Single = g.MeasureString("SOFT", fontTitle).Width
                                    Dim tamanoTotal As Single = tamanoDs + tamanoApps
                                    ' For example, a width of 400 and measured widths of 120 and
                                    ' 90 give a start x of (400 - 210) / 2 = 95, with the second
                                    ' word at 215.
                                    Dim inicioX As Single = (w - tamanoTotal) / 2
                                    ' The title starts 12 pixels under the icon: 24 + 58 + 12 =
                                    ' 94. The two lines below are placed at 94 + 46 = 140 and 94 +
                                    ' 68 = 162.
                                    Dim topTitulo As Single = centerY + iconSize + 12

                                    g.DrawString("NOVA ", fontTitle, bgDs, inicioX, topTitulo)
                                    g.DrawString("SOFT", fontTitle, bgApps, inicioX + tamanoDs, topTitulo)

                                    Dim formatCentro As New StringFormat()
                                    formatCentro.Alignment = StringAlignment.Center
                                    ' A full-width layout rectangle with centered alignment
                                    ' centers each subtitle line without measuring it.
                                    g.DrawString("IxbeLio", fontSmall, bgApps, New RectangleF(0, topTitulo + 46, w, 20), formatCentro)
                                    g.DrawString("Sincronizador · Panel de control", fontDesc, descBrush, New RectangleF(0, topTitulo + 68, w, 16), formatCentro)

                                    Dim formatVersion As New StringFormat()
                                    formatVersion.Alignment = StringAlignment.Far
                                    ' Far alignment right-aligns the version inside a box ending
                                    ' 12 pixels before the right edge. The box runs from height-46
                                    ' to height-30, above the 24-pixel Label3 strip that starts at
                                    ' height-24.
                                    g.DrawString("v9.0.0.0", fontVersion, bgApps, New RectangleF(0, Me.ClientSize.Height - 46, w - 12, 16), formatVersion)
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a closed rounded-rectangle path from four quarter-circle arcs, each in a 2r by 2r
    ''' box, going clockwise from the top-left corner at 180 degrees. CloseFigure and the gaps
    ''' between arcs become straight edges. r must not exceed half of w or h, or the corner arcs
    ''' overlap. With x=171, y=24, w=h=58 and r=16, the right-hand arcs start at x = 171 + 58 - 32 =
    ''' 197. The caller owns the returned path and disposes it.
    ''' </summary>
    Private Function RectRedondeadoSplash(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal r As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        path.AddArc(x, y, r * 2, r * 2, 180, 90)
        path.AddArc(x + w - r * 2, y, r * 2, r * 2, 270, 90)
        path.AddArc(x + w - r * 2, y + h - r * 2, r * 2, r * 2, 0, 90)
        path.AddArc(x, y + h - r * 2, r * 2, r * 2, 90, 90)
        path.CloseFigure()
        Return path
    End Function
End Class
