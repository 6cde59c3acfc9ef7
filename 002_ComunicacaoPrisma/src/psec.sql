-- psec.dat as an SQLite database: the tables and columns the program and the service use.
-- Booleans are integers 0/1. Create it with: sqlite3 psec.dat < psec.sql

create table configs (
    nome varchar(50) primary key,
    valor varchar(255)
);

create table equipamentos (
    id integer primary key,
    codigo integer,
    tipo integer,
    versao_epron integer,
    tipo_com integer,
    porta_com integer,
    ip varchar(15),
    catraca integer not null default 0,
    controlar_giro integer not null default 0,
    on_line integer not null default 0
);

create table departamentos (
    id integer primary key,
    descricao varchar(50)
);

create table funcionarios (
    id integer primary key,
    nome varchar(50),
    n_identificador varchar(20),
    pis varchar(12),
    invisivel integer not null default 0,
    departamento_id integer
);

create table funcionarios_digitais (
    id integer primary key autoincrement,
    funcionario_id integer,
    template blob,
    template_codigo varchar(20),
    dedo integer,
    master integer not null default 0,
    tipo_biometria integer
);
