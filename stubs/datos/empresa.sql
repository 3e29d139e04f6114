-- Stand-in data for a try on this machine: the company database "Empresa" is its own only active
-- branch, and the licence server is the stand-in on port 8081 (it refuses every call).
INSERT INTO IxbeLio_Suc (Servidor, BaseDatos, Usuario, Clave, Sucursal, Activo) VALUES ('127.0.0.1', 'Empresa', 'sa', 'clave', 'PRINCIPAL', 1);
INSERT INTO IxbeLio_Conex (url, Activo) VALUES ('http://127.0.0.1:8081/', 1);
GO
