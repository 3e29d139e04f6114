-- Tablas propias de IxbeLio que ningún programa crea: las sucursales que se sincronizan y la URL
-- del servidor de licencias. Se crean una vez en la base de datos de configuracion.ini.
CREATE TABLE [dbo].[IxbeLio_Suc]([Servidor] [varchar](100) NOT NULL,[BaseDatos] [varchar](100) NOT NULL,[Usuario] [varchar](50) NOT NULL,[Clave] [varchar](50) NOT NULL,[Sucursal] [varchar](60) NOT NULL,[Activo] [smallint] NOT NULL DEFAULT 1);
GO
CREATE TABLE [dbo].[IxbeLio_Conex]([url] [varchar](200) NOT NULL,[Activo] [smallint] NOT NULL DEFAULT 1);
GO
