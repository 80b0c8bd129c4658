-- BDSeg: security tables SvrPdv reads and writes (SQLite-accepted subset of T-SQL)
CREATE TABLE SegAnos (SegAnos_Clave varchar(4), SegAnos_Vector varchar(200));
CREATE TABLE SegOpciones (SegOpciones_ClaveUsuarioSistema varchar(10), SegOpciones_Nombre varchar(60),
 SegOpciones_Vector varchar(100));
CREATE TABLE SegUsuarios (SegUsuarios_Clave varchar(8), SegUsuarios_Nombre varchar(60), SegUsuarios_Password varchar(60));
CREATE TABLE SegBitacora (SegBitacora_Con INTEGER PRIMARY KEY AUTOINCREMENT, SegBitacora_Fecha datetime,
 SegBitacora_Usuario varchar(8), SegBitacora_Nombre varchar(60), SegBitacora_Sistema varchar(2), SegBitacora_Tipo varchar(1),
 SegBitacora_Actividad varchar(250));
