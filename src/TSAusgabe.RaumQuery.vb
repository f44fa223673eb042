Option Strict Off
Option Explicit On
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports FastColoredTextBoxNS
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms


Partial Public Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the room list query with one row per occupant of each room, and the room-level
    ''' columns repeated on each of those rows. ORDER BY RKV_ID keeps a room's rows adjacent, which
    ''' the grouping methods below need when they read PersCnt rows from a start index. PERSCNT
    ''' comes from its own subquery, not from the number of rows returned. The department and
    ''' T_OBJEKT joins both key on the first ten characters of RKV_ID. The final WHERE drops rows
    ''' whose matched DB person has APFREI other than 0, and keeps rooms with no match at all.
    ''' </summary>
    Private Function GetSQLRaumListVers() As String


        ' Template markers (@rkvids, @dversid, @gvers, @flnormID, @flVersID, @externe, @perstype,
        ' @exraump, @WHEREABT) are plain text that FillRaumDataTable fills with String.Replace;
        ' @rkvids and @dversid occur several times. @externe sits inside the PERSCNT CASE,
        ' @perstype forms a whole WHERE condition, and @exraump and @WHEREABT are appended
        ' conditions. The BER_ID 1 T_FM_BELEGFLAECHE subquery keeps one row per room, the one with
        ' the first T_FM_ABTEILUNG.NAME. KSTRAUM lists are '|'-terminated via FOR XML PATH('').
        ' KST1 to KST6 rank a room's KOSTEN_ID values by occupant rows, with ties broken by
        ' KOSTEN_ID.
        GetSQLRaumListVers = "" _
        & "SELECT  T_RAUM_PERSCNT.RKV_ID, T_RAUM_PERSCNT.PERSCNT, " & vbNewLine _
        & "T_RAUM_P.RAUMNR, T_RAUM_P.PNAME, T_RAUM_P.PNR, --T_RAUM_P.ABTEILUNG, " & vbNewLine _
        & "T_RAUM_P.ORGBEZ, T_RAUM_P.ORGBEZZ, isnull(T_RAUM_P.AKGRK,'') as AKGRK ," & vbNewLine _
        & "isnull(T_RAUM_P.AKGRL,'') as AKGRL, isnull(T_RAUM_P.ATITK,'') as ATITK, isnull(T_RAUM_P.ATITL,'') as ATITL, T_RAUM_P.IDENT, T_RAUM_P.VNAM, T_RAUM_P.FNAM, T_RAUM_P.BTITK, T_RAUM_P.BTITL, T_RAUM_P.AKGR2K,T_RAUM_P.AKGR2L," & vbNewLine _
        & "T_RAUM_P.FTITK, T_RAUM_P.FTITL, T_RAUM_P.GESCHL," & vbNewLine _
        & "T_RAUM_P.UABTEILUNG, T_RAUM_P.BEMERKUNG," & vbNewLine _
        & "t_fm_belegflaeche.BELEG_ID,t_fm_belegflaeche.abt_id as gbabtid," & vbNewLine _
        & "t_fm_abteilung.name_kurz as abteilung,t_fm_abteilung.direktion,t_fm_abteilung.id as dbabtid," & vbNewLine _
        & "QRR_RAUM.NUTZUNG, QRR_RAUM.TUERSNR, QRR_RAUM.RAUMBUCHNUMMER,elemuid.ITEM_UID,T_FM_RAUM_BT.BAUTEIL AS BTTEXT," & vbNewLine _
        & "rbez.BEZ as RBEZL,rbez.BEZ2 as RBEZL2,rbez.BEZ3 as RBEZL3,rbez.BEZ4 as RBEZL4,rbez.BEZ5 as RBEZL5,lu.VALUE_STR as RCOLOR,lu.NAME as RCOLOR_NAME," & vbNewLine _
        & "obj.BEZ as OBJBEZ,fmsex.[image] as persimg,PivotKST.*" & vbNewLine _
        & ",kst1.BEREICH as KSTBEREICH1,kst2.BEREICH as KSTBEREICH2" & vbNewLine _
        & ",(select kosten_id+ '|' as [text()] from T_FM_BELEGKOSTEN Belkost" & vbNewLine _
        & "	inner Join  T_FM_VERSION BelVers on Belkost.vers_id = BelVers.ID And BelVers.Bestand <> 0 And BelVers.BER_ID = 4" & vbNewLine _
        & "	where Belkost.RKV_ID = T_RAUM_PERSCNT.RKV_ID FOR XML path(''))  as KSTRAUM" & vbNewLine _
        & ",(select convert(nvarchar(max),bereich)+ '|' as [text()] from T_FM_BELEGKOSTEN Belkost" & vbNewLine _
        & "inner Join  T_FM_VERSION BelVers on Belkost.vers_id = BelVers.ID And BelVers.Bestand <> 0 And BelVers.BER_ID = 4" & vbNewLine _
        & "inner Join t_kosten on t_kosten.id = Belkost.KOSTEN_ID" & vbNewLine _
        & "where Belkost.RKV_ID = T_RAUM_PERSCNT.RKV_ID FOR XML path(''))  as KSTRAUM_BEREICH" & vbNewLine _
        & ",(select distinct pers.FNAM+ ',' as [text()] from T_FMS_PERSON_VIRTUELLE virt" & vbNewLine _
        & "left join T_FMS_Person pers on pers.PNR = virt.RefPNR" & vbNewLine _
        & "where ZuwPNR = T_RAUM_P.PNR FOR XML path('') ) as VirtuellePerson" & vbNewLine _
        & ",T_FM_BELEGFLAECHEFM.flnutz_kat_eb4,abtdb.NAME_LANG as DBAbteilungLang,abtdb.Name_Kurz as DBAbteilungKurz,abtdb.Name as DBAbteilungName" & vbNewLine _
        & " FROM " & vbNewLine _
        & "(" & vbNewLine _
        & "	SELECT T_ITEMS_AREA.RKV_ID, " & vbNewLine _
        & "	Count(" & vbNewLine _
        & "		CASE " & vbNewLine _
        & "		--WHEN Left(T_FM_BELEGPERS.IDENT,3)='***'  OR Left(T_FM_BELEGPERS.PNR,1)='9'  THEN NULL" & vbNewLine _
        & "		@externe" & vbNewLine _
        & "		ELSE T_FM_BELEGPERS.IDENT" & vbNewLine _
        & "		END" & vbNewLine _
        & "	) AS PERSCNT " & vbNewLine _
        & "	--T_BELEG_DETAIL_RAUM.RAUM_ID" & vbNewLine _
        & "	FROM         " & vbNewLine _
        & "	T_ITEMS_AREA " & vbNewLine _
        & "	LEFT JOIN T_FM_BELEGPERS_RAUM ON T_ITEMS_AREA.RKV_ID = T_FM_BELEGPERS_RAUM.RKV_ID AND T_FM_BELEGPERS_RAUM.VERSION_ID in (@dversid)" & vbNewLine _
        & "	LEFT JOIN T_FM_BELEGPERS ON T_FM_BELEGPERS_RAUM.RAUMNR = T_FM_BELEGPERS.RAUMNR and T_FM_BELEGPERS_RAUM.version_id = T_FM_BELEGPERS.version_id" & vbNewLine _
        & "	WHERE     " & vbNewLine _
        & "	(T_ITEMS_AREA.GEWERK_ID = 49) AND (T_ITEMS_AREA.END_DATE IS NULL)" & vbNewLine _
        & "	--AND (T_FM_BELEGPERS.APFREI=0 OR T_FM_BELEGPERS.APFREI is null) " & vbNewLine _
        & "                AND T_ITEMS_AREA.RKV_ID in  (@rkvids)" & vbNewLine _
        & "	--AND T_ITEMS_AREA.RKV_ID in  (select rkv_id from t_items_area where rkv_id like '000077%' and end_date is null and gewerk_id=49)" & vbNewLine _
        & "	--and (T_FM_BELEGPERS_RAUM.version_id in (@dversid) or T_FM_BELEGPERS_RAUM.version_id is null)  and (t_fm_belegpers.version_id in (@dversid) or t_fm_belegpers.version_id is null	)" & vbNewLine _
        & "	GROUP BY T_ITEMS_AREA.RKV_ID" & vbNewLine _
        & "" & vbNewLine _
        & ") AS T_RAUM_PERSCNT " & vbNewLine _
        & "" & vbNewLine _
        & "LEFT JOIN " & vbNewLine _
        & "(" & vbNewLine _
        & "	SELECT T_ITEMS_AREA.RKV_ID,T_FM_BELEGPERS_RAUM.RAUMNR," & vbNewLine _
        & "	CASE " & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0 THEN NULL" & vbNewLine _
        & "		ELSE RTrim(T_FM_BELEGPERS.VNAM) + ' ' + RTrim(T_FM_BELEGPERS.FNAM)" & vbNewLine _
        & "	END AS PNAME," & vbNewLine _
        & "	CASE " & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.PNR" & vbNewLine _
        & "	END AS PNR," & vbNewLine _
        & "	T_FM_BELEGPERS.ABT_ID," & vbNewLine _
        & "--	CASE " & vbNewLine _
        & "--	WHEN Left(T_FM_BELEGPERS.IDENT,3)='***' THEN NULL" & vbNewLine _
        & "--	ELSE T_FM_BELEGPERS.ABTEILUNG" & vbNewLine _
        & "--	END AS ABTEILUNG," & vbNewLine _
        & "    CASE" & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.UABTEILUNG" & vbNewLine _
        & "	END AS UABTEILUNG," & vbNewLine _
        & "	CASE" & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.BEMERKUNG" & vbNewLine _
        & "	END AS BEMERKUNG," & vbNewLine _
        & "	T_FMS_Person.ORGBEZ, " & vbNewLine _
        & "	T_FMS_Person.ORGBEZZ, " & vbNewLine _
        & "	T_FMS_Person.AKGRK, " & vbNewLine _
        & "	T_FMS_Person.AKGRL, " & vbNewLine _
        & "	T_FMS_Person.ATITK, " & vbNewLine _
        & "	T_FMS_Person.ATITL," & vbNewLine _
        & "	T_FM_BELEGPERS.IDENT, " & vbNewLine _
        & "	T_FM_BELEGPERS.VNAM, " & vbNewLine _
        & "	T_FM_BELEGPERS.FNAM, " & vbNewLine _
        & "	T_FMS_Person.BTITK, " & vbNewLine _
        & "	T_FMS_Person.BTITL, " & vbNewLine _
        & "	T_FMS_Person.AKGR2K, " & vbNewLine _
        & "	T_FMS_Person.AKGR2L, " & vbNewLine _
        & "	T_FMS_Person.FTITK," & vbNewLine _
        & "	T_FMS_Person.FTITL," & vbNewLine _
        & "	T_FMS_Person.DVERNR," & vbNewLine _
        & "	T_FMS_Person.GESCHL" & vbNewLine _
        & "	FROM         " & vbNewLine _
        & "	T_ITEMS_AREA " & vbNewLine _
        & "	INNER JOIN (select * from t_fm_belegpers_raum where (T_FM_BELEGPERS_RAUM.version_id in (@dversid) or t_fm_belegpers_raum.version_id is null) and  T_FM_BELEGPERS_RAUM.rkv_ID IN (@rkvids) )  as T_FM_BELEGPERS_RAUM ON T_ITEMS_AREA.RKV_ID = T_FM_BELEGPERS_RAUM.rkv_ID  " & vbNewLine _
        & "	LEFT JOIN (select * from t_fm_belegpers where (t_fm_belegpers.version_id in (@dversid) or t_fm_belegpers.version_id is null)) as T_FM_BELEGPERS ON T_FM_BELEGPERS_RAUM.RAUMNR = T_FM_BELEGPERS.RAUMNR and T_FM_BELEGPERS_RAUM.version_id = T_FM_BELEGPERS.version_id " & vbNewLine _
        & "	LEFT JOIN (select * from t_fms_person where @perstype) as t_fms_person  ON (T_FM_BELEGPERS.PNR = T_FMS_Person.PNR) AND (T_FM_BELEGPERS.DVERNR = T_FMS_Person.DVERNR) " & vbNewLine _
        & "" & vbNewLine _
        & "	WHERE     " & vbNewLine _
        & "	(T_ITEMS_AREA.GEWERK_ID = 49) AND (T_ITEMS_AREA.END_DATE IS NULL) " & vbNewLine _
        & "	--AND T_ITEMS_AREA.RKV_ID in  (select rkv_id from t_items_area where rkv_id like '000077%' and end_date is null and gewerk_id=49)" & vbNewLine _
        & "	AND T_ITEMS_AREA.RKV_ID in  (@rkvids) " & vbNewLine _
        & "	--and (T_FM_BELEGPERS_RAUM.version_id in (@dversid) or T_FM_BELEGPERS_RAUM.version_id is null)  and (t_fm_belegpers.version_id in (@dversid) or t_fm_belegpers.version_id is null	)" & vbNewLine _
        & "	AND T_FM_BELEGPERS.APFREI=0 @exraump" & vbNewLine _
        & "	GROUP BY " & vbNewLine _
        & "	T_ITEMS_AREA.RKV_ID," & vbNewLine _
        & "	T_FM_BELEGPERS_RAUM.RAUMNR," & vbNewLine _
        & "	T_FM_BELEGPERS.APFREI," & vbNewLine _
        & "	T_FM_BELEGPERS.ABT_ID," & vbNewLine _
        & "	CASE " & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.PNR" & vbNewLine _
        & "	END," & vbNewLine _
        & "--	CASE " & vbNewLine _
        & "--	WHEN Left(T_FM_BELEGPERS.IDENT,3)='***' THEN NULL" & vbNewLine _
        & "--	ELSE T_FM_BELEGPERS.ABTEILUNG" & vbNewLine _
        & "--	END," & vbNewLine _
        & "                CASE" & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.UABTEILUNG" & vbNewLine _
        & "	END," & vbNewLine _
        & "	CASE" & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE T_FM_BELEGPERS.BEMERKUNG" & vbNewLine _
        & "	END," & vbNewLine _
        & "	T_FMS_Person.ORGBEZ, " & vbNewLine _
        & "	T_FMS_Person.ORGBEZZ, " & vbNewLine _
        & "	T_FMS_Person.AKGRK, " & vbNewLine _
        & "	T_FMS_Person.AKGRL, " & vbNewLine _
        & "	T_FMS_Person.ATITK, " & vbNewLine _
        & "	T_FMS_Person.ATITL," & vbNewLine _
        & "	T_FM_BELEGPERS.IDENT,  " & vbNewLine _
        & "	T_FM_BELEGPERS.VNAM, " & vbNewLine _
        & "	T_FM_BELEGPERS.FNAM, " & vbNewLine _
        & "	T_FMS_Person.BTITK, " & vbNewLine _
        & "	T_FMS_Person.BTITL, " & vbNewLine _
        & "	T_FMS_Person.AKGR2K, " & vbNewLine _
        & "	T_FMS_Person.AKGR2L, " & vbNewLine _
        & "	T_FMS_Person.FTITK," & vbNewLine _
        & "	T_FMS_Person.FTITL," & vbNewLine _
        & "	T_FMS_Person.DVERNR," & vbNewLine _
        & "	T_FMS_Person.GESCHL," & vbNewLine _
        & "	CASE " & vbNewLine _
        & "	WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "	ELSE RTrim(T_FMS_Person.VNAM) + ' ' + RTrim(T_FMS_Person.FNAM)" & vbNewLine _
        & "	END" & vbNewLine _
        & "" & vbNewLine _
        & "-- TK 20071030 durch klausel im Where ersetzt" & vbNewLine _
        & "--	HAVING " & vbNewLine _
        & "--		NOT (CASE " & vbNewLine _
        & "--		WHEN T_FM_BELEGPERS.APFREI  <> 0  THEN NULL" & vbNewLine _
        & "--		ELSE RTrim(T_FMS_Person.VNAM) + ' ' + RTrim(T_FMS_Person.FNAM)" & vbNewLine _
        & "--		END Is NULL)" & vbNewLine _
        & "" & vbNewLine _
        & ") AS T_RAUM_P " & vbNewLine _
        & "ON T_RAUM_PERSCNT.RKV_ID = T_RAUM_P.RKV_ID" & vbNewLine _
        & "" & vbNewLine _
        & "LEFT OUTER JOIN " & vbNewLine _
        & "(" & vbNewLine _
        & "SELECT T_FM_BELEGFLAECHE.RKV_ID, T_FM_ABTEILUNG.NAME AS BELEG_ID, T_FM_BELEGFLAECHE.BELEG_ID AS ABT_ID" & vbNewLine _
        & ",ROW_NUMBER() OVER (PARTITION BY T_FM_BELEGFLAECHE.RKV_ID order by T_FM_ABTEILUNG.NAME) rownum" & vbNewLine _
        & "From T_FM_BELEGFLAECHE" & vbNewLine _
        & "LEFT Join T_FM_ABTEILUNG On T_FM_BELEGFLAECHE.BELEG_ID = T_FM_ABTEILUNG.ID" & vbNewLine _
        & "Where T_FM_BELEGFLAECHE.VERS_ID In (@gvers) And T_FM_BELEGFLAECHE.BER_ID = 1 And T_FM_BELEGFLAECHE.beleg_id <> -1" & vbNewLine _
        & ") As T_FM_BELEGFLAECHE On T_RAUM_PERSCNT.RKV_ID = T_FM_BELEGFLAECHE.RKV_ID  And T_FM_BELEGFLAECHE.rownum = 1" & vbNewLine _
        & "" & vbNewLine _
        & "" & vbNewLine _
        & "" & vbNewLine _
        & "--flächenmanagement" & vbNewLine _
        & "LEFT OUTER JOIN " & vbNewLine _
        & "(" & vbNewLine _
        & "Select T_FM_BELEGFLAECHE.RKV_ID, T_FM_BELEGFLAECHE.BELEG_ID , nutz.flnutz_kat_eb4" & vbNewLine _
        & "FROM T_FM_BELEGFLAECHE" & vbNewLine _
        & "LEFT JOIN T_FM_ABTEILUNG On T_FM_BELEGFLAECHE.BELEG_ID = T_FM_ABTEILUNG.ID" & vbNewLine _
        & "left join T_FLNUTZ nutz On nutz.FLNUTZ_ID = T_FM_BELEGFLAECHE.BELEG_ID And FLNORM_ID = @flnormID" & vbNewLine _
        & "WHERE T_FM_BELEGFLAECHE.VERS_ID In (@flVersID) And T_FM_BELEGFLAECHE.BER_ID = 3 And T_FM_BELEGFLAECHE.beleg_id <> -1" & vbNewLine _
        & ") As T_FM_BELEGFLAECHEFM On T_RAUM_PERSCNT.RKV_ID = T_FM_BELEGFLAECHEFM.RKV_ID" & vbNewLine _
        & "" & vbNewLine _
        & "" & vbNewLine _
        & "" & vbNewLine _
        & "LEFT JOIN T_fm_BELEGPERS_RAUM As DBR " & vbNewLine _
        & "	On T_RAUM_PERSCNT.RKV_ID = DBR.rkv_id And DBR.VERSION_ID In (@dversid)" & vbNewLine _
        & "	" & vbNewLine _
        & "LEFT JOIN T_fm_BELEGpers As DB On DBR.RAUMNR=DB.RAUMNR And dbr.version_id = db.version_id " & vbNewLine _
        & "  And db.pnr = T_RAUM_P.pnr  And db.dvernr = T_RAUM_P.dvernr" & vbNewLine _
        & "" & vbNewLine _
        & "left join t_fm_abteilung On  Case When T_FM_BELEGFLAECHE.ABT_ID Is NULL Then DB.ABT_id Else T_FM_BELEGFLAECHE.ABT_ID End = t_fm_abteilung.id" & vbNewLine _
        & "	And Left(T_RAUM_PERSCNT.RKV_ID,10) = t_fm_abteilung.rkv_id" & vbNewLine _
        & "" & vbNewLine _
        & "left join t_fm_abteilung abtdb On DB.ABT_id = abtdb.id" & vbNewLine _
        & "" & vbNewLine _
        & "LEFT JOIN T_FM_RAUM_BT On T_RAUM_PERSCNT.RKV_ID = T_FM_RAUM_BT.RKV_ID" & vbNewLine _
        & "left join t_fm_raum_bez As rbez On T_RAUM_PERSCNT.RKV_ID = rbez.RKV_ID" & vbNewLine _
        & "left join T_FM_LOOKUP As lu On rbez.COLOR_ID = lu.ID" & vbNewLine _
        & "left join T_FMS_PERSON_EXTENDED As fmsex On db.pnr = fmsex.pnr And db.dvernr = fmsex.dvernr" & vbNewLine _
        & "INNER JOIN QRR_RAUM On T_RAUM_PERSCNT.RKV_ID = QRR_RAUM.RKV_ID" & vbNewLine _
        & "LEFT JOIN [RKV].[T_ITEMS_ELEMENT_UID] elemuid On QRR_RAUM.RKV_ID=elemuid.RKV_ID And elemuid.GEOM_TYPE='A' and elemuid.GEWERK_ID=49" & vbNewLine _
        & "LEFT JOIN T_OBJEKT as obj on Left(T_RAUM_PERSCNT.RKV_ID,10) = obj.LIEGID + '-' + obj.OBJID" & vbNewLine _
        & "left join " & vbNewLine _
        & "(" & vbNewLine _
        & "select RKV_ID,[1] as KST1,[2] as KST2,[3] as KST3,[4] as KST4,[5] as KST5,[6] as KST6" & vbNewLine _
        & "from" & vbNewLine _
        & "(" & vbNewLine _
        & "	select dbkst.RKV_ID,KOSTEN_ID, ROW_NUMBER() over (partition by RKV_ID order by KOSTEN_CNT DESC,KOSTEN_ID) AS KOSTEN_CNT_RANK" & vbNewLine _
        & "	FROM" & vbNewLine _
        & "	(" & vbNewLine _
        & "		select dbr.RKV_ID,db.KOSTEN_ID,COUNT(db.KOSTEN_ID) as KOSTEN_CNT from T_FM_BELEGPERS db" & vbNewLine _
        & "		inner join T_FM_BELEGPERS_RAUM dbr on db.RAUMNR = dbr.RAUMNR and db.VERSION_ID = dbr.VERSION_ID" & vbNewLine _
        & "		inner join T_FM_VERSION v on db.VERSION_ID = v.ID and v.Bestand <> 0" & vbNewLine _
        & "		where db.APFREI=0" & vbNewLine _
        & "		group by dbr.RKV_ID,db.KOSTEN_ID" & vbNewLine _
        & "	) as dbkst" & vbNewLine _
        & "	" & vbNewLine _
        & ") as dbkstrank" & vbNewLine _
        & "PIVOT" & vbNewLine _
        & "(" & vbNewLine _
        & "	MAX(KOSTEN_ID)" & vbNewLine _
        & "	FOR KOSTEN_CNT_RANK in ([1],[2],[3],[4],[5],[6])" & vbNewLine _
        & ") as kstpvt" & vbNewLine _
        & ") PivotKST on PivotKST.RKV_ID = T_RAUM_PERSCNT.RKV_ID" & vbNewLine _
        & "left join t_kosten kst1 on kst1.id = PivotKST.KST1" & vbNewLine _
        & "Left join t_kosten kst2 on kst2.id = PivotKST.KST2" & vbNewLine _
        & "" & vbNewLine _
        & "WHERE ( db.apfrei=0 or db.apfrei is null) --(dbr.version_id in (@dversid) or dbr.version_id is null)" & vbNewLine _
        & "" & vbNewLine _
        & "" & vbNewLine _
        & "@WHEREABT" & vbNewLine _
        & "ORDER BY T_RAUM_PERSCNT.RKV_ID, T_RAUM_P.FNAM,T_RAUM_P.VNAM" & vbNewLine


    End Function


    ''' <summary>
    ''' Returns the distinct, non-empty, trimmed UABTEILUNG values of PersCnt rows starting at
    ''' tRowIndex, joined with ", ". A PersCnt of zero or less gives an empty string, and rows past
    ''' the end of the table are skipped.
    ''' </summary>
    Private Function GroupUAbts(ByVal dt As DataTable, ByVal tRowIndex As Integer, ByVal PersCnt As Integer) As String
        ' FillRaumDataTable passes the index of an output row's first occupant row together with
        ' its NamesInRow, so the text covers exactly the people on that output row.
        Try
            ' Holds the joined result and stays empty when no row in the window has a value.
            Dim s As String = String.Empty
            ' Used as a set of names already seen, with the same text as key and value.
            Dim distinctValues As New Specialized.StringDictionary

            ' For example, tRowIndex 4 and PersCnt 3 read rows 4, 5 and 6.
            For i As Integer = 0 To PersCnt - 1
                ' A window that runs past the last row simply reads fewer rows.
                If tRowIndex + i < dt.Rows.Count Then
                    ' A DBNull value turns into an empty string through ToString and is then
                    ' skipped like blank text.
                    Dim A As String = Trim(dt.Rows(tRowIndex + i)("UABTEILUNG").ToString())
                    If A <> String.Empty Then
                        ' StringDictionary keys are case-insensitive, so "IT" and "it" count once,
                        ' and the spelling seen first is kept.
                        If Not distinctValues.ContainsKey(A) Then
                            ' StringDictionary stores keys in lower case, so the value is what
                            ' keeps the original spelling for the output.
                            distinctValues.Add(A, A)
                        End If
                    End If
                End If
            Next
            ' StringDictionary does not keep insertion order, so the joined names can come out in
            ' a different order than the rows.
            For Each str As String In distinctValues.Values
                ' The two names "IT" and "Einkauf" give "IT, Einkauf, " here, in either order,
                ' before the trim.
                s &= str & ", "
            Next
            ' Strips the final ", ". A last value that itself ends in commas loses them too: a
            ' single "Sales," becomes "Sales".
            s = s.TrimEnd(" ").TrimEnd(",")
            ' An empty string here means that no person in the window has a value in UABTEILUNG.
            Return s
        Catch ex As Exception
            ' Any error yields an empty text instead of reaching the caller.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Collects the distinct BEMERKUNG values of the same rows and spreads them over drRaum's
    ''' remark fields. drRaum's table must already have BEMERKUNG_1 to BEMERKUNG_4; the
    ''' BEMERKUNG_FIX_n columns are created here as needed.
    ''' </summary>
    Private Sub GroupSplitBemerkung(ByVal dt As DataTable, ByVal tRowIndex As Integer, ByVal PersCnt As Integer, ByVal drRaum As DataRow)
        ' Uses the same row window as GroupUAbts: PersCnt rows from tRowIndex, stopping at the end
        ' of the table.
        Try
            ' Collects the distinct remarks joined with ';' before they are split into fields.
            Dim s As String = String.Empty
            ' A case-insensitive set of remarks already seen; the value keeps the first spelling.
            Dim distinctValues As New Specialized.StringDictionary

            ' With PersCnt 0 no row is read, the split below gives no parts, and drRaum is not
            ' changed.
            For i As Integer = 0 To PersCnt - 1
                If tRowIndex + i < dt.Rows.Count Then
                    ' Null remarks become empty strings and are skipped.
                    Dim A As String = Trim(dt.Rows(tRowIndex + i)("BEMERKUNG").ToString())
                    If A <> String.Empty Then
                        If Not distinctValues.ContainsKey(A) Then
                            distinctValues.Add(A, A)
                        End If
                    End If
                End If
            Next
            For Each str As String In distinctValues.Values
                ' The remarks "a" and "b" give "a;b;" here.
                s &= str & ";"
            Next
            ' The trailing ';' is removed, so "a;b;" becomes "a;b".
            s = s.TrimEnd(" ").TrimEnd(";")

            ' Splitting on ';' again also splits a remark that contains ';' itself, so there can
            ' be more parts than distinct remarks. Empty pieces are dropped.
            Dim arrbemerkung As String() = s.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

            ' Parts fill the fields from BEMERKUNG_4 upward, so the last part always lands in
            ' BEMERKUNG_4. Three parts go to BEMERKUNG_2 to BEMERKUNG_4, and BEMERKUNG_1 keeps its
            ' previous value. With five or more parts, none of the four fields is set.
            Select Case arrbemerkung.Length
                Case 1
                    drRaum("BEMERKUNG_4") = arrbemerkung(0)
                Case 2
                    drRaum("BEMERKUNG_3") = arrbemerkung(0)
                    drRaum("BEMERKUNG_4") = arrbemerkung(1)
                Case 3
                    drRaum("BEMERKUNG_2") = arrbemerkung(0)
                    drRaum("BEMERKUNG_3") = arrbemerkung(1)
                    drRaum("BEMERKUNG_4") = arrbemerkung(2)
                ' Only exactly four parts write BEMERKUNG_1.
                Case 4
                    drRaum("BEMERKUNG_1") = arrbemerkung(0)
                    drRaum("BEMERKUNG_2") = arrbemerkung(1)
                    drRaum("BEMERKUNG_3") = arrbemerkung(2)
                    drRaum("BEMERKUNG_4") = arrbemerkung(3)
            End Select

            ' BEMERKUNG_FIX_1 onward take the parts in order, with no upper limit. A column added
            ' here belongs to the whole table, so other rows hold DBNull in it until they are
            ' filled.
            For index As Integer = 1 To arrbemerkung.Length
                ' For index 1 the name is "BEMERKUNG_FIX_1"; the concatenation turns the Integer
                ' into text.
                Dim ColumnNamstr As String = "BEMERKUNG_FIX_" & index
                ' Adding a column name that already exists would throw, so each name is added only
                ' once for the whole table.
                If Not drRaum.Table.Columns.Contains(ColumnNamstr) Then
                    drRaum.Table.Columns.Add(ColumnNamstr, GetType(String))
                End If
                ' The array is zero-based while the column numbers start at 1.
                drRaum.Item(ColumnNamstr) = arrbemerkung(index - 1)
            Next

        Catch ex As Exception
            ' Errors are logged and not rethrown; fields assigned before the error keep their new
            ' values.
            TORTERIO.LogHandler.LogError(GetType(TSAusgabe), "GroupSplitBemerkung", ex)
        End Try
    End Sub


End Class
