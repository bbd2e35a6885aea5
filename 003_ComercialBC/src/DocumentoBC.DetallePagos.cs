/*
 * Converts rows of ADO.NET DataTables into the document object model used by DocumentoBC. Each
 * detail row becomes one Documento_D, each payment row becomes one Documento_P, and a single
 * Documento_P can also be built from one summary row as a service payment. None of the three
 * methods lets an exception escape. Each stops at the first failure, puts its message in the out
 * parameter Msg and returns whatever list it had built so far, so callers must test Msg for
 * emptiness rather than trust the list count. Blank cells, including DBNull whose ToString is
 * empty, become 0 for numbers and 1 January 1900 for dates. ArmaObjDetalle and
 * ArmaObjPagosServicios stamp the company from the class field sEmpresa, while ArmaObjPagos takes
 * it from each row.
 */
namespace ComercialBC
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.OleDb;
    using static ralvoTec.ComercialObj;
    using ComunesBC;

    public partial class DocumentoBC
    {
        /// <summary>
        /// Builds one Documento_D for every row of oDtDetalle, in row order, copying each named
        /// column into the property of the same name. Every column read below must exist in the
        /// table. A missing one makes the DataRow indexer throw ArgumentException, which the catch
        /// turns into Msg, so a schema change upstream shows up only as a message and a short list.
        /// </summary>
        private List<Documento_D> ArmaObjDetalle(DataTable oDtDetalle, DataTable oDtTipoDocto, out string Msg, string sProdAfecto = "", string sProdExento = "")
        {
            // The list is returned even after a failure, so rows converted before the bad one stay
            // in it. With an empty table the loop never runs, and the list comes back empty with
            // Msg still "".
            List<Documento_D> toReturn = new List<Documento_D>();
            Documento_D ovDocto_D = new Documento_D();
            // Msg is an out parameter, so it must be assigned before any return; "" is the success
            // signal callers compare against.
            Msg = "";

            // One try wraps the whole loop rather than each row, so a single bad row ends the
            // conversion of all rows after it.
            try
            {
                toReturn = new List<Documento_D>();
                foreach (DataRow oDr in oDtDetalle.Rows)
                {
                    // A fresh object per row is required. Reusing one instance would make every
                    // list entry point at the same object, which would hold only the last row's
                    // values.
                    ovDocto_D = new Documento_D(); 
                    // The company comes from the class field, not from the row, so every line of
                    // the result carries the same Empresa whatever the table contains.
                    ovDocto_D.Empresa = sEmpresa;
                    ovDocto_D.TipoDocto = oDr["TIPODOCTO"].ToString();
                    // Integer columns are converted through their text, so the text must be in
                    // whole-number form. "7" gives 7 and an empty cell gives 0, but "7.5", "7.0",
                    // or a decimal-typed cell whose text is "7.00" throws FormatException, which
                    // ends the loop through the catch.
                    ovDocto_D.Correlativo = string.IsNullOrEmpty(oDr["Correlativo"].ToString()) ? 0 : Convert.ToInt32(oDr["Correlativo"].ToString());
                    ovDocto_D.Secuencia = string.IsNullOrEmpty(oDr["Secuencia"].ToString()) ? 0 : Convert.ToInt32(oDr["Secuencia"].ToString());
                    ovDocto_D.Linea = string.IsNullOrEmpty(oDr["Linea"].ToString()) ? 0 : Convert.ToInt32(oDr["Linea"].ToString());
                    // Text columns use ToString on the cell, so a database null arrives as "" and
                    // string properties never receive null from here.
                    string sValor = oDr["PRODUCTO"].ToString();

                    ovDocto_D.Producto = sValor;
                    ovDocto_D.Cantidad = string.IsNullOrEmpty(oDr["Cantidad"].ToString()) ? 0 : Convert.ToDouble(oDr["Cantidad"]);
                    ovDocto_D.Precio = string.IsNullOrEmpty(oDr["Precio"].ToString()) ? 0 : Convert.ToDouble(oDr["Precio"]);
                    ovDocto_D.PorcentajeDR = string.IsNullOrEmpty(oDr["PorcentajeDR"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeDR"]);
                    // SubTotal, Impuesto, Neto, DRGlobal and Total are copied as stored, not
                    // recomputed from Cantidad, Precio or PorcentajeDR. The object reflects
                    // whatever the source row held, even if those values disagree with each other.
                    ovDocto_D.SubTotal = string.IsNullOrEmpty(oDr["SubTotal"].ToString()) ? 0 : Convert.ToDouble(oDr["SubTotal"]);
                    ovDocto_D.Impuesto = string.IsNullOrEmpty(oDr["Impuesto"].ToString()) ? 0 : Convert.ToDouble(oDr["Impuesto"]);
                    ovDocto_D.Neto = string.IsNullOrEmpty(oDr["Neto"].ToString()) ? 0 : Convert.ToDouble(oDr["Neto"]);
                    ovDocto_D.DRGlobal = string.IsNullOrEmpty(oDr["DRGlobal"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal"]);
                    ovDocto_D.Costo = string.IsNullOrEmpty(oDr["Costo"].ToString()) ? 0 : Convert.ToDouble(oDr["Costo"]);
                    ovDocto_D.Total = string.IsNullOrEmpty(oDr["Total"].ToString()) ? 0 : Convert.ToDouble(oDr["Total"]);
                    ovDocto_D.PrecioAjustado = string.IsNullOrEmpty(oDr["PrecioAjustado"].ToString()) ? 0 : Convert.ToDouble(oDr["PrecioAjustado"]);
                    ovDocto_D.UnidadIngreso = oDr["UnidadIngreso"].ToString();
                    // The Ingreso amounts are a second set of columns, each read on its own. A
                    // blank cell here gives 0 even when the matching base amount above is filled.
                    ovDocto_D.CantidadIngreso = string.IsNullOrEmpty(oDr["CantidadIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["CantidadIngreso"]);

                    ovDocto_D.PrecioIngreso = string.IsNullOrEmpty(oDr["PrecioIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["PrecioIngreso"]);
                    ovDocto_D.SubTotalIngreso = string.IsNullOrEmpty(oDr["SubTotalIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["SubTotalIngreso"]);
                    ovDocto_D.ImpuestoIngreso = string.IsNullOrEmpty(oDr["ImpuestoIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ImpuestoIngreso"]);
                    ovDocto_D.NetoIngreso = string.IsNullOrEmpty(oDr["NetoIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["NetoIngreso"]);
                    ovDocto_D.DRGlobalIngreso = string.IsNullOrEmpty(oDr["DRGlobalIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobalIngreso"]);
                    ovDocto_D.TotalIngreso = string.IsNullOrEmpty(oDr["TotalIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["TotalIngreso"]);
                    ovDocto_D.Serie = oDr["SERIE"].ToString();
                    ovDocto_D.Lote = oDr["LOTE"].ToString();
                    // Blank dates fall back to parsing "01-01-1900". Because day and month are
                    // both 1, day-first and month-first cultures read it the same way, giving 1
                    // January 1900. A filled cell is parsed from its ToString text in the current
                    // culture, so that text must be readable there.
                    ovDocto_D.FechaVcto = string.IsNullOrEmpty(oDr["FechaVcto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaVcto"].ToString());

                    // The origin type, correlative and sequence are copied as stored. A 0 in
                    // either number means the row held no value there.
                    ovDocto_D.TipoDoctoOrigen = oDr["TIPODOCTOORIGEN"].ToString();
                    ovDocto_D.CorrelativoOrigen = string.IsNullOrEmpty(oDr["CorrelativoOrigen"].ToString()) ? 0 : Convert.ToInt32(oDr["CorrelativoOrigen"].ToString());
                    ovDocto_D.SecuenciaOrigen = string.IsNullOrEmpty(oDr["SecuenciaOrigen"].ToString()) ? 0 : Convert.ToInt32(oDr["SecuenciaOrigen"].ToString());
                    ovDocto_D.Bodega = oDr["BODEGA"].ToString();
                    ovDocto_D.CentroCosto = oDr["CENTROCOSTO"].ToString();
                    ovDocto_D.Proceso = oDr["PROCESO"].ToString();
                    // Both inventory factors are integers, so the whole-number rule applies: "-1"
                    // parses to -1, and any fractional text throws.
                    ovDocto_D.FactorInventario = string.IsNullOrEmpty(oDr["FactorInventario"].ToString()) ? 0 : Convert.ToInt32(oDr["FactorInventario"].ToString());
                    ovDocto_D.FactorInvProyectado = string.IsNullOrEmpty(oDr["FactorInvProyectado"].ToString()) ? 0 : Convert.ToInt32(oDr["FactorInvProyectado"].ToString());
                    ovDocto_D.FechaEntrega = string.IsNullOrEmpty(oDr["FechaEntrega"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaEntrega"].ToString());
                    ovDocto_D.CantidadAsignada = string.IsNullOrEmpty(oDr["CantidadAsignada"].ToString()) ? 0 : Convert.ToDouble(oDr["CantidadAsignada"]);
                    ovDocto_D.Fecha = string.IsNullOrEmpty(oDr["Fecha"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["Fecha"].ToString());
                    ovDocto_D.Nivel = string.IsNullOrEmpty(oDr["Nivel"].ToString()) ? 0 : Convert.ToInt32(oDr["Nivel"].ToString());
                    ovDocto_D.SecciaProceso = string.IsNullOrEmpty(oDr["SecciaProceso"].ToString()) ? 0 : Convert.ToInt32(oDr["SecciaProceso"].ToString());
                    ovDocto_D.Comentario = oDr["COMENTARIO"].ToString();
                    ovDocto_D.Vigente = oDr["VIGENTE"].ToString();
                    ovDocto_D.FechaModif = string.IsNullOrEmpty(oDr["FechaModif"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaModif"].ToString());
                    // The AUX_VALOR, VALOR and Analisis series are copied as plain text in
                    // numbered order. Each column name must exist in the table or the whole row
                    // fails.
                    ovDocto_D.AUX_VALOR1 = oDr["AUX_VALOR1"].ToString();
                    ovDocto_D.AUX_VALOR2 = oDr["AUX_VALOR2"].ToString();
                    ovDocto_D.AUX_VALOR3 = oDr["AUX_VALOR3"].ToString();
                    ovDocto_D.AUX_VALOR4 = oDr["AUX_VALOR4"].ToString();
                    ovDocto_D.AUX_VALOR5 = oDr["AUX_VALOR5"].ToString();
                    ovDocto_D.AUX_VALOR6 = oDr["AUX_VALOR6"].ToString();
                    ovDocto_D.AUX_VALOR7 = oDr["AUX_VALOR7"].ToString();
                    ovDocto_D.AUX_VALOR8 = oDr["AUX_VALOR8"].ToString();
                    ovDocto_D.AUX_VALOR9 = oDr["AUX_VALOR9"].ToString();
                    ovDocto_D.AUX_VALOR10 = oDr["AUX_VALOR10"].ToString();
                    ovDocto_D.AUX_VALOR11 = oDr["AUX_VALOR11"].ToString();
                    ovDocto_D.AUX_VALOR12 = oDr["AUX_VALOR12"].ToString();
                    ovDocto_D.AUX_VALOR13 = oDr["AUX_VALOR13"].ToString();
                    ovDocto_D.AUX_VALOR14 = oDr["AUX_VALOR14"].ToString();
                    ovDocto_D.AUX_VALOR15 = oDr["AUX_VALOR15"].ToString();
                    ovDocto_D.AUX_VALOR16 = oDr["AUX_VALOR16"].ToString();
                    ovDocto_D.AUX_VALOR17 = oDr["AUX_VALOR17"].ToString();
                    ovDocto_D.AUX_VALOR18 = oDr["AUX_VALOR18"].ToString();
                    ovDocto_D.AUX_VALOR19 = oDr["AUX_VALOR19"].ToString();
                    ovDocto_D.AUX_VALOR20 = oDr["AUX_VALOR20"].ToString();
                    ovDocto_D.VALOR1 = oDr["VALOR1"].ToString();
                    ovDocto_D.VALOR2 = oDr["VALOR2"].ToString();
                    ovDocto_D.VALOR3 = oDr["VALOR3"].ToString();
                    ovDocto_D.VALOR4 = oDr["VALOR4"].ToString();
                    ovDocto_D.VALOR5 = oDr["VALOR5"].ToString();
                    ovDocto_D.VALOR6 = oDr["VALOR6"].ToString();
                    ovDocto_D.VALOR7 = oDr["VALOR7"].ToString();
                    ovDocto_D.VALOR8 = oDr["VALOR8"].ToString();
                    ovDocto_D.VALOR9 = oDr["VALOR9"].ToString();
                    ovDocto_D.VALOR10 = oDr["VALOR10"].ToString();
                    ovDocto_D.VALOR11 = oDr["VALOR11"].ToString();
                    ovDocto_D.VALOR12 = oDr["VALOR12"].ToString();
                    ovDocto_D.VALOR13 = oDr["VALOR13"].ToString();
                    ovDocto_D.VALOR14 = oDr["VALOR14"].ToString();
                    ovDocto_D.VALOR15 = oDr["VALOR15"].ToString();
                    ovDocto_D.VALOR16 = oDr["VALOR16"].ToString();
                    ovDocto_D.VALOR17 = oDr["VALOR17"].ToString();
                    ovDocto_D.VALOR18 = oDr["VALOR18"].ToString();
                    ovDocto_D.VALOR19 = oDr["VALOR19"].ToString();
                    ovDocto_D.VALOR20 = oDr["VALOR20"].ToString();
                    // CUP is a double with 0 for empty.
                    ovDocto_D.CUP = string.IsNullOrEmpty(oDr["CUP"].ToString()) ? 0 : Convert.ToDouble(oDr["CUP"]);
                    ovDocto_D.Ubicacion = oDr["UBICACION"].ToString();
                    ovDocto_D.Ubicacion2 = oDr["UBICACION2"].ToString();
                    ovDocto_D.Cuenta = oDr["CUENTA"].ToString();
                    ovDocto_D.RFGrupo1 = oDr["RFGrupo1"].ToString();
                    ovDocto_D.RFGrupo2 = oDr["RFGrupo2"].ToString();
                    ovDocto_D.RFGrupo3 = oDr["RFGrupo3"].ToString();
                    ovDocto_D.Estado_Prod = oDr["Estado_Prod"].ToString();
                    ovDocto_D.Placa = oDr["Placa"].ToString();
                    ovDocto_D.Transportista = oDr["Transportista"].ToString();
                    ovDocto_D.TipoPallet = oDr["TipoPallet"].ToString();
                    ovDocto_D.TipoCaja = oDr["TipoCaja"].ToString();
                    // FactorImpto is read as a double with 0 for blank, like the other amounts; it
                    // is not applied to any amount here.
                    ovDocto_D.FactorImpto = string.IsNullOrEmpty(oDr["FactorImpto"].ToString()) ? 0 : Convert.ToDouble(oDr["FactorImpto"]);
                    ovDocto_D.SeriePrint = oDr["SeriePrint"].ToString();
                    // The Bimoneda amounts form a third set read the same way. None of them is
                    // derived from the base amounts or from any rate inside this method.
                    ovDocto_D.PrecioBimoneda = string.IsNullOrEmpty(oDr["PrecioBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["PrecioBimoneda"]);
                    ovDocto_D.SubtotalBimoneda = string.IsNullOrEmpty(oDr["SubtotalBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["SubtotalBimoneda"]);
                    ovDocto_D.ImpuestoBimoneda = string.IsNullOrEmpty(oDr["ImpuestoBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ImpuestoBimoneda"]);
                    ovDocto_D.NetoBimoneda = string.IsNullOrEmpty(oDr["NetoBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["NetoBimoneda"]);
                    ovDocto_D.DrGlobalBimoneda = string.IsNullOrEmpty(oDr["DrGlobalBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DrGlobalBimoneda"]);
                    ovDocto_D.TotalBimoneda = string.IsNullOrEmpty(oDr["TotalBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["TotalBimoneda"]);
                    ovDocto_D.PrecioListaP = string.IsNullOrEmpty(oDr["PrecioListaP"].ToString()) ? 0 : Convert.ToDouble(oDr["PrecioListaP"]);
                    ovDocto_D.Analisis1 = oDr["Analisis1"].ToString();
                    ovDocto_D.Analisis2 = oDr["Analisis2"].ToString();
                    ovDocto_D.Analisis3 = oDr["Analisis3"].ToString();
                    ovDocto_D.Analisis4 = oDr["Analisis4"].ToString();
                    ovDocto_D.Analisis5 = oDr["Analisis5"].ToString();
                    ovDocto_D.Analisis6 = oDr["Analisis6"].ToString();
                    ovDocto_D.Analisis7 = oDr["Analisis7"].ToString();
                    ovDocto_D.Analisis8 = oDr["Analisis8"].ToString();
                    ovDocto_D.Analisis9 = oDr["Analisis9"].ToString();
                    ovDocto_D.Analisis10 = oDr["Analisis10"].ToString();
                    ovDocto_D.Analisis11 = oDr["Analisis11"].ToString();
                    ovDocto_D.Analisis12 = oDr["Analisis12"].ToString();
                    ovDocto_D.Analisis13 = oDr["Analisis13"].ToString();
                    ovDocto_D.Analisis14 = oDr["Analisis14"].ToString();
                    ovDocto_D.Analisis15 = oDr["Analisis15"].ToString();
                    ovDocto_D.Analisis16 = oDr["Analisis16"].ToString();
                    ovDocto_D.Analisis17 = oDr["Analisis17"].ToString();
                    ovDocto_D.Analisis18 = oDr["Analisis18"].ToString();
                    ovDocto_D.Analisis19 = oDr["Analisis19"].ToString();
                    ovDocto_D.Analisis20 = oDr["Analisis20"].ToString();
                    // UniMedDynamic is read from its own column, with 0 for empty.
                    ovDocto_D.UniMedDynamic = string.IsNullOrEmpty(oDr["UniMedDynamic"].ToString()) ? 0 : Convert.ToDouble(oDr["UniMedDynamic"]);
                    ovDocto_D.ProdAlias = oDr["ProdAlias"].ToString();
                    // FechaVigenciaLp uses the same 1900 fallback as the other dates, so callers
                    // cannot tell a blank cell from a stored 1 January 1900.
                    ovDocto_D.FechaVigenciaLp = string.IsNullOrEmpty(oDr["FechaVigenciaLp"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaVigenciaLp"].ToString());
                    ovDocto_D.LoteDestino = oDr["LoteDestino"].ToString();
                    ovDocto_D.SerieDestino = oDr["SerieDestino"].ToString();
                    ovDocto_D.DoctoOrigenVal = oDr["DoctoOrigenVal"].ToString();
                    // The DRGlobal, PorcentajeDr and ValPorcentajeDr series each come in base,
                    // Ingreso and Bimoneda variants. Every cell is read separately with 0 for
                    // blank, so the variants are never filled from one another.
                    ovDocto_D.DRGlobal1 = string.IsNullOrEmpty(oDr["DRGlobal1"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal1"]);
                    ovDocto_D.DRGlobal2 = string.IsNullOrEmpty(oDr["DRGlobal2"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal2"]);
                    ovDocto_D.DRGlobal3 = string.IsNullOrEmpty(oDr["DRGlobal3"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal3"]);
                    ovDocto_D.DRGlobal4 = string.IsNullOrEmpty(oDr["DRGlobal4"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal4"]);
                    ovDocto_D.DRGlobal5 = string.IsNullOrEmpty(oDr["DRGlobal5"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal5"]);
                    ovDocto_D.DRGlobal1Ingreso = string.IsNullOrEmpty(oDr["DRGlobal1Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal1Ingreso"]);
                    ovDocto_D.DRGlobal2Ingreso = string.IsNullOrEmpty(oDr["DRGlobal2Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal2Ingreso"]);
                    ovDocto_D.DRGlobal3Ingreso = string.IsNullOrEmpty(oDr["DRGlobal3Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal3Ingreso"]);
                    ovDocto_D.DRGlobal4Ingreso = string.IsNullOrEmpty(oDr["DRGlobal4Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal4Ingreso"]);
                    ovDocto_D.DRGlobal5Ingreso = string.IsNullOrEmpty(oDr["DRGlobal5Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal5Ingreso"]);
                    ovDocto_D.DRGlobal1Bimoneda = string.IsNullOrEmpty(oDr["DRGlobal1Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal1Bimoneda"]);
                    ovDocto_D.DRGlobal2Bimoneda = string.IsNullOrEmpty(oDr["DRGlobal2Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal2Bimoneda"]);
                    ovDocto_D.DRGlobal3Bimoneda = string.IsNullOrEmpty(oDr["DRGlobal3Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal3Bimoneda"]);
                    ovDocto_D.DRGlobal4Bimoneda = string.IsNullOrEmpty(oDr["DRGlobal4Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal4Bimoneda"]);
                    ovDocto_D.DRGlobal5Bimoneda = string.IsNullOrEmpty(oDr["DRGlobal5Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["DRGlobal5Bimoneda"]);
                    ovDocto_D.PorcentajeDr2 = string.IsNullOrEmpty(oDr["PorcentajeDr2"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeDr2"]);
                    ovDocto_D.PorcentajeDr3 = string.IsNullOrEmpty(oDr["PorcentajeDr3"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeDr3"]);
                    ovDocto_D.PorcentajeDr4 = string.IsNullOrEmpty(oDr["PorcentajeDr4"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeDr4"]);
                    ovDocto_D.PorcentajeDr5 = string.IsNullOrEmpty(oDr["PorcentajeDr5"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeDr5"]);
                    ovDocto_D.ValPorcentajeDr1 = string.IsNullOrEmpty(oDr["ValPorcentajeDr1"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr1"]);
                    ovDocto_D.ValPorcentajeDr2 = string.IsNullOrEmpty(oDr["ValPorcentajeDr2"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr2"]);
                    ovDocto_D.ValPorcentajeDr3 = string.IsNullOrEmpty(oDr["ValPorcentajeDr3"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr3"]);
                    ovDocto_D.ValPorcentajeDr4 = string.IsNullOrEmpty(oDr["ValPorcentajeDr4"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr4"]);
                    ovDocto_D.ValPorcentajeDr5 = string.IsNullOrEmpty(oDr["ValPorcentajeDr5"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr5"]);
                    ovDocto_D.ValPorcentajeDr1Ingreso = string.IsNullOrEmpty(oDr["ValPorcentajeDr1Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr1Ingreso"]);
                    ovDocto_D.ValPorcentajeDr2Ingreso = string.IsNullOrEmpty(oDr["ValPorcentajeDr2Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr2Ingreso"]);
                    ovDocto_D.ValPorcentajeDr3Ingreso = string.IsNullOrEmpty(oDr["ValPorcentajeDr3Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr3Ingreso"]);
                    ovDocto_D.ValPorcentajeDr4Ingreso = string.IsNullOrEmpty(oDr["ValPorcentajeDr4Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr4Ingreso"]);
                    ovDocto_D.ValPorcentajeDr5Ingreso = string.IsNullOrEmpty(oDr["ValPorcentajeDr5Ingreso"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr5Ingreso"]);
                    ovDocto_D.ValPorcentajeDr1Bimoneda = string.IsNullOrEmpty(oDr["ValPorcentajeDr1Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr1Bimoneda"]);
                    ovDocto_D.ValPorcentajeDr2Bimoneda = string.IsNullOrEmpty(oDr["ValPorcentajeDr2Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr2Bimoneda"]);
                    ovDocto_D.ValPorcentajeDr3Bimoneda = string.IsNullOrEmpty(oDr["ValPorcentajeDr3Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr3Bimoneda"]);
                    ovDocto_D.ValPorcentajeDr4Bimoneda = string.IsNullOrEmpty(oDr["ValPorcentajeDr4Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr4Bimoneda"]);
                    ovDocto_D.ValPorcentajeDr5Bimoneda = string.IsNullOrEmpty(oDr["ValPorcentajeDr5Bimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ValPorcentajeDr5Bimoneda"]);
                    ovDocto_D.CostoBimoneda = string.IsNullOrEmpty(oDr["CostoBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["CostoBimoneda"]);
                    ovDocto_D.CupBimoneda = string.IsNullOrEmpty(oDr["CupBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["CupBimoneda"]);
                    ovDocto_D.MontoAsignado = string.IsNullOrEmpty(oDr["MontoAsignado"].ToString()) ? 0 : Convert.ToDouble(oDr["MontoAsignado"]);
                    ovDocto_D.Analisis21 = oDr["Analisis21"].ToString();
                    ovDocto_D.Analisis22 = oDr["Analisis22"].ToString();
                    ovDocto_D.Analisis23 = oDr["Analisis23"].ToString();
                    ovDocto_D.Analisis24 = oDr["Analisis24"].ToString();
                    ovDocto_D.Analisis25 = oDr["Analisis25"].ToString();
                    ovDocto_D.Analisis26 = oDr["Analisis26"].ToString();
                    ovDocto_D.Analisis27 = oDr["Analisis27"].ToString();
                    ovDocto_D.Analisis28 = oDr["Analisis28"].ToString();
                    ovDocto_D.Analisis29 = oDr["Analisis29"].ToString();
                    ovDocto_D.Analisis30 = oDr["Analisis30"].ToString();
                    ovDocto_D.Receta = oDr["Receta"].ToString();
                    // CuotaContrato and SecuenciaKit follow the whole-number text rule, so "3"
                    // gives 3 and "3.0" throws.
                    ovDocto_D.CuotaContrato = string.IsNullOrEmpty(oDr["CuotaContrato"].ToString()) ? 0 : Convert.ToInt32(oDr["CuotaContrato"].ToString());
                    ovDocto_D.SecuenciaKit = string.IsNullOrEmpty(oDr["SecuenciaKit"].ToString()) ? 0 : Convert.ToInt32(oDr["SecuenciaKit"].ToString());
                    ovDocto_D.MontoAsignadoIngreso = string.IsNullOrEmpty(oDr["MontoAsignadoIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["MontoAsignadoIngreso"]);
                    ovDocto_D.OrigenIngreso = oDr["OrigenIngreso"].ToString();
                    ovDocto_D.OrigenCodigo = oDr["OrigenCodigo"].ToString();
                    ovDocto_D.TOTALRECAR = string.IsNullOrEmpty(oDr["TOTALRECAR"].ToString()) ? 0 : Convert.ToDouble(oDr["TOTALRECAR"]);
                    // The object is added only after all of its columns have converted, so a row
                    // that fails partway never enters the list.
                    toReturn.Add(ovDocto_D);
                }
            }
            catch (Exception er)
            {
                // Only the message is kept. The exception type and stack are discarded, and the
                // loop does not resume for later rows.
                Msg = er.Message;
            }
            // Reached on both success and failure, so the caller always gets a non-null list.
            return toReturn;
        }

        /// <summary>
        /// Builds a one-entry payment list from a single summary row, turning the row's amount into
        /// a whole service payment. The company comes from sEmpresa, and the document type comes
        /// from NUEVOTIPODOCTO rather than from a TipoDocto column.
        /// </summary>
        private List<Documento_P> ArmaObjPagosServicios(DataRow oDr/*TipoPago, datefechadocto,monto */, out string Msg)
        {
            List<Documento_P> oDoctoP = new List<Documento_P>();
            Msg = "";

            try
            {
                // The object is created inside the try, so any failure while filling it leaves
                // nothing in the list.
                Documento_P ovDoctoPago_P = new Documento_P();
                ovDoctoPago_P.Empresa = sEmpresa;
                ovDoctoPago_P.TipoDocto = oDr["NUEVOTIPODOCTO"].ToString(); 
                // Correlativo is fixed at 0 and Linea at 1, so the entry is always numbered as the
                // first and only payment line, whatever the row holds.
                ovDoctoPago_P.Correlativo = 0;
                ovDoctoPago_P.Linea = 1;
                // The row's TipoPago column lands in CodigoPago, while the TipoPago property is
                // always set to "S", so source and target names do not line up here.
                ovDoctoPago_P.CodigoPago = oDr["TipoPago"].ToString();
                ovDoctoPago_P.TipoPago = "S";
                // Unlike the other dates in this class, FechaDocto has no blank fallback. An empty
                // or DBNull cell makes Convert.ToDateTime("") throw FormatException, and because
                // the Add comes last the method then returns an empty list with Msg set.
                ovDoctoPago_P.FechaVcto = Convert.ToDateTime(oDr["FechaDocto"].ToString());
                // The single Monto cell fills three properties. For example, Monto 1500 gives
                // Monto, MontoIngreso and MontoPago all 1500, with ParidadPago 1 and MontoBimoneda
                // 0. A blank Monto gives 0 in all three.
                ovDoctoPago_P.Monto = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                ovDoctoPago_P.MontoIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                // The reference, card and bank fields are set to "" and FechaVctoDocto to 1
                // January 1900. These are the same values blank cells produce in ArmaObjPagos, so
                // objects from both builders follow one convention for empty.
                ovDoctoPago_P.TipoDoctoPago = "";
                ovDoctoPago_P.NroDoctoPago = "";
                ovDoctoPago_P.Cuenta = "";
                ovDoctoPago_P.MontoBimoneda = 0;
                ovDoctoPago_P.AjusteBimoneda = 0;
                ovDoctoPago_P.Entidad = "";
                ovDoctoPago_P.NumAutoriza = "";
                ovDoctoPago_P.CuentaPago = "";
                ovDoctoPago_P.FechaVctoTarjeta = "";
                ovDoctoPago_P.PropietarioTarjeta = "";
                ovDoctoPago_P.FechaVctoDocto = Convert.ToDateTime("01-01-1900");
                ovDoctoPago_P.RutComprador = "";
                ovDoctoPago_P.RutGirador = "";
                ovDoctoPago_P.MonedaPago = "";
                ovDoctoPago_P.MontoPago = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                // Parity is fixed at 1 here. In ArmaObjPagos, by contrast, a blank ParidadPago
                // cell gives 0.
                ovDoctoPago_P.ParidadPago = 1;
                ovDoctoPago_P.ValorGenerico = "";
                ovDoctoPago_P.LineaTipo = 0;

                // This is the only Add and the last step in the try, so the list holds either
                // exactly one entry or none.
                oDoctoP.Add(ovDoctoPago_P);

            }
            catch (Exception e)
            {
                // On failure the list is returned empty and Msg carries the reason. Callers must
                // check Msg, because an empty list alone does not say why.
                Msg = e.Message;
            }
            return oDoctoP;
        }
        /// <summary>
        /// Maps every row of oDtPagos to a Documento_P in row order, copying all columns by name.
        /// Unlike the other two builders, it takes the company from each row's EMPRESA column, so a
        /// table that mixes companies keeps them apart. A failure returns the rows converted so
        /// far, with Msg set.
        /// </summary>
        private List<Documento_P> ArmaObjPagos(DataTable oDtPagos, out string Msg)
        {
            List<Documento_P> oDoctoP = new List<Documento_P>();
            Msg = "";

            try
            {
                Documento_P ovDoctoPago_P;
                foreach (DataRow oDrPago in oDtPagos.Rows)
                {
                    // A new object per row keeps list entries independent, for the same reason as
                    // in ArmaObjDetalle.
                    ovDoctoPago_P = new Documento_P();
                    ovDoctoPago_P.Empresa = oDrPago["EMPRESA"].ToString();
                    ovDoctoPago_P.TipoDocto = oDrPago["TipoDocto"].ToString();
                    // Correlativo and Linea are parsed from text, so only whole-number forms
                    // succeed. "12" gives 12 and a blank gives 0.
                    ovDoctoPago_P.Correlativo = string.IsNullOrEmpty(oDrPago["Correlativo"].ToString()) ? 0 : Convert.ToInt32(oDrPago["Correlativo"].ToString());
                    ovDoctoPago_P.Linea = string.IsNullOrEmpty(oDrPago["Linea"].ToString()) ? 0 : Convert.ToInt32(oDrPago["Linea"].ToString());
                    ovDoctoPago_P.CodigoPago = oDrPago["CodigoPago"].ToString();
                    ovDoctoPago_P.TipoPago = oDrPago["TipoPago"].ToString();
                    // FechaVcto and FechaVctoDocto become DateTime values with the 1900 fallback,
                    // while FechaVctoTarjeta further down stays raw text in whatever format the
                    // source held.
                    ovDoctoPago_P.FechaVcto = string.IsNullOrEmpty(oDrPago["FechaVcto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDrPago["FechaVcto"].ToString());
                    // Monto, MontoIngreso and MontoPago each come from their own column here,
                    // unlike the service builder, which fills all three from one cell.
                    ovDoctoPago_P.Monto = string.IsNullOrEmpty(oDrPago["Monto"].ToString()) ? 0 : Convert.ToDouble(oDrPago["Monto"]);
                    ovDoctoPago_P.MontoIngreso = string.IsNullOrEmpty(oDrPago["MontoIngreso"].ToString()) ? 0 : Convert.ToDouble(oDrPago["MontoIngreso"]);
                    ovDoctoPago_P.TipoDoctoPago = oDrPago["TipoDoctoPago"].ToString();
                    ovDoctoPago_P.NroDoctoPago = oDrPago["NroDoctoPago"].ToString();
                    ovDoctoPago_P.Cuenta = oDrPago["Cuenta"].ToString();
                    ovDoctoPago_P.MontoBimoneda = string.IsNullOrEmpty(oDrPago["MontoBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDrPago["MontoBimoneda"]);
                    ovDoctoPago_P.AjusteBimoneda = string.IsNullOrEmpty(oDrPago["AjusteBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDrPago["AjusteBimoneda"]);
                    ovDoctoPago_P.Entidad = oDrPago["Entidad"].ToString();
                    ovDoctoPago_P.NumAutoriza = oDrPago["NumAutoriza"].ToString();
                    ovDoctoPago_P.CuentaPago = oDrPago["CuentaPago"].ToString();
                    ovDoctoPago_P.FechaVctoTarjeta = oDrPago["FechaVctoTarjeta"].ToString();
                    ovDoctoPago_P.PropietarioTarjeta = oDrPago["PropietarioTarjeta"].ToString();
                    ovDoctoPago_P.FechaVctoDocto = string.IsNullOrEmpty(oDrPago["FechaVctoDocto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDrPago["FechaVctoDocto"].ToString());
                    ovDoctoPago_P.RutComprador = oDrPago["RutComprador"].ToString();
                    // RutGirador is filled from its own column.
                    ovDoctoPago_P.RutGirador = oDrPago["RutGirador"].ToString();
                    ovDoctoPago_P.MonedaPago = oDrPago["MonedaPago"].ToString();
                    ovDoctoPago_P.MontoPago = string.IsNullOrEmpty(oDrPago["MontoPago"].ToString()) ? 0 : Convert.ToDouble(oDrPago["MontoPago"]);
                    // A blank parity becomes 0, not 1. Any later step that multiplies or divides
                    // by ParidadPago sees that 0.
                    ovDoctoPago_P.ParidadPago = string.IsNullOrEmpty(oDrPago["ParidadPago"].ToString()) ? 0 : Convert.ToDouble(oDrPago["ParidadPago"]);
                    ovDoctoPago_P.ValorGenerico = oDrPago["ValorGenerico"].ToString();
                    // LineaTipo, IdDoctoPag and IdDocto follow the whole-number text rule: "5"
                    // gives 5, a blank gives 0, and "5.0" throws.
                    ovDoctoPago_P.LineaTipo = string.IsNullOrEmpty(oDrPago["LineaTipo"].ToString()) ? 0 : Convert.ToInt32(oDrPago["LineaTipo"].ToString());
                    ovDoctoPago_P.IdDoctoPag = string.IsNullOrEmpty(oDrPago["IdDoctoPag"].ToString()) ? 0 : Convert.ToInt32(oDrPago["IdDoctoPag"].ToString());
                    ovDoctoPago_P.IdDocto= string.IsNullOrEmpty(oDrPago["IdDocto"].ToString()) ? 0 : Convert.ToInt32(oDrPago["IdDocto"].ToString());

                    // The object is added only after every column of its row has converted, so
                    // partially filled payments never reach the list.
                    oDoctoP.Add(ovDoctoPago_P);
                }

            }
            catch (Exception e)
            {
                // The first failing row stops the loop. Earlier rows stay in the returned list,
                // and Msg holds only that first message.
                Msg = e.Message;
            }
            // Reached on both success and failure, so the caller always gets a non-null list.
            return oDoctoP;
        }
    }
}
