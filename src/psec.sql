-- The tables and columns of the system's database that RepIDX reads and writes.
CREATE TABLE configs (nome TEXT, valor TEXT);
CREATE TABLE registro_sistema_config (data_base_controle_recursos TEXT);
CREATE TABLE equipamentos (id INTEGER PRIMARY KEY, codigo INTEGER, empresa_id INTEGER, config TEXT);
CREATE TABLE equips_empresas (equipamento_id INTEGER, empresa_id INTEGER);
CREATE TABLE funcionarios (id INTEGER PRIMARY KEY, nome TEXT, pis TEXT, cpf TEXT, n_identificador TEXT, senha_equipamento TEXT,
                           master INTEGER DEFAULT 0, n_provisorio TEXT, empresa_id INTEGER);
CREATE TABLE funcionarios_digitais (ID INTEGER PRIMARY KEY, funcionario_id INTEGER, template_codigo TEXT, dedo INTEGER, template BLOB,
                                    template_qualidade INTEGER, tipo_biometria INTEGER);
