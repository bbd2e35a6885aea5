/*
 * Builds a Documento header object from row data in one of two ways. The first copies the first
 * row of a header table onto the object column by column. The second assembles a service-document
 * header from a single row with differently named columns, plus settings from the first row of a
 * document-type table. It fills most fields with fixed blanks and marks configured fields with the
 * placeholder "(POR ASIGNAR)". Both read the class field sEmpresa for the company, and both read
 * the member PeriodoLibro, which overrides the book period when it is non-empty. Exceptions raised
 * while reading are caught, and their message goes to the out parameter Msg. The partly filled
 * object is still returned, so callers must check Msg before using it.
 */
namespace ComercialBC
{
    using System;
    using System.Data;
    using System.Data.SqlClient;
    using static ralvoTec.ComercialObj;
    using ComunesBC;

    public partial class DocumentoBC
    {
        /// <summary>
        /// Maps the first row of oDtEncabezado onto a new Documento, field by field. Blank or null
        /// numbers become 0, blank or null dates become 1 January 1900, and text fields keep their
        /// ToString text. Each assignment is independent, so the order only decides which fields
        /// are already set when a failing column stops the mapping.
        /// </summary>
        private Documento ArmaObjEncabezado(DataTable oDtEncabezado, DataTable oDtTipoDocto, out string Msg)
        {
            // Created before the try so the method can return an object even when mapping fails;
            // callers can tell success only from Msg.
            Documento oDocto = new Documento();

            // Msg is an out parameter, so it must be assigned on every path. It stays empty only
            // when every line in the try ran.
            Msg = "";
            try
            {
                // Only Rows[0] is used and any further rows are ignored. An empty table makes this
                // access throw, and the catch then leaves an all-default Documento.
                DataRow oDr = oDtEncabezado.Rows[0];

                // The company comes from the class field sEmpresa, not from the row, so the header
                // carries the company this instance was set up for.
                oDocto.Empresa = sEmpresa;
                oDocto.TipoDocto = oDr["TipoDocto"].ToString();
                // DBNull.ToString() returns an empty string, so this test covers both null columns
                // and blank text. Example: a DBNull Correlativo gives 0, and "15" gives 15.
                // Non-numeric text throws FormatException, which ends the mapping through the
                // catch.
                oDocto.Correlativo = string.IsNullOrEmpty(oDr["Correlativo"].ToString()) ? 0 : Convert.ToInt32(oDr["Correlativo"].ToString());
                oDocto.CtaCte = oDr["CtaCte"].ToString();
                oDocto.Numero = oDr["Numero"].ToString();
                // A filled date is turned into text and parsed back using the current culture. The
                // blank default has day and month both 1, so it reads the same under either
                // day-month order.
                oDocto.Fecha = string.IsNullOrEmpty(oDr["Fecha"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["Fecha"].ToString());
                oDocto.Proveedor = oDr["Proveedor"].ToString();
                oDocto.Cliente = oDr["Cliente"].ToString();
                oDocto.Bodega = oDr["Bodega"].ToString();
                oDocto.Bodega2 = oDr["Bodega2"].ToString();
                oDocto.Local = oDr["Local"].ToString();
                oDocto.Comprador = oDr["Comprador"].ToString();
                oDocto.Vendedor = oDr["Vendedor"].ToString();
                oDocto.CentroCosto = oDr["CentroCosto"].ToString();
                // The due date follows the same blank-to-1900 rule on its own column; a blank
                // FechaVcto is not filled from Fecha.
                oDocto.FechaVcto = string.IsNullOrEmpty(oDr["FechaVcto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaVcto"].ToString());
                oDocto.ListaPrecio = oDr["ListaPrecio"].ToString();
                oDocto.Analisis = oDr["Analisis"].ToString();
                oDocto.Zona = oDr["Zona"].ToString();
                oDocto.TipoCta = oDr["TipoCta"].ToString();
                oDocto.Moneda = oDr["Moneda"].ToString();
                // Unlike the Int32 fields, Paridad is converted from the column object rather than
                // its text. A numeric column is converted directly, while a text column is still
                // parsed with the current culture.
                oDocto.Paridad = string.IsNullOrEmpty(oDr["Paridad"].ToString()) ? 0 : Convert.ToDouble(oDr["Paridad"]);
                oDocto.RefTipoDocto = oDr["RefTipoDocto"].ToString();
                oDocto.RefCorrelativo = string.IsNullOrEmpty(oDr["RefCorrelativo"].ToString()) ? 0 : Convert.ToDouble(oDr["RefCorrelativo"]);
                oDocto.ReferenciaExterna = oDr["ReferenciaExterna"].ToString();
                // The six amount fields are read independently, and no check here ties Total to
                // Neto or SubTotal.
                oDocto.Neto = string.IsNullOrEmpty(oDr["Neto"].ToString()) ? 0 : Convert.ToDouble(oDr["Neto"]);
                oDocto.SubTotal = string.IsNullOrEmpty(oDr["SubTotal"].ToString()) ? 0 : Convert.ToDouble(oDr["SubTotal"]);
                oDocto.Total = string.IsNullOrEmpty(oDr["Total"].ToString()) ? 0 : Convert.ToDouble(oDr["Total"]);
                oDocto.NetoIngreso = string.IsNullOrEmpty(oDr["NetoIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["NetoIngreso"]);
                oDocto.SubTotalIngreso = string.IsNullOrEmpty(oDr["SubTotalIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["SubTotalIngreso"]);
                oDocto.TotalIngreso = string.IsNullOrEmpty(oDr["TotalIngreso"].ToString()) ? 0 : Convert.ToDouble(oDr["TotalIngreso"]);
                // These seven fields are fixed rather than read from the row. The object starts
                // with no centralization, valuation or costing marks, Aprobacion set to "S", and
                // no voucher: type "", number 0, date 1900.
                oDocto.Centraliza = "";
                oDocto.Valoriza = "";
                oDocto.Costeo = "";
                oDocto.Aprobacion = "S";
                oDocto.TipoComprobante = "";
                oDocto.NroComprobante = 0;
                oDocto.FechaComprobante = Convert.ToDateTime("01-01-1900");
                // A non-empty PeriodoLibro member wins over the row, and the ?? "" lets a null
                // member fall through to the row. Example: member "202405" with row 202401 gives
                // 202405; a null member and a blank row value give 0. Non-numeric member text
                // throws and ends the mapping.
                oDocto.PeriodoLibro = !string.IsNullOrEmpty(PeriodoLibro ?? "") ? Convert.ToInt32(PeriodoLibro) : (string.IsNullOrEmpty(oDr["PeriodoLibro"].ToString()) ? 0 : Convert.ToInt32(oDr["PeriodoLibro"].ToString()));
                // Here both factors come from the header row with a blank-to-0 rule. The service
                // variant below reads them from the document-type table instead.
                oDocto.FactorMonto = string.IsNullOrEmpty(oDr["FactorMonto"].ToString()) ? 0 : Convert.ToInt32(oDr["FactorMonto"].ToString());
                oDocto.FactorMontoProyectado = string.IsNullOrEmpty(oDr["FactorMontoProyectado"].ToString()) ? 0 : Convert.ToInt32(oDr["FactorMontoProyectado"].ToString());
                oDocto.TipoCtaCte = oDr["TipoCtaCte"].ToString();
                oDocto.IdCtaCte = oDr["IdCtaCte"].ToString();
                oDocto.Glosa = oDr["Glosa"].ToString();
                oDocto.Comentario1 = oDr["Comentario1"].ToString();
                oDocto.Comentario2 = oDr["Comentario2"].ToString();
                oDocto.Comentario3 = oDr["Comentario3"].ToString();
                oDocto.Comentario4 = oDr["Comentario4"].ToString();
                oDocto.Estado = oDr["Estado"].ToString();
                oDocto.FechaEstado = string.IsNullOrEmpty(oDr["FechaEstado"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaEstado"].ToString());
                oDocto.NroMensaje = string.IsNullOrEmpty(oDr["NroMensaje"].ToString()) ? 0 : Convert.ToInt32(oDr["NroMensaje"].ToString());
                oDocto.Vigencia = oDr["Vigencia"].ToString();
                oDocto.Emitido = oDr["Emitido"].ToString();
                oDocto.PorcentajeAsignado = string.IsNullOrEmpty(oDr["PorcentajeAsignado"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcentajeAsignado"].ToString());
                oDocto.Adjuntos = oDr["Adjuntos"].ToString();
                oDocto.Direccion = oDr["Direccion"].ToString();
                oDocto.Ciudad = oDr["Ciudad"].ToString();
                oDocto.Comuna = oDr["Comuna"].ToString();
                oDocto.EstadoDir = oDr["EstadoDir"].ToString();
                oDocto.Pais = oDr["Pais"].ToString();
                oDocto.Contacto = oDr["Contacto"].ToString();
                oDocto.FechaModif = string.IsNullOrEmpty(oDr["FechaModif"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaModif"].ToString());
                oDocto.FechaUModif = string.IsNullOrEmpty(oDr["FechaUModif"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaUModif"].ToString());
                oDocto.UsuarioModif = oDr["UsuarioModif"].ToString();
                oDocto.ComisionCantidad = string.IsNullOrEmpty(oDr["ComisionCantidad"].ToString()) ? 0 : Convert.ToDouble(oDr["ComisionCantidad"].ToString());
                oDocto.ComisionLPrecio = string.IsNullOrEmpty(oDr["ComisionLPrecio"].ToString()) ? 0 : Convert.ToDouble(oDr["ComisionLPrecio"].ToString());
                oDocto.ComisionMonto = string.IsNullOrEmpty(oDr["ComisionMonto"].ToString()) ? 0 : Convert.ToDouble(oDr["ComisionMonto"].ToString());
                oDocto.Hora = oDr["Hora"].ToString();
                oDocto.Caja = oDr["Caja"].ToString();
                oDocto.Pago = string.IsNullOrEmpty(oDr["Pago"].ToString()) ? 0 : Convert.ToDouble(oDr["Pago"].ToString());
                oDocto.Donacion = string.IsNullOrEmpty(oDr["Donacion"].ToString()) ? 0 : Convert.ToDouble(oDr["Donacion"].ToString());
                oDocto.IdApertura = string.IsNullOrEmpty(oDr["IdApertura"].ToString()) ? 0 : Convert.ToInt32(oDr["IdApertura"].ToString());
                oDocto.DrCondPago = string.IsNullOrEmpty(oDr["DrCondPago"].ToString()) ? 0 : Convert.ToDouble(oDr["DrCondPago"].ToString());
                oDocto.PorcDr1 = string.IsNullOrEmpty(oDr["PorcDr1"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcDr1"].ToString());
                oDocto.PorcDr2 = string.IsNullOrEmpty(oDr["PorcDr2"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcDr2"].ToString());
                oDocto.PorcDr3 = string.IsNullOrEmpty(oDr["PorcDr3"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcDr3"].ToString());
                oDocto.PorcDr4 = string.IsNullOrEmpty(oDr["PorcDr4"].ToString()) ? 0 : Convert.ToDouble(oDr["PorcDr4"].ToString());
                oDocto.Multipagina = oDr["Multipagina"].ToString();
                oDocto.NetoBimoneda = string.IsNullOrEmpty(oDr["NetoBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["NetoBimoneda"].ToString());
                oDocto.SubtotalBimoneda = string.IsNullOrEmpty(oDr["SubtotalBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["SubtotalBimoneda"].ToString());
                oDocto.TotalBimoneda = string.IsNullOrEmpty(oDr["TotalBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["TotalBimoneda"].ToString());
                oDocto.ParidadBimoneda = string.IsNullOrEmpty(oDr["ParidadBimoneda"].ToString()) ? 0 : Convert.ToDouble(oDr["ParidadBimoneda"].ToString());
                oDocto.ParidadAdic = string.IsNullOrEmpty(oDr["ParidadAdic"].ToString()) ? 0 : Convert.ToDouble(oDr["ParidadAdic"].ToString());
                // Analysis fields AnalisisE1 to AnalisisE60 are copied as plain text, with null
                // becoming an empty string. They appear in several blocks with other fields
                // between them, and every named column must exist in the row or the DataRow
                // indexer throws.
                oDocto.AnalisisE1 = oDr["AnalisisE1"].ToString();
                oDocto.AnalisisE2 = oDr["AnalisisE2"].ToString();
                oDocto.AnalisisE3 = oDr["AnalisisE3"].ToString();
                oDocto.AnalisisE4 = oDr["AnalisisE4"].ToString();
                oDocto.UsuarioAprueba = oDr["UsuarioAprueba"].ToString();
                oDocto.AnalisisE5 = oDr["AnalisisE5"].ToString();
                oDocto.AnalisisE6 = oDr["AnalisisE6"].ToString();
                oDocto.AnalisisE7 = oDr["AnalisisE7"].ToString();
                oDocto.AnalisisE8 = oDr["AnalisisE8"].ToString();
                oDocto.AnalisisE9 = oDr["AnalisisE9"].ToString();
                oDocto.AnalisisE10 = oDr["AnalisisE10"].ToString();
                oDocto.AnalisisE11 = oDr["AnalisisE11"].ToString();
                oDocto.AnalisisE12 = oDr["AnalisisE12"].ToString();
                oDocto.AnalisisE13 = oDr["AnalisisE13"].ToString();
                oDocto.AnalisisE14 = oDr["AnalisisE14"].ToString();
                oDocto.AnalisisE15 = oDr["AnalisisE15"].ToString();
                oDocto.AnalisisE16 = oDr["AnalisisE16"].ToString();
                oDocto.AnalisisE17 = oDr["AnalisisE17"].ToString();
                oDocto.AnalisisE18 = oDr["AnalisisE18"].ToString();
                oDocto.AnalisisE19 = oDr["AnalisisE19"].ToString();
                oDocto.AnalisisE20 = oDr["AnalisisE20"].ToString();
                oDocto.IdFolioSucursal = oDr["IdFolioSucursal"].ToString();
                oDocto.SUPER_DR = oDr["SUPER_DR"].ToString();
                oDocto.UsuarioCierre = oDr["UsuarioCierre"].ToString();
                oDocto.FechaCierre = string.IsNullOrEmpty(oDr["FechaCierre"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaCierre"].ToString());
                oDocto.AnalisisE21 = oDr["AnalisisE21"].ToString();
                oDocto.AnalisisE22 = oDr["AnalisisE22"].ToString();
                oDocto.AnalisisE23 = oDr["AnalisisE23"].ToString();
                oDocto.AnalisisE24 = oDr["AnalisisE24"].ToString();
                oDocto.AnalisisE25 = oDr["AnalisisE25"].ToString();
                oDocto.AnalisisE26 = oDr["AnalisisE26"].ToString();
                oDocto.AnalisisE27 = oDr["AnalisisE27"].ToString();
                oDocto.AnalisisE28 = oDr["AnalisisE28"].ToString();
                oDocto.AnalisisE29 = oDr["AnalisisE29"].ToString();
                oDocto.AnalisisE30 = oDr["AnalisisE30"].ToString();
                oDocto.FechaAprueba = string.IsNullOrEmpty(oDr["FechaAprueba"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaAprueba"].ToString());
                oDocto.IdDocto = oDr["IdDocto"].ToString();
                oDocto.NroImprimir = string.IsNullOrEmpty(oDr["NroImprimir"].ToString()) ? 0 : Convert.ToInt32(oDr["NroImprimir"].ToString());
                oDocto.Telefono = oDr["Telefono"].ToString();
                oDocto.Fax = oDr["Fax"].ToString();
                oDocto.Emailc = oDr["Emailc"].ToString();
                // These counters are Int32, so text above Int32.MaxValue throws OverflowException
                // and stops every assignment after this one.
                oDocto.BoletaIni = string.IsNullOrEmpty(oDr["BoletaIni"].ToString()) ? 0 : Convert.ToInt32(oDr["BoletaIni"].ToString());
                oDocto.BoletaFin = string.IsNullOrEmpty(oDr["BoletaFin"].ToString()) ? 0 : Convert.ToInt32(oDr["BoletaFin"].ToString());
                oDocto.CantAnulados = string.IsNullOrEmpty(oDr["CantAnulados"].ToString()) ? 0 : Convert.ToInt32(oDr["CantAnulados"].ToString());
                oDocto.Clasificacion = oDr["Clasificacion"].ToString();
                oDocto.AjusteRedondeo = string.IsNullOrEmpty(oDr["AjusteRedondeo"].ToString()) ? 0 : Convert.ToDouble(oDr["AjusteRedondeo"].ToString());
                oDocto.AjusteCondPagoEfectivo = oDr["AjusteCondPagoEfectivo"].ToString();
                // FechaAceptacion is kept as text with no 1900 default, so a null column becomes
                // an empty string. The uppercase name still finds a column cased differently,
                // because DataRow name lookup falls back to a case-insensitive match.
                oDocto.FechaAceptacion = oDr["FECHAACEPTACION"].ToString();
                oDocto.AnalisisE31 = oDr["AnalisisE31"].ToString();
                oDocto.AnalisisE32 = oDr["AnalisisE32"].ToString();
                oDocto.AnalisisE33 = oDr["AnalisisE33"].ToString();
                oDocto.AnalisisE34 = oDr["AnalisisE34"].ToString();
                oDocto.AnalisisE35 = oDr["AnalisisE35"].ToString();
                oDocto.AnalisisE36 = oDr["AnalisisE36"].ToString();
                oDocto.AnalisisE37 = oDr["AnalisisE37"].ToString();
                oDocto.AnalisisE38 = oDr["AnalisisE38"].ToString();
                oDocto.AnalisisE39 = oDr["AnalisisE39"].ToString();
                oDocto.AnalisisE40 = oDr["AnalisisE40"].ToString();
                oDocto.AnalisisE41 = oDr["AnalisisE41"].ToString();
                oDocto.AnalisisE42 = oDr["AnalisisE42"].ToString();
                oDocto.AnalisisE43 = oDr["AnalisisE43"].ToString();
                oDocto.AnalisisE44 = oDr["AnalisisE44"].ToString();
                oDocto.AnalisisE45 = oDr["AnalisisE45"].ToString();
                oDocto.AnalisisE46 = oDr["AnalisisE46"].ToString();
                oDocto.AnalisisE47 = oDr["AnalisisE47"].ToString();
                oDocto.AnalisisE48 = oDr["AnalisisE48"].ToString();
                oDocto.AnalisisE49 = oDr["AnalisisE49"].ToString();
                oDocto.AnalisisE50 = oDr["AnalisisE50"].ToString();
                oDocto.AnalisisE51 = oDr["AnalisisE51"].ToString();
                oDocto.AnalisisE52 = oDr["AnalisisE52"].ToString();
                oDocto.AnalisisE53 = oDr["AnalisisE53"].ToString();
                oDocto.AnalisisE54 = oDr["AnalisisE54"].ToString();
                oDocto.AnalisisE55 = oDr["AnalisisE55"].ToString();
                oDocto.AnalisisE56 = oDr["AnalisisE56"].ToString();
                oDocto.AnalisisE57 = oDr["AnalisisE57"].ToString();
                oDocto.AnalisisE58 = oDr["AnalisisE58"].ToString();
                oDocto.AnalisisE59 = oDr["AnalisisE59"].ToString();
                oDocto.AnalisisE60 = oDr["AnalisisE60"].ToString();
            }
            catch (Exception ex)
            {
                // An empty table, a missing column or unparseable text all land here. Fields
                // assigned before the failing line keep their values, and the rest stay at
                // Documento's defaults.
                Msg = ex.Message;
            }

            // The object is returned in both outcomes; a non-empty Msg means it may be incomplete.
            return oDocto;
        }

        /// <summary>
        /// Builds a service-document header from one source row and the first row of oDtTipoDocto.
        /// The row's columns are NUEVOTIPODOCTO, CorrelativoDoctoFlex, Rut, Folio, FechaDocto,
        /// Monto and the column at position 12. Most fields get fixed blanks, zeros or 1900 dates.
        /// Then each field whose document-type flag is exactly "S" gets "(POR ASIGNAR)".
        /// oDtTipoDocto needs at least one row with the factor and flag columns, or the mapping
        /// stops in the catch.
        /// </summary>
        private Documento ArmaObjEncabezadoServicio(DataRow oDr, DataTable oDtTipoDocto, out string Msg)
        {
            // As in the header mapping, the object exists before the try so a failure still
            // returns it, with Msg carrying the reason.
            Documento oDocto = new Documento();

            Msg = "";
            try
            {
                // The company again comes from sEmpresa. The document type comes from the row's
                // NUEVOTIPODOCTO column, not from oDtTipoDocto.
                oDocto.Empresa = sEmpresa;
                oDocto.TipoDocto = oDr["NUEVOTIPODOCTO"].ToString();
                // The correlative is read from CorrelativoDoctoFlex with the same blank-to-0 rule
                // and Int32 limits as the header mapping.
                oDocto.Correlativo = string.IsNullOrEmpty(oDr["CorrelativoDoctoFlex"].ToString()) ? 0 : Convert.ToInt32(oDr["CorrelativoDoctoFlex"].ToString());
                // Rut fills both CtaCte and Proveedor, and TipoCtaCte is fixed to "PROVEEDOR"
                // further down. Every document built here is therefore on the supplier side, with
                // Cliente left empty.
                oDocto.CtaCte = oDr["Rut"].ToString();
                oDocto.Numero = oDr["Folio"].ToString();
                // The document date uses the same blank-to-1900 rule, read from FechaDocto.
                oDocto.Fecha = string.IsNullOrEmpty(oDr["FechaDocto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaDocto"].ToString());
                oDocto.Proveedor = oDr["Rut"].ToString();
                oDocto.Cliente = "";
                oDocto.Bodega = "";
                oDocto.Bodega2 = "";
                oDocto.Local = "";
                oDocto.Comprador = "";
                oDocto.Vendedor = "";
                // The due date is the document date itself, so a blank FechaDocto gives 1900 for
                // both.
                oDocto.FechaVcto = string.IsNullOrEmpty(oDr["FechaDocto"].ToString()) ? Convert.ToDateTime("01-01-1900") : Convert.ToDateTime(oDr["FechaDocto"].ToString());
                oDocto.ListaPrecio = "";
                oDocto.TipoCta = "";
                oDocto.Moneda = "";
                // Paridad is fixed at 1 with an empty Moneda, instead of being read from the row
                // as in ArmaObjEncabezado.
                oDocto.Paridad = 1;
                oDocto.RefTipoDocto = "";
                oDocto.RefCorrelativo = 0;
                oDocto.ReferenciaExterna = "";
                // The single Monto value is copied into all six amount fields. Example: Monto
                // 50000 gives Neto, SubTotal, Total, NetoIngreso, SubTotalIngreso and TotalIngreso
                // all equal to 50000, with no split between them computed here.
                oDocto.Neto = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                oDocto.SubTotal = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                oDocto.Total = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                oDocto.NetoIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                oDocto.SubTotalIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                oDocto.TotalIngreso = string.IsNullOrEmpty(oDr["Monto"].ToString()) ? 0 : Convert.ToDouble(oDr["Monto"]);
                // These are the same seven fixed values the header mapping uses: no
                // centralization, valuation or costing marks, Aprobacion "S", and no voucher.
                oDocto.Centraliza = "";
                oDocto.Valoriza = "";
                oDocto.Costeo = "";
                oDocto.Aprobacion = "S";
                oDocto.TipoComprobante = "";
                oDocto.NroComprobante = 0;
                oDocto.FechaComprobante = Convert.ToDateTime("01-01-1900");
                // With an empty PeriodoLibro member, the period is the FechaDocto year times 100
                // plus its month. Example: 15 March 2024 gives 2024*100+3 = 202403. A blank
                // FechaDocto is not defaulted here: Convert.ToDateTime of an empty string throws
                // FormatException, so Msg is set and every later field stays unset.
                oDocto.PeriodoLibro = !string.IsNullOrEmpty(PeriodoLibro ?? "") ? Convert.ToInt32(PeriodoLibro) : (Convert.ToDateTime(oDr["FechaDocto"].ToString()).Year * 100) + Convert.ToDateTime(oDr["FechaDocto"].ToString()).Month;
                // Both factors come from the first document-type row with no blank check. An empty
                // or DBNull value throws, where ArmaObjEncabezado would give 0.
                oDocto.FactorMonto = Convert.ToInt32(oDtTipoDocto.Rows[0]["FactorMonto"].ToString());
                oDocto.FactorMontoProyectado = Convert.ToInt32(oDtTipoDocto.Rows[0]["FactorMontoProyectado"].ToString());
                // The account type is fixed, matching the Rut-based Proveedor above.
                oDocto.TipoCtaCte = "PROVEEDOR";
                // IdCtaCte is read by position, index 12, so it depends on the column order of the
                // source row, not on a column name. A row with fewer than 13 columns throws
                // IndexOutOfRangeException.
                oDocto.IdCtaCte = oDr[12].ToString();
                oDocto.Glosa = "";
                oDocto.Comentario1 = "";
                oDocto.Comentario2 = "";
                oDocto.Comentario3 = "";
                oDocto.Comentario4 = "";
                oDocto.Estado = "";
                // The status date gets the same 1900 blank used for every absent date in this
                // method.
                oDocto.FechaEstado = Convert.ToDateTime("01-01-1900");
                oDocto.NroMensaje = 0;
                oDocto.Vigencia = "";
                oDocto.Emitido = "";
                oDocto.PorcentajeAsignado = 0;
                oDocto.Adjuntos = "";
                oDocto.Direccion = "";
                oDocto.Ciudad = "";
                oDocto.Comuna = "";
                oDocto.EstadoDir = "";
                oDocto.Pais = "";
                oDocto.Contacto = "";
                // Both modification dates are set to today's date with the time at midnight, and
                // UsuarioModif stays empty.
                oDocto.FechaModif = DateTime.Today;
                oDocto.FechaUModif = DateTime.Today;
                oDocto.UsuarioModif = "";
                oDocto.ComisionCantidad = 0;
                oDocto.ComisionLPrecio = 0;
                oDocto.ComisionMonto = 0;
                oDocto.Hora = "";
                oDocto.Caja = "";
                oDocto.Pago = 0;
                oDocto.Donacion = 0;
                oDocto.IdApertura = 0;
                oDocto.DrCondPago = 0;
                oDocto.PorcDr1 = 0;
                oDocto.PorcDr2 = 0;
                oDocto.PorcDr3 = 0;
                oDocto.PorcDr4 = 0;
                oDocto.Multipagina = "";
                oDocto.NetoBimoneda = 0;
                oDocto.SubtotalBimoneda = 0;
                oDocto.TotalBimoneda = 0;
                oDocto.ParidadBimoneda = 0;
                oDocto.ParidadAdic = 0;

                // The placeholders come after the blanks above so they can override them.
                // Comprador and Local, first set to "", become "(POR ASIGNAR)" only when their
                // flag is exactly "S"; the comparison is case-sensitive, so "s" or "S " leaves
                // them blank. CentroCosto, Zona and Analisis are assigned nowhere else in this
                // method, so without an "S" flag they keep Documento's default.
                if (oDtTipoDocto.Rows[0]["Comprador"].ToString() == "S") oDocto.Comprador = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["CentroCosto"].ToString() == "S") oDocto.CentroCosto = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Zona"].ToString() == "S") oDocto.Zona = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Local"].ToString() == "S") oDocto.Local = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["Analisis"].ToString() == "S") oDocto.Analisis = "(POR ASIGNAR)";
                // AnalisisE1 to AnalisisE60 follow the same rule and are not set anywhere else
                // here. Each flag column must exist in oDtTipoDocto; the first missing one throws
                // and skips every remaining flag and the fields set after this block.
                if (oDtTipoDocto.Rows[0]["AnalisisE1"].ToString() == "S") oDocto.AnalisisE1 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE2"].ToString() == "S") oDocto.AnalisisE2 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE3"].ToString() == "S") oDocto.AnalisisE3 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE4"].ToString() == "S") oDocto.AnalisisE4 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE5"].ToString() == "S") oDocto.AnalisisE5 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE6"].ToString() == "S") oDocto.AnalisisE6 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE7"].ToString() == "S") oDocto.AnalisisE7 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE8"].ToString() == "S") oDocto.AnalisisE8 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE9"].ToString() == "S") oDocto.AnalisisE9 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE10"].ToString() == "S") oDocto.AnalisisE10 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE11"].ToString() == "S") oDocto.AnalisisE11 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE12"].ToString() == "S") oDocto.AnalisisE12 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE13"].ToString() == "S") oDocto.AnalisisE13 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE14"].ToString() == "S") oDocto.AnalisisE14 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE15"].ToString() == "S") oDocto.AnalisisE15 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE16"].ToString() == "S") oDocto.AnalisisE16 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE17"].ToString() == "S") oDocto.AnalisisE17 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE18"].ToString() == "S") oDocto.AnalisisE18 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE19"].ToString() == "S") oDocto.AnalisisE19 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE20"].ToString() == "S") oDocto.AnalisisE20 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE21"].ToString() == "S") oDocto.AnalisisE21 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE22"].ToString() == "S") oDocto.AnalisisE22 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE23"].ToString() == "S") oDocto.AnalisisE23 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE24"].ToString() == "S") oDocto.AnalisisE24 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE25"].ToString() == "S") oDocto.AnalisisE25 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE26"].ToString() == "S") oDocto.AnalisisE26 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE27"].ToString() == "S") oDocto.AnalisisE27 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE28"].ToString() == "S") oDocto.AnalisisE28 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE29"].ToString() == "S") oDocto.AnalisisE29 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE30"].ToString() == "S") oDocto.AnalisisE30 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE31"].ToString() == "S") oDocto.AnalisisE31 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE32"].ToString() == "S") oDocto.AnalisisE32 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE33"].ToString() == "S") oDocto.AnalisisE33 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE34"].ToString() == "S") oDocto.AnalisisE34 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE35"].ToString() == "S") oDocto.AnalisisE35 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE36"].ToString() == "S") oDocto.AnalisisE36 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE37"].ToString() == "S") oDocto.AnalisisE37 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE38"].ToString() == "S") oDocto.AnalisisE38 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE39"].ToString() == "S") oDocto.AnalisisE39 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE40"].ToString() == "S") oDocto.AnalisisE40 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE41"].ToString() == "S") oDocto.AnalisisE41 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE42"].ToString() == "S") oDocto.AnalisisE42 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE43"].ToString() == "S") oDocto.AnalisisE43 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE44"].ToString() == "S") oDocto.AnalisisE44 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE45"].ToString() == "S") oDocto.AnalisisE45 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE46"].ToString() == "S") oDocto.AnalisisE46 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE47"].ToString() == "S") oDocto.AnalisisE47 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE48"].ToString() == "S") oDocto.AnalisisE48 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE49"].ToString() == "S") oDocto.AnalisisE49 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE50"].ToString() == "S") oDocto.AnalisisE50 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE51"].ToString() == "S") oDocto.AnalisisE51 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE52"].ToString() == "S") oDocto.AnalisisE52 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE53"].ToString() == "S") oDocto.AnalisisE53 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE54"].ToString() == "S") oDocto.AnalisisE54 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE55"].ToString() == "S") oDocto.AnalisisE55 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE56"].ToString() == "S") oDocto.AnalisisE56 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE57"].ToString() == "S") oDocto.AnalisisE57 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE58"].ToString() == "S") oDocto.AnalisisE58 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE59"].ToString() == "S") oDocto.AnalisisE59 = "(POR ASIGNAR)";
                if (oDtTipoDocto.Rows[0]["AnalisisE60"].ToString() == "S") oDocto.AnalisisE60 = "(POR ASIGNAR)";

                // These fields are assigned after the flag block. A failure in a factor or flag
                // lookup leaves them at Documento's defaults rather than at the blanks below.
                oDocto.UsuarioAprueba = "";
                oDocto.IdFolioSucursal = "";
                oDocto.SUPER_DR = "";
                oDocto.UsuarioCierre = "";
                // The closing and approval dates use the 1900 blank, the same value
                // ArmaObjEncabezado gives them when the header row holds none.
                oDocto.FechaCierre = Convert.ToDateTime("01-01-1900");
                oDocto.FechaAprueba = Convert.ToDateTime("01-01-1900");
                oDocto.IdDocto = "";
                oDocto.NroImprimir = 0;
                oDocto.Telefono = "";
                oDocto.Fax = "";
                oDocto.Emailc = "";
                oDocto.BoletaIni = 0;
                oDocto.BoletaFin = 0;
                oDocto.CantAnulados = 0;
                oDocto.Clasificacion = "";
                oDocto.AjusteRedondeo = 0;
                oDocto.AjusteCondPagoEfectivo = "";
                // FechaAceptacion is a text field, so it is blanked with an empty string rather
                // than a 1900 date.
                oDocto.FechaAceptacion = "";
            }
            catch (Exception ex)
            {
                // Any exception from the source row, the document-type row or a conversion ends up
                // here. Assignments made before it stay in place.
                Msg = ex.Message;
            }

            // Returned whether or not mapping finished; callers must check Msg to know which
            // fields are reliable.
            return oDocto;
        }
    }
}
