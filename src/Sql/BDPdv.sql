-- BDPdv: tables and views SvrPdv reads and writes (SQLite-accepted subset of T-SQL)
CREATE TABLE PdvPrm (PdvPrm_Cve varchar(4), PdvPrm_Tc decimal(18,4), PdvPrm_VecPdv varchar(250),
 PdvPrm_SvrSmtp varchar(60), PdvPrm_CveSmtp varchar(60), PdvPrm_SegSmtp varchar(1), PdvPrm_PtoSmtp varchar(5),
 PdvPrm_DeEmi varchar(100), PdvPrm_PswEmi varchar(60), PdvPrm_AsuEmi varchar(100), PdvPrm_MsgEmi varchar(250),
 PdvPrm_Copia varchar(100), PdvPrm_Pac int, PdvPrm_Usuario varchar(60), PdvPrm_PswUsuario varchar(60),
 PdvPrm_Res15 varchar(50), PdvPrm_Res16 varchar(50), PdvPrm_CtaAut int, PdvPrm_VecSup varchar(8),
 PdvPrm_HorCie varchar(8), PdvPrm_Res20 varchar(50), PdvPrm_FecVta datetime, PdvPrm_Res22 varchar(50),
 PdvPrm_FecCie datetime, PdvPrm_Version varchar(20), PdvPrm_ImpSvr varchar(100), PdvPrm_StaFecVta varchar(1),
 PdvPrm_Min1 int, PdvPrm_Min2 int, PdvPrm_CmsGrl decimal(18,4), PdvPrm_FecVersion datetime, PdvPrm_UltVer varchar(20),
 PdvPrm_UltFec datetime, PdvPrm_Res33 varchar(50), PdvPrm_Suc varchar(3), PdvPrm_SvrCer varchar(60),
 PdvPrm_SvrRec varchar(60), PdvPrm_Res37 varchar(50), PdvPrm_Res38 varchar(50), PdvPrm_Res39 varchar(50),
 PdvPrm_Res40 varchar(50), PdvPrm_LicSie varchar(10), PdvPrm_SvrRfc varchar(60), PdvPrm_WebEmp varchar(80),
 PdvPrm_WebAut varchar(1), PdvPrm_WebDem varchar(1), PdvPrm_WebFecOpe datetime, PdvPrm_Res47 varchar(50),
 PdvPrm_Res48 varchar(50), PdvPrm_Res49 varchar(50), PdvPrm_SvrBak varchar(100), PdvPrm_Hor1 varchar(5),
 PdvPrm_Hor2 varchar(5), PdvPrm_Res53 varchar(50), PdvPrm_Res54 varchar(50), PdvPrm_Res55 varchar(50),
 PdvPrm_Res56 varchar(50), PdvPrm_Res57 varchar(50), PdvPrm_Res58 varchar(50), PdvPrm_Res59 varchar(50),
 PdvPrm_Key varchar(4000), PdvPrm_AutPdv varchar(50), PdvPrm_Res62 varchar(50), PdvPrm_Res63 varchar(50),
 PdvPrm_Res64 varchar(50), PdvPrm_SvrNom varchar(60), PdvPrm_Res66 varchar(50), PdvPrm_SvrAnv varchar(60),
 PdvPrm_DiaBak int, PdvPrm_Res69 varchar(50), PdvPrm_Res70 varchar(50), PdvPrm_Res71 varchar(50),
 PdvPrm_Res72 varchar(50), PdvPrm_Res73 varchar(50), PdvPrm_Res74 varchar(50), PdvPrm_VecLic varchar(90),
 PdvPrm_Res76 varchar(50), PdvPrm_VtaUltDia decimal(18,4), PdvPrm_VtaUltSem decimal(18,4),
 PdvPrm_VtaUltMes decimal(18,4), PdvPrm_VtaUltAno decimal(18,4), PdvPrm_MaxPer int, PdvPrm_VtaUltAno2 decimal(18,4),
 PdvPrm_VtaUltAno3 decimal(18,4), PdvPrm_VtaUltAno4 decimal(18,4));
CREATE TABLE PdvDat (PdvDat_Cve varchar(4), PdvDat_Nom varchar(80), PdvDat_Dom varchar(80), PdvDat_Col varchar(60),
 PdvDat_Ciu varchar(60), PdvDat_Rfc varchar(15), PdvDat_NomCom varchar(80));
CREATE TABLE PdvVersion (PdvVersion_Vec varchar(250));
CREATE TABLE PdvSuc (PdvSuc_Cve varchar(3), PdvSuc_Des varchar(60));
CREATE TABLE PdvFol (PdvFol_Cve varchar(4), PdvFol_FolCta int, PdvFol_FolSat int);
CREATE TABLE PdvPos (PdvPos_Cve varchar(2), PdvPos_Des varchar(30), PdvPos_Loc varchar(2),
 PdvPos_Sta varchar(1) DEFAULT '0', PdvPos_Vec varchar(200), PdvPos_Imp1 varchar(100), PdvPos_Imp2 varchar(100),
 PdvPos_ImpCta varchar(100), PdvPos_ImpNot varchar(100), PdvPos_ForCta varchar(3), PdvPos_ForNot varchar(3),
 PdvPos_Pc varchar(30), PdvPos_Mac varchar(20), PdvPos_Ip varchar(20));
CREATE TABLE PdvEmp (PdvEmp_Cve varchar(5), PdvEmp_NomL varchar(60), PdvEmp_NomC varchar(20), PdvEmp_Aut varchar(1),
 PdvEmp_Sta varchar(1) DEFAULT '0', PdvEmp_Turno varchar(1) DEFAULT '0', PdvEmp_Vec varchar(200),
 PdvEmp_Email varchar(100), PdvEmp_UltCta varchar(10), PdvEmp_EfeCaj decimal(18,4) DEFAULT 0);
CREATE TABLE PdvPlu (PdvPlu_Cve varchar(5), PdvPlu_NomL varchar(60), PdvPlu_NomC varchar(20),
 PdvPlu_Pre1 decimal(18,4), PdvPlu_Pre2 decimal(18,4), PdvPlu_Pre3 decimal(18,4), PdvPlu_Pre4 decimal(18,4),
 PdvPlu_Pre5 decimal(18,4), PdvPlu_Pre6 decimal(18,4), PdvPlu_Pre7 decimal(18,4), PdvPlu_Pre8 decimal(18,4),
 PdvPlu_Pre9 decimal(18,4), PdvPlu_StaCms varchar(1), PdvPlu_Imp varchar(2), PdvPlu_Vec varchar(200));
CREATE TABLE PdvSku (PdvSku_Cve varchar(20), PdvSku_Des varchar(60));
CREATE TABLE PdvTip (PdvTip_Cve varchar(1), PdvTip_Des varchar(30));
CREATE TABLE PdvTpo (PdvTpo_Cve int, PdvTpo_Des varchar(30));
CREATE TABLE PdvImp (PdvImp_Cve varchar(2), PdvImp_Des varchar(60), PdvImp_Alt varchar(2), PdvImp_Env int);
CREATE TABLE PdvMsg (PdvMsg_Pos varchar(2), PdvMsg_Lin int, PdvMsg_Des varchar(60));
CREATE TABLE PdvCodBar (PdvCodBar_Cve varchar(1), PdvCodBar_Img image);
CREATE TABLE PdvCta (PdvCta_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCta_Hor varchar(5), PdvCta_Fec datetime,
 PdvCta_Pos varchar(2), PdvCta_Cta varchar(10), PdvCta_Per int DEFAULT 0, PdvCta_Not int DEFAULT 0,
 PdvCta_Abr varchar(5), PdvCta_Cla varchar(1), PdvCta_Cli varchar(10), PdvCta_Sub decimal(18,4) DEFAULT 0,
 PdvCta_Iva decimal(18,4) DEFAULT 0, PdvCta_Cre decimal(18,4) DEFAULT 0, PdvCta_Cam decimal(18,4) DEFAULT 0,
 PdvCta_Caj varchar(5), PdvCta_Fol int, PdvCta_Loc varchar(2), PdvCta_Hrc varchar(5),
 PdvCta_Sta varchar(1) DEFAULT '0', PdvCta_Env varchar(1), PdvCta_NomCta varchar(60), PdvCta_NumImp int DEFAULT 0,
 PdvCta_TipVxt varchar(1), PdvCta_StaAbi varchar(1) DEFAULT '0', PdvCta_FolTxt varchar(10), PdvCta_Dia int,
 PdvCta_Pro decimal(18,4) DEFAULT 0, PdvCta_91 decimal(18,4) DEFAULT 0, PdvCta_92 decimal(18,4) DEFAULT 0,
 PdvCta_93 decimal(18,4) DEFAULT 0, PdvCta_94 decimal(18,4) DEFAULT 0, PdvCta_95 decimal(18,4) DEFAULT 0,
 PdvCta_96 decimal(18,4) DEFAULT 0, PdvCta_97 decimal(18,4) DEFAULT 0, PdvCta_98 decimal(18,4) DEFAULT 0,
 PdvCta_99 decimal(18,4) DEFAULT 0, PdvCta_Tip int, PdvCta_Hom int DEFAULT 0, PdvCta_Fwd varchar(1) DEFAULT '0',
 PdvCta_Nota varchar(60), PdvCta_StaEsEfe varchar(1) DEFAULT '0', PdvCta_NumPro varchar(5),
 PdvCta_SubCalc decimal(18,4) DEFAULT 0, PdvCta_IvaCalc decimal(18,4) DEFAULT 0, PdvCta_StaWeb varchar(1) DEFAULT '0',
 PdvCta_FecImp datetime, PdvCta_TarCer varchar(20), PdvCta_SalCer decimal(18,4) DEFAULT 0,
 PdvCta_PagCer decimal(18,4) DEFAULT 0, PdvCta_TarPun varchar(20), PdvCta_SalPun decimal(18,4) DEFAULT 0,
 PdvCta_StaMan varchar(1) DEFAULT '0');
CREATE TABLE PdvCdx (PdvCdx_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCdx_Ptr int, PdvCdx_Cta varchar(10),
 PdvCdx_Pos varchar(2), PdvCdx_Hor varchar(5), PdvCdx_Plu varchar(5), PdvCdx_NomL varchar(60), PdvCdx_NomC varchar(20),
 PdvCdx_Can decimal(18,4) DEFAULT 0, PdvCdx_Uni decimal(18,4) DEFAULT 0, PdvCdx_Sub decimal(18,4) DEFAULT 0,
 PdvCdx_Iva decimal(18,4) DEFAULT 0, PdvCdx_DscCalc decimal(18,4) DEFAULT 0, PdvCdx_TabIva varchar(1),
 PdvCdx_Vod varchar(1) DEFAULT '0', PdvCdx_Mod varchar(1) DEFAULT '0', PdvCdx_Fwd varchar(1) DEFAULT '0',
 PdvCdx_StaAbi varchar(1) DEFAULT '0', PdvCdx_HorCanc varchar(5), PdvCdx_Abr varchar(5), PdvCdx_Ord varchar(5),
 PdvCdx_Sku varchar(20), PdvCdx_StaCort varchar(1) DEFAULT '0');
CREATE TABLE PdvPag (PdvPag_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvPag_Ptr int, PdvPag_Hor varchar(5),
 PdvPag_Cta varchar(10), PdvPag_Pos varchar(2), PdvPag_Plu varchar(5), PdvPag_Imp decimal(18,4) DEFAULT 0,
 PdvPag_Tca decimal(18,4), PdvPag_Pro decimal(18,4) DEFAULT 0, PdvPag_Abr varchar(5), PdvPag_Ord varchar(5));
CREATE TABLE PdvCtaCer (PdvCtaCer_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCtaCer_Hor varchar(5),
 PdvCtaCer_Fec datetime, PdvCtaCer_Pos varchar(2), PdvCtaCer_Cta varchar(10), PdvCtaCer_Abr varchar(5),
 PdvCtaCer_Caj varchar(5), PdvCtaCer_FolTxt varchar(10), PdvCtaCer_Sub decimal(18,4) DEFAULT 0,
 PdvCtaCer_Iva decimal(18,4) DEFAULT 0);
CREATE TABLE PdvCdxCer (PdvCdxCer_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCdxCer_Ptr int, PdvCdxCer_Plu varchar(5),
 PdvCdxCer_Can decimal(18,4), PdvCdxCer_Sub decimal(18,4));
CREATE TABLE PdvPagCer (PdvPagCer_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvPagCer_Ptr int, PdvPagCer_Plu varchar(5),
 PdvPagCer_Imp decimal(18,4));
CREATE TABLE PdvEys (PdvEys_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvEys_Cve varchar(5), PdvEys_FecE datetime,
 PdvEys_HorE varchar(5), PdvEys_FecS datetime, PdvEys_HorS varchar(5), PdvEys_Trab varchar(5));
CREATE TABLE PdvTfc (PdvTfc_Hrt varchar(5), PdvTfc_Gte varchar(5), PdvTfc_Ct1 varchar(10), PdvTfc_Me1 varchar(5),
 PdvTfc_Ct2 varchar(10), PdvTfc_Me2 varchar(5), PdvTfc_Pos varchar(2), PdvTfc_Loc varchar(2), PdvTfc_Tip varchar(1));
CREATE TABLE PdvTfp (PdvTfp_Hrt varchar(5), PdvTfp_Gte varchar(5), PdvTfp_Plu varchar(5), PdvTfp_Ct1 varchar(10),
 PdvTfp_Me1 varchar(5), PdvTfp_Ct2 varchar(10), PdvTfp_Me2 varchar(5), PdvTfp_Pos varchar(2), PdvTfp_Loc varchar(2),
 PdvTfp_Tip varchar(1), PdvTfp_Can decimal(18,4) DEFAULT 0, PdvTfp_Ext decimal(18,4) DEFAULT 0);
CREATE TABLE PdvNot (PdvNot_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvNot_Cta varchar(10), PdvNot_Not int,
 PdvNot_Hor varchar(5), PdvNot_Emp varchar(5));
CREATE TABLE PdvPsn (PdvPsn_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvPsn_Cta varchar(10), PdvPsn_Not int,
 PdvPsn_Plu varchar(5), PdvPsn_Can decimal(18,4));
CREATE TABLE PdvApm (PdvApm_Cta varchar(10), PdvApm_FolTxt varchar(10), PdvApm_Hor varchar(5), PdvApm_Emp varchar(5),
 PdvApm_PluAnt varchar(5), PdvApm_PluNvo varchar(5), PdvApm_Imp decimal(18,4));
CREATE TABLE PdvCor (PdvCor_Hor varchar(5), PdvCor_Cta varchar(10), PdvCor_Plu varchar(5), PdvCor_Can decimal(18,4),
 PdvCor_Emp varchar(5), PdvCor_Gte varchar(5));
CREATE TABLE PdvRed (PdvRed_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvRed_Hor varchar(5), PdvRed_Cta varchar(10),
 PdvRed_Plu varchar(5), PdvRed_Imp varchar(2), PdvRed_Alt varchar(2));
CREATE TABLE PdvTcr (PdvTcr_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvTcr_Ptr int, PdvTcr_Imp decimal(18,4));
CREATE TABLE PdvArq (PdvArq_Caj varchar(5), PdvArq_Imp decimal(18,4));
CREATE TABLE PdvCmc (PdvCmc_Cta varchar(10), PdvCmc_Des varchar(60));
CREATE TABLE PdvCmx (PdvCmx_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCmx_Cta varchar(10), PdvCmx_Des varchar(60));
CREATE TABLE PdvAut (PdvAut_Emp varchar(5), PdvAut_Des varchar(60));
CREATE TABLE PdvCtaTab (PdvCtaTab_Cta varchar(10), PdvCtaTab_Sta varchar(1));
CREATE TABLE PdvCtaTabX (PdvCtaTabX_Cta varchar(10), PdvCtaTabX_Sta varchar(1));
CREATE TABLE PdvCdxTab (PdvCdxTab_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvCdxTab_Cta varchar(10),
 PdvCdxTab_Plu varchar(5), PdvCdxTab_Can decimal(18,4));
CREATE TABLE PdvRep (PdvRep_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvRep_Cta varchar(10), PdvRep_Hor varchar(5));
CREATE TABLE PdvTkn (PdvTkn_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvTkn_Pos varchar(2), PdvTkn_Des varchar(60));
CREATE TABLE PdvImpTab (PdvImpTab_Imp varchar(2), PdvImpTab_Des varchar(250));
CREATE TABLE PdvReEnv (PdvReEnv_Con INTEGER PRIMARY KEY AUTOINCREMENT, PdvReEnv_Imp varchar(2),
 PdvReEnv_Des varchar(250));
CREATE VIEW vwCta AS SELECT PdvCta.PdvCta_Con AS aCon, PdvCta.PdvCta_Hor AS aHor, PdvCta.PdvCta_Fec AS aFec,
 PdvCta.PdvCta_Pos AS aPos, PdvCta.PdvCta_Cta AS aCta, PdvCta.PdvCta_Per AS aPer, PdvCta.PdvCta_Not AS aNot,
 PdvCta.PdvCta_Caj AS aCaj, PdvCta.PdvCta_Cla AS aCla, PdvCta.PdvCta_Cli AS aCli, PdvCta.PdvCta_Sub AS aSub,
 PdvCta.PdvCta_Iva AS aIva, PdvCta.PdvCta_Cre AS aCre, PdvCta.PdvCta_Cam AS aCam, PdvCta.PdvCta_Abr AS aAbr,
 PdvCta.PdvCta_Fol AS aFol, PdvCta.PdvCta_Loc AS aLoc, PdvCta.PdvCta_Hrc AS aHrc, PdvCta.PdvCta_Sta AS aStaCta,
 PdvEmp.PdvEmp_NomL AS aNomL, PdvEmp.PdvEmp_NomC AS aNomC, PdvEmp.PdvEmp_Sta AS aStaEmp, PdvCta.PdvCta_Env AS aEnv,
 PdvCta.PdvCta_NomCta AS aNomCta, '-' AS aMinEsp, PdvCta.PdvCta_NumImp AS aNumImp, PdvCta.PdvCta_TipVxt AS aTipVxt,
 PdvCta.PdvCta_StaAbi AS aStaAbi, PdvCta.PdvCta_FolTxt AS aFolTxt, PdvCta.PdvCta_Dia AS aDia, PdvCta.PdvCta_Pro AS aPro,
 PdvCta.PdvCta_91 AS a91, PdvCta.PdvCta_92 AS a92, PdvCta.PdvCta_93 AS a93, PdvCta.PdvCta_94 AS a94,
 PdvCta.PdvCta_95 AS a95, PdvCta.PdvCta_96 AS a96, PdvCta.PdvCta_97 AS a97, PdvCta.PdvCta_98 AS a98,
 PdvCta.PdvCta_99 AS a99, PdvCta.PdvCta_Sub + PdvCta.PdvCta_Iva AS aVtaTot,
 PdvCta.PdvCta_Sub + PdvCta.PdvCta_Iva - PdvCta.PdvCta_94 AS aVtaNet, PdvCta.PdvCta_91 + PdvCta.PdvCta_Cam AS aEfeNet,
 PdvCta.PdvCta_Tip AS aTip, PdvTpo.PdvTpo_Des AS aDesTip, PdvCta.PdvCta_Hom AS aHom,
 PdvCta.PdvCta_Per - PdvCta.PdvCta_Hom AS aMuj, PdvCta.PdvCta_Fwd AS aFwd, PdvCta.PdvCta_Nota AS aNota,
 PdvCta.PdvCta_StaEsEfe AS aStaEsEfe, PdvCta.PdvCta_NumPro AS aNumPro, PdvCta.PdvCta_SubCalc AS aSubCalc,
 PdvCta.PdvCta_IvaCalc AS aIvaCalc, PdvCta.PdvCta_StaWeb AS aStaWeb, PdvCta.PdvCta_FecImp AS aFecImp,
 PdvCta.PdvCta_TarCer AS aTarCer, PdvCta.PdvCta_SalCer AS aSalCer, PdvCta.PdvCta_PagCer AS aPagCer,
 PdvCta.PdvCta_TarPun AS aTarPun, PdvCta.PdvCta_SalPun AS aSalPun, PdvCta.PdvCta_StaMan AS aStaMan, '-' AS aHorTot
 FROM PdvCta LEFT OUTER JOIN PdvTpo ON PdvCta.PdvCta_Tip = PdvTpo.PdvTpo_Cve
 LEFT OUTER JOIN PdvEmp ON PdvCta.PdvCta_Abr = PdvEmp.PdvEmp_Cve;
CREATE VIEW vwCdx AS SELECT PdvCdx_Con AS aCve, PdvCdx_Ptr AS aPtr, PdvCdx_Cta AS aCta, PdvCdx_Pos AS aPos,
 PdvCdx_Hor AS aHor, PdvCdx_Plu AS aPlu, PdvCdx_NomL AS aNomPluL, PdvCdx_NomC AS aNomPluC, PdvPlu_Vec AS aVecPlu,
 PdvCdx_Can AS aCan, PdvCdx_Uni AS aUni, PdvCdx_Sub AS aSub, PdvCdx_Iva AS aIva, PdvCdx_DscCalc AS aDscCalc,
 PdvCdx_TabIva AS aTabIva, PdvCdx_Vod AS aVod, PdvCdx_Mod AS aMod, PdvCdx_Fwd AS aFwdCdx, PdvCdx_HorCanc AS aHorCanc,
 PdvCdx_Abr AS aAbr, PdvEmp_NomL AS aNomEmpL, PdvEmp_NomC AS aNomEmpC, PdvCdx_Ord AS aOrd, PdvCdx_Sku AS aSku,
 PdvPlu_Pre9 AS aPre9, PdvPlu_StaCms AS aStaCms, PdvCdx_StaCort AS aStaCort, PdvCdx_StaAbi AS aStaAbi,
 PdvCta_FolTxt AS aFolTxt, PdvCta_Fwd AS aFwd, PdvCta_Tip AS aTip
 FROM PdvCdx LEFT OUTER JOIN PdvCta ON PdvCdx_Ptr = PdvCta_Con LEFT OUTER JOIN PdvPlu ON PdvCdx_Plu = PdvPlu_Cve
 LEFT OUTER JOIN PdvEmp ON PdvCdx_Abr = PdvEmp_Cve;
CREATE VIEW vwPag AS SELECT PdvPag_Con AS aCon, PdvPag_Ptr AS aPtr, PdvPag_Hor AS aHor, PdvPag_Cta AS aCta,
 PdvPag_Pos AS aPos, PdvPag_Plu AS aPlu, PdvPlu_NomL AS aNomL, PdvPag_Imp AS aImp, PdvPag_Imp AS aExt,
 PdvPag_Tca AS aTca, PdvPag_Pro AS aPro, PdvPag_Abr AS aAbr, PdvPag_Ord AS aOrd, PdvCta_FolTxt AS aFolTxt
 FROM PdvPag LEFT OUTER JOIN PdvPlu ON PdvPag_Plu = PdvPlu_Cve LEFT OUTER JOIN PdvCta ON PdvPag_Ptr = PdvCta_Con;
CREATE VIEW vwPos AS SELECT PdvPos_Cve AS aCve, PdvPos_Des AS aDes, PdvPos_Loc AS aLoc, PdvPos_Sta AS aSta,
 PdvPos_Ip AS aIp, PdvPos_Vec AS aVec, PdvPos_Imp1 AS aImp1, PdvPos_Imp2 AS aImp2, PdvPos_ImpCta AS aImpCta,
 PdvPos_ImpNot AS aImpNot, PdvPos_ForCta AS aForCta, PdvPos_ForNot AS aForNot FROM PdvPos;
CREATE VIEW vwEmp AS SELECT PdvEmp_Cve AS aCve, PdvEmp_NomL AS aNomL, PdvEmp_NomC AS aNomC, PdvEmp_Aut AS aAut,
 PdvEmp_Sta AS aSta, PdvEmp_Turno AS aTur, PdvEmp_Vec AS aVec, PdvEmp_Email AS aEmail FROM PdvEmp;
CREATE VIEW vwEys AS SELECT PdvEys_Con AS aCon, PdvEys_Cve AS aCve, PdvEmp_NomL AS aNomL, PdvEys_FecE AS aFecE,
 PdvEys_HorE AS aHorE, PdvEys_FecS AS aFecS, PdvEys_HorS AS aHorS, PdvEys_Trab AS aTrab
 FROM PdvEys LEFT OUTER JOIN PdvEmp ON PdvEys_Cve = PdvEmp_Cve;
CREATE VIEW vwImp AS SELECT PdvImp_Cve AS aCve, PdvImp_Des AS aDes, PdvImp_Alt AS aAlt, PdvImp_Env AS aEnv FROM PdvImp;
CREATE VIEW vwTip AS SELECT PdvTip_Cve AS aCve, PdvTip_Des AS aDes, 0.00 AS aCan, 0.00 AS aSub, 0.00 AS aPor
 FROM PdvTip ORDER BY PdvTip_Cve;
CREATE VIEW vwCla AS SELECT PdvTip_Cve AS aCve, PdvTip_Des AS aDes, 0.00 AS aSub FROM PdvTip ORDER BY PdvTip_Cve;
CREATE VIEW vwTpo AS SELECT PdvTpo_Cve AS aCve, PdvTpo_Des AS aDes, 0.00 AS aCan, 0.00 AS aSub, 0.00 AS aPor
 FROM PdvTpo ORDER BY PdvTpo_Cve;
CREATE VIEW vwHor AS WITH RECURSIVE h(n) AS (SELECT 0 UNION ALL SELECT n + 1 FROM h WHERE n < 23)
 SELECT substr('0' || n, -2) AS aCve, substr('0' || n, -2) || ':00' AS aDes, 0.00 AS aCan, 0.00 AS aSub, 0.00 AS aPor
 FROM h;
CREATE VIEW vwMca AS SELECT PdvCdx_Con AS aCve, PdvCdx_Cta AS aCta, PdvCdx_Hor AS aHor, PdvCdx_Plu AS aPlu,
 PdvCdx_NomL AS aDes, PdvCdx_Can AS aCan, PdvCdx_Abr AS aAbr FROM PdvCdx WHERE substr(PdvCdx_Plu, 1, 3) = '889';
CREATE VIEW vwTfc AS SELECT PdvTfc_Hrt AS aHrt, PdvTfc_Gte AS aGte, PdvTfc_Ct1 AS aCt1, PdvTfc_Me1 AS aMe1,
 PdvTfc_Ct2 AS aCt2, PdvTfc_Me2 AS aMe2, PdvTfc_Pos AS aPos, PdvTfc_Loc AS aLoc, PdvTfc_Tip AS aTip FROM PdvTfc;
CREATE VIEW vwTfp AS SELECT PdvTfp.PdvTfp_Hrt AS aHrt, PdvTfp.PdvTfp_Gte AS aGte, PdvTfp.PdvTfp_Plu AS aPlu,
 PdvPlu.PdvPlu_NomL AS aNomL, PdvPlu.PdvPlu_NomC AS aNomC, PdvTfp.PdvTfp_Ct1 AS aCt1, PdvTfp.PdvTfp_Me1 AS aMe1,
 PdvTfp.PdvTfp_Ct2 AS aCt2, PdvTfp.PdvTfp_Me2 AS aMe2, PdvTfp.PdvTfp_Pos AS aPos, PdvTfp.PdvTfp_Loc AS aLoc,
 PdvTfp.PdvTfp_Tip AS aTip, PdvTfp.PdvTfp_Can AS aCan, PdvTfp.PdvTfp_Ext AS aExt, PdvPlu.PdvPlu_Vec AS aVec,
 PdvTfp.PdvTfp_Plu AS aCve, PdvPlu.PdvPlu_NomL AS aDes FROM PdvTfp INNER JOIN PdvPlu ON PdvTfp.PdvTfp_Plu = PdvPlu.PdvPlu_Cve;
CREATE VIEW vwNotSep AS SELECT PdvNot_Con AS aCon, PdvNot_Cta AS aCta, PdvNot_Not AS aNot, PdvNot_Hor AS aHor,
 PdvNot_Emp AS aEmp, PdvEmp_NomL AS aNomL FROM PdvNot LEFT OUTER JOIN PdvEmp ON PdvNot_Emp = PdvEmp_Cve;
CREATE VIEW vwPsn AS SELECT PdvPsn_Con AS aCon, PdvPsn_Cta AS aCta, PdvPsn_Not AS aNot, PdvPsn_Plu AS aPlu,
 PdvPlu_NomL AS aNomL, PdvPsn_Can AS aCan FROM PdvPsn LEFT OUTER JOIN PdvPlu ON PdvPsn_Plu = PdvPlu_Cve;
CREATE VIEW vwCtaCer AS SELECT PdvCtaCer_Con AS aCon, PdvCtaCer_Hor AS aHor, PdvCtaCer_Fec AS aFec, PdvCtaCer_Pos AS aPos,
 PdvCtaCer_Cta AS aCta, PdvCtaCer_Abr AS aAbr, PdvCtaCer_Caj AS aCaj, PdvCtaCer_FolTxt AS aFolTxt, PdvCtaCer_Sub AS aSub,
 PdvCtaCer_Iva AS aIva, PdvCtaCer_Sub + PdvCtaCer_Iva AS aVtaTot FROM PdvCtaCer;
CREATE VIEW vwApm AS SELECT PdvApm_Cta AS aCta, PdvApm_FolTxt AS aFolTxt, PdvApm_Hor AS aHor, PdvApm_Emp AS aEmp,
 PdvApm_PluAnt AS aPluAnt, PdvApm_PluNvo AS aPluNvo, PdvApm_Imp AS aImp FROM PdvApm;
CREATE VIEW vwCor AS SELECT PdvCor_Hor AS aHor, PdvCor_Cta AS aCta, PdvCor_Plu AS aPlu, PdvPlu_NomL AS aNomL,
 PdvCor_Can AS aCan, PdvCor_Emp AS aEmp, PdvCor_Gte AS aGte FROM PdvCor LEFT OUTER JOIN PdvPlu ON PdvCor_Plu = PdvPlu_Cve;
CREATE VIEW vwRed AS SELECT PdvRed_Con AS aCon, PdvRed_Hor AS aHor, PdvRed_Cta AS aCta, PdvRed_Plu AS aPlu,
 PdvRed_Imp AS aImp, PdvRed_Alt AS aAlt FROM PdvRed;
CREATE VIEW vwRotMes AS SELECT PdvCta_Cta AS aCta, COUNT(PdvCta_Con) AS aCan FROM PdvCta GROUP BY PdvCta_Cta;
CREATE VIEW vwPro AS SELECT PdvCta_NumPro AS aCve, PdvEmp_NomL AS aDes, PdvEmp_Vec AS aVecEmp, 0.00 AS aCan,
 SUM(PdvCta_Sub) AS aSub, 0.00 AS aPor FROM PdvCta INNER JOIN PdvEmp ON PdvCta_NumPro = PdvEmp_Cve
 WHERE PdvCta_StaAbi = '1' GROUP BY PdvCta_NumPro, PdvEmp_NomL, PdvEmp_Vec;
CREATE VIEW vwBonPlu AS SELECT PdvCdx_Abr AS aNumVen, PdvEmp_NomL AS NomVenL, PdvCdx_Plu AS aPlu, PdvCdx_NomL AS aNomL,
 PdvCdx_Can AS aCan, PdvCdx_Sub AS aSub, PdvCdx_Can * PdvPlu_Pre9 AS aBon, PdvCdx_StaCort AS aStaCort
 FROM PdvCdx INNER JOIN PdvPlu ON PdvCdx_Plu = PdvPlu_Cve LEFT OUTER JOIN PdvEmp ON PdvCdx_Abr = PdvEmp_Cve
 WHERE NOT PdvCdx_Vod = 'V' AND PdvPlu_Pre9 <> 0;
CREATE VIEW vwBonR AS SELECT aNumVen, NomVenL, SUM(aCan) AS aCan, SUM(aSub) AS aSub, SUM(aBon) AS aBon, aStaCort
 FROM vwBonPlu GROUP BY aNumVen, NomVenL, aStaCort;
CREATE VIEW vwMsg AS SELECT PdvMsg_Pos AS aPos, PdvMsg_Lin AS aLin, PdvMsg_Des AS aDes FROM PdvMsg;
CREATE VIEW vwCodBar AS SELECT PdvCodBar_Cve AS aCve, PdvCodBar_Img AS aCodBar FROM PdvCodBar;
CREATE VIEW vwProSug AS SELECT '' AS aDes, '' AS aTot;
CREATE VIEW vwCliGrl AS SELECT '' AS aDes;
CREATE VIEW vwTarjCre AS SELECT '' AS aDes;
CREATE VIEW vwSalCert AS SELECT '' AS aDes;
CREATE VIEW vwSalPun AS SELECT '' AS aDes;
INSERT INTO PdvPrm (PdvPrm_Cve, PdvPrm_Tc, PdvPrm_VecPdv, PdvPrm_SvrSmtp, PdvPrm_SegSmtp, PdvPrm_PtoSmtp, PdvPrm_DeEmi,
 PdvPrm_CtaAut, PdvPrm_VecSup, PdvPrm_HorCie, PdvPrm_StaFecVta, PdvPrm_Min1, PdvPrm_Min2, PdvPrm_CmsGrl, PdvPrm_Suc,
 PdvPrm_Hor1, PdvPrm_Hor2, PdvPrm_AutPdv, PdvPrm_DiaBak, PdvPrm_VtaUltDia, PdvPrm_VtaUltSem, PdvPrm_VtaUltMes,
 PdvPrm_VtaUltAno, PdvPrm_MaxPer, PdvPrm_VtaUltAno2, PdvPrm_VtaUltAno3, PdvPrm_VtaUltAno4)
 VALUES ('0001', 1, '0000010011100000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000',
 '127.0.0.1', '1', '2525', 'svrpdv@localhost', 1000, '44444444', '23:00', '0', 60, 120, 0, '000', '00:00', '24:00',
 '00000000000000000000000000000000000000000000000000', 10, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO PdvDat (PdvDat_Cve) VALUES ('0001');
INSERT INTO PdvFol (PdvFol_Cve, PdvFol_FolCta, PdvFol_FolSat) VALUES ('0001', 1000, 0);
INSERT INTO PdvVersion (PdvVersion_Vec) VALUES ('0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000');
