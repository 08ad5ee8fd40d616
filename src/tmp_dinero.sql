-- Local cash table (SQLite, <home>/<login name>/caja.s3db), read by Form1.tmpCaja.
create table tmp_dinero (
  operacion text, concepto text, capital numeric, interes numeric, almacenaje numeric,
  int_mor numeric, alm_mor numeric, penalizacion numeric, comision numeric, iva numeric,
  usuario text, fecha date, hora time, contrato text, prenda text, referencia text,
  tipo text, red text
);
