-- Guardata's tables in the system database of a project: the import from external views writes the
-- master (gMaestra), its comprobante (gComprobante) and a log entry (gBitacora). New ids are max + 1.
create table gMaestra (
    ID int not null primary key,
    UUID varchar(36) not null,
    VersionCFDI varchar(5),
    Origen varchar(30),
    TipoComprobante varchar(20),
    Serie varchar(25),
    Folio varchar(40),
    FechaTimbrado datetime,
    FechaFacturacion datetime,
    Año int,
    Mes varchar(15),
    RazonSocialEmisor varchar(200),
    RazonSocialReceptor varchar(200),
    RFCEmisor varchar(13),
    RFCReceptor varchar(13),
    Moneda varchar(5),
    TipoDeCambio decimal(18, 6),
    Subtotal decimal(18, 2),
    Iva decimal(18, 2),
    Total decimal(18, 2),
    Cancelado varchar(5),
    ClaveNomina varchar(20),
    TipoNomina varchar(20),
    FormaDePago varchar(50),
    MetodoDePago varchar(50),
    AgrupacionId int,
    Informacion varchar(200),
    Observaciones1 varchar(200),
    Observaciones2 varchar(200),
    Observaciones3 varchar(200),
    Observaciones4 varchar(200),
    Observaciones5 varchar(200),
    Observaciones6 varchar(200),
    Observaciones7 varchar(200),
    Observaciones8 varchar(200),
    Observaciones9 varchar(200),
    Observaciones10 varchar(200),
    ExtraNumerico1 decimal(18, 2),
    ExtraNumerico2 decimal(18, 2),
    ExtraNumerico3 decimal(18, 2),
    ExtraNumerico4 decimal(18, 2),
    ExtraNumerico5 decimal(18, 2),
    ExtraNumerico6 decimal(18, 2),
    ExtraNumerico7 decimal(18, 2),
    ExtraNumerico8 decimal(18, 2),
    ExtraNumerico9 decimal(18, 2),
    ExtraNumerico10 decimal(18, 2)
);

create table gComprobante (
    ID int not null primary key,
    IdgMaestra int not null,
    UUID varchar(36) not null,
    Serie varchar(25),
    Folio varchar(40),
    InvoiceDate datetime,
    FechaTimbrado datetime,
    FormaDePago varchar(50),
    CondicionesDePago varchar(100),
    Subtotal decimal(18, 2),
    Descuento decimal(18, 2),
    Total decimal(18, 2),
    NoCertificadoSAT varchar(20),
    SelloCFD varchar(500),
    SelloSAT varchar(500),
    EmisorRFC varchar(13),
    EmisorRazonSocial varchar(200),
    EmisorCalle varchar(100),
    EmisorNoExterior varchar(20),
    EmisorColonia varchar(100),
    EmisorMunicipio varchar(100),
    EmisorEstado varchar(100),
    EmisorPais varchar(100),
    EmisorCodigoPostal varchar(10),
    ReceptorRFC varchar(13),
    ReceptorRazonSocial varchar(200),
    ReceptorCalle varchar(100),
    ReceptorNoExterior varchar(20),
    ReceptorColonia varchar(100),
    ReceptorMunicipio varchar(100),
    ReceptorEstado varchar(100),
    ReceptorPais varchar(100),
    ReceptorCodigoPostal varchar(10)
);

create table gBitacora (
    ID int not null primary key,
    IdgMaestra int not null,
    Message varchar(500)
);

-- Groupings of the masters; the import files a new master under its origin's and type's "Sin Clasificar" one.
create table gAgrupaciones (
    ID int not null primary key,
    Nombre varchar(100) not null,
    Origen varchar(30) not null,
    TipoComprobante varchar(20) not null
);

-- Companies whose comprobantes go to their own database (a connection string).
create table gCompCon (
    RFC varchar(13) not null,
    Conn varchar(500) not null
);

-- The multi-company import: one row per company RFC and the project that holds its data.
create table gConfigMultiempresa (
    RFC varchar(13) not null,
    IdProject int not null
);
