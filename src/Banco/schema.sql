-- Tables and columns that EmailAutomatico reads and writes.
CREATE TABLE tblDadosEmpresa (
    CodigoEmpresa int,
    RasaoSocial varchar(150),
    CnpjEmpresa varchar(20)
);

CREATE TABLE tblEmail_a_Enviar (
    id int,
    Tipo_Uso varchar(50),
    assunto_Email varchar(200),
    Mensagem_Email varchar(8000),
    Selecionar_Email varchar(20),
    Funcao varchar(50),
    Cod_cliente varchar(20),
    Situacao varchar(20)
);

CREATE TABLE tblSoftwereHouse (
    cod int,
    NomeFantasia varchar(150),
    Email varchar(150)
);

CREATE TABLE tblFuncionario (
    Cod int,
    NomeFuncionario varchar(150),
    Email varchar(150),
    Permissao varchar(50)
);

CREATE TABLE tblCliente (
    cod int,
    NomeCliente varchar(150),
    EmailCliente varchar(150)
);
