-- Stand-in for SQL Server: a small TDS server over SQLite for this site's tests and local runs.
-- Datos iniciales (SQLite) que el stand-in carga al crear una base nueva, después de Esquema.sql.
-- Las fechas son relativas al momento de la creación, todas dentro de los últimos 6 días.

INSERT INTO Estacion (NumEs, Siglas, RazonSocial, ClavePemex)
VALUES (5432, 'ESNORTE', 'SERVICIO GASOLINERO DEL NORTE SA DE CV', 'ES01234567');

INSERT INTO Usuarios (Usuario, Contrasena) VALUES ('admin', 'tcv2026');

INSERT INTO CovesTransmisiones (NumTransmision, FechaInicio, FechaFin, FechaEnvio, FechaVerificacionEnvio, EstatusEnvio, RespuestaPEMEX) VALUES
    (1, datetime('now', 'localtime', '-5 days'), datetime('now', 'localtime', '-5 days', '+3 minutes'),
        datetime('now', 'localtime', '-5 days', '+5 minutes'), datetime('now', 'localtime', '-5 days', '+20 minutes'), 13, 'ARCHIVO RECIBIDO'),
    (2, datetime('now', 'localtime', '-4 days'), datetime('now', 'localtime', '-4 days', '+3 minutes'),
        datetime('now', 'localtime', '-4 days', '+5 minutes'), datetime('now', 'localtime', '-4 days', '+20 minutes'), 4, 'ARCHIVO RECHAZADO'),
    (3, datetime('now', 'localtime', '-3 days'), datetime('now', 'localtime', '-3 days', '+3 minutes'),
        datetime('now', 'localtime', '-3 days', '+5 minutes'), datetime('now', 'localtime', '-3 days', '+20 minutes'), 14, 'ARCHIVO CON ERROR EN PROCESAMIENTO'),
    (4, datetime('now', 'localtime', '-2 days'), datetime('now', 'localtime', '-2 days', '+3 minutes'),
        datetime('now', 'localtime', '-2 days', '+5 minutes'), datetime('now', 'localtime', '-2 days', '+20 minutes'), 3, 'ARCHIVO PROCESADO'),
    (5, datetime('now', 'localtime', '-1 days'), datetime('now', 'localtime', '-1 days', '+3 minutes'), NULL, NULL, 11, NULL),
    (6, datetime('now', 'localtime', '-2 hours'), datetime('now', 'localtime', '-2 hours', '+3 minutes'), NULL, NULL, 1, NULL);
