-- Sample report of the report engine stand-in (FReports): the doors of the selected rooms.
-- @selrkvids is replaced by the quoted room ids ('a','b').
select t.tuer_id as "TUER_ID", t.bez as "BEZ", t.rkv_id as "RKV_ID", r.tuersnr as "TUERSNR", r.nutzung as "NUTZUNG"
from t_fm_tuer t left join qrr_raum r on r.rkv_id = t.rkv_id
where t.rkv_id in (@selrkvids)
order by t.rkv_id, t.tuer_id
