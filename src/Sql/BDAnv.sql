-- BDAnv_<lic>_<year>: yearly sales table SvrPdv reads (SQLite-accepted subset of T-SQL)
CREATE TABLE AnvVtaTot (AnvVtaTot_Fecha datetime, AnvVtaTot_Importe decimal(18,4), AnvVtaTot_Bruto decimal(18,4));
CREATE VIEW vwAnvVtaTot AS SELECT AnvVtaTot_Fecha AS avtFecha, AnvVtaTot_Importe AS avtImp, AnvVtaTot_Bruto AS avtBru
 FROM AnvVtaTot;
