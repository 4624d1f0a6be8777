-- Esquema de la base de datos de TCV: estacion, usuarios, transmisiones y textos de estatus.
CREATE TABLE Estacion (
    NumEs INT NOT NULL PRIMARY KEY,
    Siglas NVARCHAR(10) NOT NULL,
    RazonSocial NVARCHAR(150) NOT NULL,
    ClavePemex NVARCHAR(20) NOT NULL
);

CREATE TABLE Usuarios (
    Usuario NVARCHAR(50) NOT NULL PRIMARY KEY,
    Contrasena NVARCHAR(50) NOT NULL
);

CREATE TABLE EstatusEnvio (
    EstatusEnvio INT NOT NULL PRIMARY KEY,
    Descripcion NVARCHAR(100) NOT NULL
);

CREATE TABLE CovesTransmisiones (
    NumTransmision INT NOT NULL PRIMARY KEY,
    FechaInicio DATETIME NOT NULL,
    FechaFin DATETIME NOT NULL,
    FechaEnvio DATETIME NULL,
    FechaVerificacionEnvio DATETIME NULL,
    EstatusEnvio INT NOT NULL,
    RespuestaPEMEX NVARCHAR(200) NULL
);

INSERT INTO EstatusEnvio (EstatusEnvio, Descripcion) VALUES
    (1, 'ARCHIVO XML GENERADO'),
    (2, 'ARCHIVO ENVIADO'),
    (3, 'RESPUESTA RECIBIDA'),
    (4, 'ENVIADO CON ERROR'),
    (11, 'ARCHIVO XML GENERADO (ENVIO TOTAL)'),
    (12, 'ARCHIVO ENVIADO (ENVIO TOTAL)'),
    (13, 'RESPUESTA RECIBIDA (ENVIO TOTAL)'),
    (14, 'ENVIADO CON ERROR (ENVIO TOTAL)');
