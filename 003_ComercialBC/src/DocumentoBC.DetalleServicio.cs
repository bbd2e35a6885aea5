/*
 * Builds the single detail line of a service document from one source data row, a document-type
 * table and a product table. The row's Monto amount goes into the price, subtotal, net, cost and
 * total fields of both the base and the Ingreso sets, with quantity 1 and no tax or discounts.
 * Flags on the first row of the type table, sometimes combined with flags on the first product
 * row, decide which cost-center, auxiliary, value and analysis fields get the "(POR ASIGNAR)"
 * marker. Failures are not thrown: any exception is caught, its message is returned through Msg,
 * and the list comes back empty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using ralvoTec;
using static ralvoTec.ComercialObj;

namespace ComercialBC
{
    public partial class DocumentoBC {

        #region Metodos de uso general

        /// <summary>
        /// Returns a list that holds either one fully built Documento_D or nothing. Msg is empty on
        /// success and holds the exception message on failure, so callers must check Msg to tell a
        /// failure apart from an empty result. sProdAfecto and sProdExento are only consulted when
        /// oDtProducto has no rows. Only the first row of oDtTipoDocto is read.
        /// </summary>
        private List<Documento_D> ArmaObjDetalleServicio(DataRow oDr, DataTable oDtTipoDocto, DataTable oDtProducto, out string Msg,
                                                        string sProdAfecto = "", string sProdExento = "")
        {
            // Declared before the try so that the return after the catch can reach the list. If
            // anything throws before the Add near the end, the caller gets this empty list.
            var lstDoctoDetalle = new List<Documento_D>();
            var oDoctoD = new Documento_D();
            
            // Msg is an out parameter, so it has to be assigned on every path. It starts empty,
            // which is the success value.
            Msg = "";
            try
            {
                lstDoctoDetalle = new List<Documento_D>();
                oDoctoD = new Documento_D();

                // The company comes from the instance's sEmpresa member, not from the source row.
                oDoctoD.Empresa = sEmpresa;
                // The document type is taken from the row's NUEVOTIPODOCTO column, not from
                // oDtTipoDocto, so the caller has to keep both consistent.
                oDoctoD.TipoDocto = oDr["NUEVOTIPODOCTO"].ToString();
                // Correlativo is left at 0 here. Secuencia and Linea are 1 because this method
                // only ever produces one line.
                oDoctoD.Correlativo = 0;
                oDoctoD.Secuencia = 1;
                oDoctoD.Linea = 1;
                // Si no hay rows en la consulta, se cargan los parametros por defecto proveniente del tipo de documento, de lo contrario se carga el producto insertado en el campo PRODUCTO de la tabla PRODUCTO
                string sProducto = "";

                // Branch choice example: with an empty product table and a TipoDoctoDTE of "034"
                // followed by anything, sProdExento is used. Any other value, including an empty
                // one, uses sProdAfecto.
                if (oDtProducto.Rows.Count == 0)
                    if (oDtTipoDocto.Rows[0]["TipoDoctoDTE"].ToString().StartsWith("034")) //si el tipo de documento es Exento
                        sProducto = sProdExento;
                    else //de lo contrario es un afecto y bota lo que viene del tipo Documento
                        sProducto = sProdAfecto;
                else
                    sProducto = oDtProducto.Rows[0]["producto"].ToString();

                oDoctoD.Producto = sProducto; //CARGAR DESDE PRODUCTO PARA ASEGURARNOS QUE EXISTA
                // The unit is read from the first product row no matter which branch chose
                // sProducto above.
                oDoctoD.UnidadIngreso = oDtProducto.Rows[0]["unidad"].ToString();
                oDoctoD.Cantidad = 1;
                oDoctoD.Precio = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.PorcentajeDR = 0;
                oDoctoD.SubTotal = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                // Tax and discounts are zero and Cantidad is 1, so Precio × Cantidad, SubTotal,
                // Neto and Total all equal Monto. Changing any one of these means recomputing the
                // others.
                oDoctoD.Impuesto = 0;
                oDoctoD.Neto = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.DRGlobal = 0;
                oDoctoD.Costo = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.Total = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.PrecioAjustado = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                // The Ingreso fields mirror the base fields: quantity 1 and every amount equal to
                // Monto, with zero tax and discount.
                oDoctoD.CantidadIngreso = 1;
                oDoctoD.PrecioIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.SubTotalIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.ImpuestoIngreso = 0;
                oDoctoD.NetoIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.DRGlobalIngreso = 0;
                oDoctoD.TotalIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString())? 0 : Convert.ToDouble(oDr["Monto"]);
                oDoctoD.Serie = "";
                oDoctoD.Lote = "";
                // This date is parsed with the current culture. Because day and month are both 01,
                // it gives 1 January 1900 whether the culture reads day first or month first. The
                // same value fills the other dates the row doesn't supply.
                oDoctoD.FechaVcto = Convert.ToDateTime("01-01-1900");
                oDoctoD.TipoDoctoOrigen = "";
                oDoctoD.CorrelativoOrigen = 0;
                oDoctoD.SecuenciaOrigen = 0;
                oDoctoD.Bodega = "";
                // The cost center is only marked for later assignment when the type's
                // ProdCentroCosto is "S". Otherwise it is not assigned here.
                if (oDtTipoDocto.Rows[0]["ProdCentroCosto"].ToString() == "S")
                    oDoctoD.CentroCosto = "(POR ASIGNAR)";
                oDoctoD.Proceso = "";
                // Both inventory factors are parsed as integers from the type row. Empty or
                // non-integer text throws, and that ends in an empty list with the message in Msg.
                oDoctoD.FactorInventario = Convert.ToInt32(oDtTipoDocto.Rows[0]["FactorInventario"].ToString());
                oDoctoD.FactorInvProyectado = Convert.ToInt32(oDtTipoDocto.Rows[0]["FactorInvProyectado"].ToString());
                oDoctoD.FechaEntrega = Convert.ToDateTime("01-01-1900");
                oDoctoD.CantidadAsignada = 0;
                // Uses the row's FechaDocto, parsed with the current culture. An empty value falls
                // back to the 1900 date.
                oDoctoD.Fecha = string.IsNullOrEmpty(oDr["FechaDocto"].ToString())? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaDocto"].ToString());
                oDoctoD.Nivel = 0;
                oDoctoD.SecciaProceso = 0;
                oDoctoD.Comentario = "";
                oDoctoD.Vigente = "S";
                // DateTime.Today carries the local date with the time set to midnight.
                oDoctoD.FechaModif = DateTime.Today;
                // Each auxiliary field from 1 to 20 is marked only when the type's ProdAuxN and
                // the product's AUX_VALORN are both the string "2". Example: ProdAux3 = "2" with
                // AUX_VALOR3 = "1" leaves AUX_VALOR3 unassigned. The comparison is exact text, so
                // "2 " does not match.
                if (oDtTipoDocto.Rows[0]["ProdAux1"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR1"].ToString() == "2")
                    oDoctoD.AUX_VALOR1 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux2"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR2"].ToString() == "2")
                    oDoctoD.AUX_VALOR2 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux3"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR3"].ToString() == "2")
                    oDoctoD.AUX_VALOR3 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux4"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR4"].ToString() == "2")
                    oDoctoD.AUX_VALOR4 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux5"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR5"].ToString() == "2")
                    oDoctoD.AUX_VALOR5 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux6"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR6"].ToString() == "2")
                    oDoctoD.AUX_VALOR6 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux7"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR7"].ToString() == "2")
                    oDoctoD.AUX_VALOR7 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux8"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR8"].ToString() == "2")
                    oDoctoD.AUX_VALOR8 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux9"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR9"].ToString() == "2")
                    oDoctoD.AUX_VALOR9 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux10"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR10"].ToString() == "2")
                    oDoctoD.AUX_VALOR10 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux11"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR11"].ToString() == "2")
                    oDoctoD.AUX_VALOR11 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux12"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR12"].ToString() == "2")
                    oDoctoD.AUX_VALOR12 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux13"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR13"].ToString() == "2")
                    oDoctoD.AUX_VALOR13 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux14"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR14"].ToString() == "2")
                    oDoctoD.AUX_VALOR14 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux15"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR15"].ToString() == "2")
                    oDoctoD.AUX_VALOR15 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux16"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR16"].ToString() == "2")
                    oDoctoD.AUX_VALOR16 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux17"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR17"].ToString() == "2")
                    oDoctoD.AUX_VALOR17 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux18"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR18"].ToString() == "2")
                    oDoctoD.AUX_VALOR18 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux19"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR19"].ToString() == "2")
                    oDoctoD.AUX_VALOR19 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdAux20"].ToString() == "2" && oDtProducto.Rows[0]["AUX_VALOR20"].ToString() == "2")
                    oDoctoD.AUX_VALOR20 = "(POR ASIGNAR)";
                // The same two-sided rule covers VALOR1 to VALOR20: the type's ProdValorN and the
                // product's VALORN must both be "2".
                if (oDtTipoDocto.Rows[0]["ProdValor1"].ToString() == "2" && oDtProducto.Rows[0]["VALOR1"].ToString() == "2")
                    oDoctoD.VALOR1 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor2"].ToString() == "2" && oDtProducto.Rows[0]["VALOR2"].ToString() == "2")
                    oDoctoD.VALOR2 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor3"].ToString() == "2" && oDtProducto.Rows[0]["VALOR3"].ToString() == "2")
                    oDoctoD.VALOR3 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor4"].ToString() == "2" && oDtProducto.Rows[0]["VALOR4"].ToString() == "2")
                    oDoctoD.VALOR4 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor5"].ToString() == "2" && oDtProducto.Rows[0]["VALOR5"].ToString() == "2")
                    oDoctoD.VALOR5 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor6"].ToString() == "2" && oDtProducto.Rows[0]["VALOR6"].ToString() == "2")
                    oDoctoD.VALOR6 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor7"].ToString() == "2" && oDtProducto.Rows[0]["VALOR7"].ToString() == "2")
                    oDoctoD.VALOR7 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor8"].ToString() == "2" && oDtProducto.Rows[0]["VALOR8"].ToString() == "2")
                    oDoctoD.VALOR8 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor9"].ToString() == "2" && oDtProducto.Rows[0]["VALOR9"].ToString() == "2")
                    oDoctoD.VALOR9 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor10"].ToString() == "2" && oDtProducto.Rows[0]["VALOR10"].ToString() == "2")
                    oDoctoD.VALOR10 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor11"].ToString() == "2" && oDtProducto.Rows[0]["VALOR11"].ToString() == "2")
                    oDoctoD.VALOR11 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor12"].ToString() == "2" && oDtProducto.Rows[0]["VALOR12"].ToString() == "2")
                    oDoctoD.VALOR12 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor13"].ToString() == "2" && oDtProducto.Rows[0]["VALOR13"].ToString() == "2")
                    oDoctoD.VALOR13 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor14"].ToString() == "2" && oDtProducto.Rows[0]["VALOR14"].ToString() == "2")
                    oDoctoD.VALOR14 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor15"].ToString() == "2" && oDtProducto.Rows[0]["VALOR15"].ToString() == "2")
                    oDoctoD.VALOR15 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor16"].ToString() == "2" && oDtProducto.Rows[0]["VALOR16"].ToString() == "2")
                    oDoctoD.VALOR16 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor17"].ToString() == "2" && oDtProducto.Rows[0]["VALOR17"].ToString() == "2")
                    oDoctoD.VALOR17 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor18"].ToString() == "2" && oDtProducto.Rows[0]["VALOR18"].ToString() == "2")
                    oDoctoD.VALOR18 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor19"].ToString() == "2" && oDtProducto.Rows[0]["VALOR19"].ToString() == "2")
                    oDoctoD.VALOR19 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["ProdValor20"].ToString() == "2" && oDtProducto.Rows[0]["VALOR20"].ToString() == "2")
                    oDoctoD.VALOR20 = "(POR ASIGNAR)";
                // Unit cost and the second-currency amounts stay at zero. Monto only feeds the
                // base and Ingreso sets, not the Bimoneda set.
                oDoctoD.CUP = 0;
                oDoctoD.Ubicacion = "";
                oDoctoD.Ubicacion2 = "";
                oDoctoD.Cuenta = "";
                oDoctoD.RFGrupo1 = "";
                oDoctoD.RFGrupo2 = "";
                oDoctoD.RFGrupo3 = "";
                oDoctoD.Estado_Prod = "";
                oDoctoD.Placa = "";
                oDoctoD.Transportista = "";
                oDoctoD.TipoPallet = "";
                oDoctoD.TipoCaja = "";
                oDoctoD.FactorImpto = 0;
                oDoctoD.SeriePrint = "";
                oDoctoD.PrecioBimoneda = 0;
                oDoctoD.SubtotalBimoneda = 0;
                oDoctoD.ImpuestoBimoneda = 0;
                oDoctoD.NetoBimoneda = 0;
                oDoctoD.DrGlobalBimoneda = 0;
                oDoctoD.TotalBimoneda = 0;
                oDoctoD.PrecioListaP = 0;
                // Unlike the auxiliary and value fields, each of the 30 analysis fields depends
                // only on the type row's AnalisisN being "S". The product is not checked.
                if (oDtTipoDocto.Rows[0]["Analisis1"].ToString() == "S")
                    oDoctoD.Analisis1 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis2"].ToString() == "S")
                    oDoctoD.Analisis2 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis3"].ToString() == "S")
                    oDoctoD.Analisis3 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis4"].ToString() == "S")
                    oDoctoD.Analisis4 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis5"].ToString() == "S")
                    oDoctoD.Analisis5 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis6"].ToString() == "S")
                    oDoctoD.Analisis6 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis7"].ToString() == "S")
                    oDoctoD.Analisis7 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis8"].ToString() == "S")
                    oDoctoD.Analisis8 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis9"].ToString() == "S")
                    oDoctoD.Analisis9 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis10"].ToString() == "S")
                    oDoctoD.Analisis10 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis11"].ToString() == "S")
                    oDoctoD.Analisis11 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis12"].ToString() == "S")
                    oDoctoD.Analisis12 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis13"].ToString() == "S")
                    oDoctoD.Analisis13 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis14"].ToString() == "S")
                    oDoctoD.Analisis14 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis15"].ToString() == "S")
                    oDoctoD.Analisis15 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis16"].ToString() == "S")
                    oDoctoD.Analisis16 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis17"].ToString() == "S")
                    oDoctoD.Analisis17 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis18"].ToString() == "S")
                    oDoctoD.Analisis18 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis19"].ToString() == "S")
                    oDoctoD.Analisis19 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis20"].ToString() == "S")
                    oDoctoD.Analisis20 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis21"].ToString() == "S")
                    oDoctoD.Analisis21 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis22"].ToString() == "S")
                    oDoctoD.Analisis22 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis23"].ToString() == "S")
                    oDoctoD.Analisis23 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis24"].ToString() == "S")
                    oDoctoD.Analisis24 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis25"].ToString() == "S")
                    oDoctoD.Analisis25 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis26"].ToString() == "S")
                    oDoctoD.Analisis26 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis27"].ToString() == "S")
                    oDoctoD.Analisis27 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis28"].ToString() == "S")
                    oDoctoD.Analisis28 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis29"].ToString() == "S")
                    oDoctoD.Analisis29 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis30"].ToString() == "S")
                    oDoctoD.Analisis30 = "(POR ASIGNAR)";
                // The remaining descriptive fields are set to empty or zero. The price-list
                // validity date uses the same 1900 value as the other unset dates.
                oDoctoD.UniMedDynamic = 0;
                oDoctoD.ProdAlias = "";
                oDoctoD.FechaVigenciaLp = Convert.ToDateTime("01-01-1900");
                oDoctoD.LoteDestino = "";
                oDoctoD.SerieDestino = "";
                oDoctoD.DoctoOrigenVal = "";
                // All five discount slots are zeroed in the base, Ingreso and Bimoneda sets, along
                // with their percentages and values. This matches PorcentajeDR being 0, so no
                // discount changes the totals set above.
                oDoctoD.DRGlobal1 = 0;
                oDoctoD.DRGlobal2 = 0;
                oDoctoD.DRGlobal3 = 0;
                oDoctoD.DRGlobal4 = 0;
                oDoctoD.DRGlobal5 = 0;
                oDoctoD.DRGlobal1Ingreso = 0;
                oDoctoD.DRGlobal2Ingreso = 0;
                oDoctoD.DRGlobal3Ingreso = 0;
                oDoctoD.DRGlobal4Ingreso = 0;
                oDoctoD.DRGlobal5Ingreso = 0;
                oDoctoD.DRGlobal1Bimoneda = 0;
                oDoctoD.DRGlobal2Bimoneda = 0;
                oDoctoD.DRGlobal3Bimoneda = 0;
                oDoctoD.DRGlobal4Bimoneda = 0;
                oDoctoD.DRGlobal5Bimoneda = 0;
                oDoctoD.PorcentajeDr2 = 0;
                oDoctoD.PorcentajeDr3 = 0;
                oDoctoD.PorcentajeDr4 = 0;
                oDoctoD.PorcentajeDr5 = 0;
                oDoctoD.ValPorcentajeDr1 = 0;
                oDoctoD.ValPorcentajeDr2 = 0;
                oDoctoD.ValPorcentajeDr3 = 0;
                oDoctoD.ValPorcentajeDr4 = 0;
                oDoctoD.ValPorcentajeDr5 = 0;
                oDoctoD.ValPorcentajeDr1Ingreso = 0;
                oDoctoD.ValPorcentajeDr2Ingreso = 0;
                oDoctoD.ValPorcentajeDr3Ingreso = 0;
                oDoctoD.ValPorcentajeDr4Ingreso = 0;
                oDoctoD.ValPorcentajeDr5Ingreso = 0;
                oDoctoD.ValPorcentajeDr1Bimoneda = 0;
                oDoctoD.ValPorcentajeDr2Bimoneda = 0;
                oDoctoD.ValPorcentajeDr3Bimoneda = 0;
                oDoctoD.ValPorcentajeDr4Bimoneda = 0;
                oDoctoD.ValPorcentajeDr5Bimoneda = 0;
                oDoctoD.CostoBimoneda = 0;
                oDoctoD.CupBimoneda = 0;
                // Assigned amounts, contract installment and kit sequence start at zero, and the
                // origin codes start empty.
                oDoctoD.MontoAsignado = 0;
                oDoctoD.Receta = "";
                oDoctoD.CuotaContrato = 0;
                oDoctoD.SecuenciaKit = 0;
                oDoctoD.MontoAsignadoIngreso = 0;
                oDoctoD.OrigenIngreso = "";
                oDoctoD.OrigenCodigo = "";
                oDoctoD.TOTALRECAR = 0;

                // The line is added only after every assignment above has succeeded. The list
                // therefore never holds a partly filled detail.
                lstDoctoDetalle.Add(oDoctoD);

            }
            catch (Exception ex)
            {
                // Only the message is kept. The exception type and stack trace are dropped, and
                // execution continues to the return.
                Msg = ex.Message;
            }

            // On success this is a one-element list. After any exception it is empty.
            return lstDoctoDetalle;
        }

        #endregion
    }
}
