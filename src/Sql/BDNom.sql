-- BDNom_<lic>_<year>: payroll tables SvrPdv reads and writes (SQLite-accepted subset of T-SQL)
CREATE TABLE NomEmp (NomEmp_Cve varchar(5), NomEmp_Nom varchar(60), NomEmp_ApePat varchar(60), NomEmp_ApeMat varchar(60),
 NomEmp_Rfc varchar(15), NomEmp_Curp varchar(20), NomEmp_Imss varchar(15), NomEmp_Dom varchar(80), NomEmp_Col varchar(60),
 NomEmp_Ciu varchar(60), NomEmp_Cp varchar(5), NomEmp_Tel varchar(20), NomEmp_FecNac datetime, NomEmp_FecIng datetime,
 NomEmp_Sta varchar(1), NomEmp_Dep varchar(3), NomEmp_Sue decimal(18,4), NomEmp_Pue varchar(3));
CREATE TABLE NomEys (NomEys_Dia int, NomEys_Cve varchar(5), NomEys_Pue varchar(3), NomEys_Reg varchar(10),
 NomEys_Fec datetime, NomEys_FecE datetime, NomEys_FecS datetime, NomEys_HorE varchar(4), NomEys_HorS varchar(4),
 NomEys_Tra varchar(4), NomEys_HorTra decimal(18,4));
