/*
 * Builds the DataSet layouts used to list imported purchase documents for selection, loads and
 * checks the generic-table setup of document types, and turns selected rows into new documents.
 * ArmaEstructurasTablas and ArmaEstructuraTablaOrdenxFactura return empty Encabezado tables, and
 * in some layouts Detalle tables joined on IDRelacion. GeneraFacturaDirecta later reads some of
 * those header columns by position. ArmaObjetoTipoDocumentos maps the IMP.COM.FACTURA and
 * IMP.COM.SERVICIOS tables into TipoDocumentosFactura objects, and ValidaTipoDocto checks each one
 * against the database. GeneraFacturaDirecta works row by row: it skips documents already
 * processed, builds a Documento, gives it a new correlative, inserts it, runs the integrator and
 * collects a text report, with errors returned through out Msg strings rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using ComercialDC;
using ComunesBC;
using static ralvoTec.ComercialObj;
using static ralvoTec.ComunesObj;
using System.Linq;

namespace ComercialBC
{
    public partial class DocumentoBC
    {

        /// <summary>
        /// Returns a DataSet whose Encabezado layout depends on TipoTabla. "SNDETALLE" drops the
        /// leading check column. "CORRECTO" adds the target-document columns and one string column
        /// per analysis row. "" adds MontoLineal plus a Detalle table joined by IDRelacion. Any
        /// other value gives the base header with the check column and no detail table.
        /// oDtColsAnalisisE is read only for "CORRECTO".
        /// </summary>
        public DataSet ArmaEstructurasTablas(string TipoTabla, DataTable oDtColsAnalisisE = null)
        {
            DataSet dsResultado = new DataSet();
            DataColumn oColumn;
            DataTable EncTemp = new DataTable();
            // The table names Encabezado and Detalle are looked up by name when the relation is
            // added at the end, so they must stay as written.
            EncTemp.TableName = "Encabezado";
            // Column order matters because callers read some cells by position. With the
            // "CORRECTO" layout, index 0 is check, 1 TipoDTE, 2 Folio, 3 Rut, 5 FechaDocto, 7
            // Fact.Servicio, 8 TipoDoctoRaltaren, 9 CorrelativoDoctoFlex and 12 CtaCteRaltaren.
            // Adding or removing a column before these shifts every index after it.
            if (TipoTabla != "SNDETALLE")
            {
                oColumn = new DataColumn(); oColumn.Caption = "check"; oColumn.ColumnName = "check"; oColumn.DataType = typeof(bool); EncTemp.Columns.Add(oColumn);
            }
            oColumn = new DataColumn(); oColumn.Caption = "TipoDTE"; oColumn.ColumnName = "TipoDTE"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Folio"; oColumn.ColumnName = "Folio"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Rut"; oColumn.ColumnName = "Rut"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "RazonSocial"; oColumn.ColumnName = "RazonSocial"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "FechaDocto"; oColumn.ColumnName = "FechaDocto"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Monto"; oColumn.ColumnName = "Monto"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Fact.Servicio"; oColumn.ColumnName = "Fact.Servicio"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            if (TipoTabla == "CORRECTO")
            {
                oColumn = new DataColumn(); oColumn.Caption = "TipoDoctoRaltaren"; oColumn.ColumnName = "TipoDoctoRaltaren"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "CorrelativoDoctoFlex"; oColumn.ColumnName = "CorrelativoDoctoFlex"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "NumeroRaltaren"; oColumn.ColumnName = "NumeroRaltaren"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "FechaDoctoRaltaren"; oColumn.ColumnName = "FechaDoctoRaltaren"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "CtaCteRaltaren"; oColumn.ColumnName = "CtaCteRaltaren"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Moneda"; oColumn.ColumnName = "Moneda"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Paridad"; oColumn.ColumnName = "Paridad"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Tipo Doc.Ref"; oColumn.ColumnName = "TipoDoctoRef"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Correl.Ref."; oColumn.ColumnName = "CorrelativoRef"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                // A null oDtColsAnalisisE only means that no analysis columns are added, and the
                // rest of the CORRECTO layout is unchanged.
                if (oDtColsAnalisisE != null)
                {
                    foreach (DataRow oRowCol in oDtColsAnalisisE.Rows)
                    {
                        // Each analysis row gives the column name from its first cell and the
                        // caption from TITULO. DataColumnCollection.Add rejects a name already
                        // present, so a name equal to an earlier column, or to a later fixed one
                        // such as Comentario or IDRelacion, throws a DuplicateNameException.
                        oColumn = new DataColumn(); oColumn.Caption = oRowCol["TITULO"].ToString(); oColumn.ColumnName = oRowCol[0].ToString(); oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
                    }
                }
            }
            // This column and the ones after it exist in every layout and come after any analysis
            // columns. Their positions shift with TipoTabla and with the number of analysis rows,
            // so they have to be read by name.
            oColumn = new DataColumn(); oColumn.Caption = "Comentario"; oColumn.ColumnName = "Comentario"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);

            oColumn = new DataColumn(); oColumn.Caption = "NuevoTipoDocto"; oColumn.ColumnName = "NuevoTipoDocto"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "TipoPago"; oColumn.ColumnName = "TipoPago"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Clasificacion"; oColumn.ColumnName = "Clasificacion"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "IDRelacion"; oColumn.ColumnName = "IDRelacion"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "FechaAceptacion"; oColumn.ColumnName = "FechaAceptacion"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);

            // Only the "" layout gets MontoLineal and, below, the Detalle table. The relation at
            // the end needs both tables, so it is guarded by the same test.
            if (TipoTabla == "")
            {
                oColumn = new DataColumn(); oColumn.Caption = "MontoLineal"; oColumn.ColumnName = "MontoLineal"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            }



            dsResultado.Tables.Add(EncTemp);
            DataTable DetTemp;
            if (TipoTabla == "")
            {
                
                DetTemp = new DataTable();
                DetTemp.TableName = "Detalle";

                oColumn = new DataColumn(); oColumn.Caption = "check"; oColumn.ColumnName = "check"; oColumn.DataType = typeof(bool); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "TipoDocumento"; oColumn.ColumnName = "TipoDocumento"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Numero"; oColumn.ColumnName = "Numero"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Correlativo"; oColumn.ColumnName = "Correlativo"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "CtaCte"; oColumn.ColumnName = "CtaCte"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "TipoCtaCte"; oColumn.ColumnName = "TipoCtaCte"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Monto"; oColumn.ColumnName = "Monto"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "FechaDocto"; oColumn.ColumnName = "FechaDocto"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Folio"; oColumn.ColumnName = "Folio"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "IDRelacion"; oColumn.ColumnName = "IDRelacion"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Moneda"; oColumn.ColumnName = "Moneda"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                oColumn = new DataColumn(); oColumn.Caption = "Paridad"; oColumn.ColumnName = "Paridad"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
                dsResultado.Tables.Add(DetTemp);
            }


            // The relation is created with createConstraints false. No unique constraint is placed
            // on Encabezado.IDRelacion and no foreign key on Detalle, so duplicate header keys and
            // detail rows without a header are both accepted. Primera_Relacion is only used for
            // navigation, such as GetChildRows.
            if (TipoTabla == "") dsResultado.Relations.Add("Primera_Relacion", dsResultado.Tables["Encabezado"].Columns["IDRelacion"], dsResultado.Tables["Detalle"].Columns["IDRelacion"], false);

            return dsResultado;

        }

        /// <summary>
        /// Builds a fixed header/detail pair. Encabezado lists account documents with their total,
        /// assigned and pending amounts, followed by one column per analysis row. Detalle lists DTE
        /// lines with line number, CantLineas, TotalFactura and Diferencia. oDtColsAnalisisE must
        /// not be null here, because its rows are iterated without a check.
        /// </summary>
        public DataSet ArmaEstructuraTablaOrdenxFactura(DataTable oDtColsAnalisisE)
        {
            DataSet dsResultado = new DataSet();
            DataTable EncTemp = new DataTable();
            DataColumn oColumn;
            EncTemp.TableName = "Encabezado";
            oColumn = new DataColumn(); oColumn.Caption = "check"; oColumn.ColumnName = "check"; oColumn.DataType = typeof(bool); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "CtaCte"; oColumn.ColumnName = "CtaCte"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "TipoDocto"; oColumn.ColumnName = "TipoDocto"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Numero"; oColumn.ColumnName = "Numero"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "RazonSocial"; oColumn.ColumnName = "RazonSocial"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Correlativo"; oColumn.ColumnName = "Correlativo"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Total"; oColumn.ColumnName = "Total"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Fecha"; oColumn.ColumnName = "Fecha"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "MontoAsignado"; oColumn.ColumnName = "MontoAsignado"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "MontoPendiente"; oColumn.ColumnName = "MontoPendiente"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "IDRelacion"; oColumn.ColumnName = "IDRelacion"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Moneda"; oColumn.ColumnName = "Moneda"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Paridad"; oColumn.ColumnName = "Paridad"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Tipo Doc.Ref"; oColumn.ColumnName = "TipoDoctoRef"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Correl.Ref."; oColumn.ColumnName = "CorrelativoRef"; oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            // Analysis columns follow CorrelativoRef and use the same rule as in
            // ArmaEstructurasTablas: name from the first cell, caption from TITULO, and a repeated
            // name throws.
            foreach (DataRow oRowCol in oDtColsAnalisisE.Rows)
            {
                oColumn = new DataColumn(); oColumn.Caption = oRowCol["TITULO"].ToString(); oColumn.ColumnName = oRowCol[0].ToString(); oColumn.DataType = typeof(string); EncTemp.Columns.Add(oColumn);
            }
            dsResultado.Tables.Add(EncTemp);

            DataTable DetTemp = new DataTable();
            DetTemp.TableName = "Detalle";
            oColumn = new DataColumn(); oColumn.Caption = "check"; oColumn.ColumnName = "check"; oColumn.DataType = typeof(bool); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "TipoDoctoSig"; oColumn.ColumnName = "TipoDoctoSig"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "TipoDTE"; oColumn.ColumnName = "TipoDTE"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Folio"; oColumn.ColumnName = "Folio"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Rut"; oColumn.ColumnName = "Rut"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "RazonSocial"; oColumn.ColumnName = "RazonSocial"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "FechaDocto"; oColumn.ColumnName = "FechaDocto"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Monto"; oColumn.ColumnName = "Monto"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Linea"; oColumn.ColumnName = "Linea"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "FechaAceptacion"; oColumn.ColumnName = "FechaAceptacion"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn); 
            oColumn = new DataColumn(); oColumn.Caption = "FactServicio"; oColumn.ColumnName = "FactServicio"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Clasificacion"; oColumn.ColumnName = "Clasificacion"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "IDRelacion"; oColumn.ColumnName = "IDRelacion"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "CantLineas"; oColumn.ColumnName = "CantLineas"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "TotalFactura"; oColumn.ColumnName = "TotalFactura"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            oColumn = new DataColumn(); oColumn.Caption = "Diferencia"; oColumn.ColumnName = "Diferencia"; oColumn.DataType = typeof(string); DetTemp.Columns.Add(oColumn);
            dsResultado.Tables.Add(DetTemp);

            // Same relation without constraints as in ArmaEstructurasTablas. Here it is always
            // added, because both tables always exist.
            dsResultado.Relations.Add("Primera_Relacion", dsResultado.Tables["Encabezado"].Columns["IDRelacion"], dsResultado.Tables["Detalle"].Columns["IDRelacion"], false);

            return dsResultado;
        }

     

        /// <summary>
        /// Checks each configured document type against the database and returns a text block of
        /// problems grouped per entry. Problems found by the checks go into the return value. A
        /// failed lookup instead stops the loop, puts the error in Msg and leaves only the problems
        /// gathered before it. As a side effect, entries with no TipoPago get their TipoCtaCte
        /// filled in.
        /// </summary>
        private string ValidaTipoDocto(List<TipoDocumentosFactura> oListTipoDoctos, out string Msg)
        {
            DataTable dtReg;
            DocumentoDC oDocumentoDC;
            Gen_TabCodBC oGen_TabC;
            StringBuilder sbErrores = new StringBuilder();
            string ErroresFinal = ""; 

            Msg = "";
            try
            {
                dtReg = new DataTable();

                oDocumentoDC = new DocumentoDC (sConn, sEmpresa);
                foreach (TipoDocumentosFactura oRowTipoDocto in oListTipoDoctos)
                {
                    // The builder is renewed for every entry, so each entry's problems appear
                    // under its own Indice header line.
                    sbErrores = new StringBuilder();
                    // An entry without a payment type must name a source type that exists. The
                    // second column of the first result row becomes the entry's TipoCtaCte.
                    if (oRowTipoDocto.TipoPago == "")
                    {
                        dtReg = oDocumentoDC.ExistTipoDocto(oRowTipoDocto.TipoDocto, sUsuario, out Msg);
                        // A non-empty Msg means the lookup itself failed. Throwing here ends all
                        // remaining entries through the catch below.
                        if (Msg != "") throw new Exception(Msg);
                        if (dtReg.Rows.Count <= 0 ) sbErrores.AppendLine("   - El tipo de documento: " + oRowTipoDocto.TipoDocto + " no está definido o vigente en Raltaren, o no tiene permisos de lectura y escritura para él.");
                        else oRowTipoDocto.TipoCtaCte = dtReg.Rows[0][1].ToString();
                        
                    }
                    // The follow-up type is optional and is checked only when set.
                    // ArmaObjetoTipoDocumentos leaves it empty for every service entry.
                    if (!string.IsNullOrEmpty(oRowTipoDocto.TipoDoctoPosterior))
                    {
                        dtReg = oDocumentoDC.ExistTipoDocto(oRowTipoDocto.TipoDoctoPosterior, sUsuario, out Msg);
                        if (Msg != "") throw new Exception(Msg);
                        if (dtReg.Rows.Count <= 0) sbErrores.AppendLine("    - El tipo de documento: " + oRowTipoDocto.TipoDoctoPosterior + " no está definido en Raltaren");
                    }
                    // The generation type is always checked. dtReg keeps this result for the
                    // payment check below, which reads SISTEMA from it.
                    dtReg =oDocumentoDC.ExistTipoDocto(oRowTipoDocto.TipoDoctoGeneracion, sUsuario, out Msg);
                    if (Msg != "") throw new Exception(Msg);
                    if (dtReg.Rows.Count <= 0) sbErrores.AppendLine("   - El tipo de documento: " + oRowTipoDocto.TipoDoctoGeneracion + " no está definido o vigente en Raltaren, o no tiene permisos de lectura y escritura para él.");
                    // An entry with no source type must carry a payment type instead. The payment
                    // code is looked up within the SISTEMA of the generation type, and only when
                    // that type was found, so a missing generation type is reported once and not
                    // twice.
                    if (oRowTipoDocto.TipoDocto == "")
                    {
                        if (oRowTipoDocto.TipoPago == "") sbErrores.AppendLine("   - No se ha indicado un Tipo de pago en la tabla Genérica");
                        else
                        {
                            if (dtReg.Rows.Count > 0) //Validando Pago
                            {
                                oGen_TabC = new Gen_TabCodBC(sConn, sEmpresa);
                                dtReg = oGen_TabC.TipoPago(oRowTipoDocto.TipoPago, dtReg.Rows[0]["SISTEMA"].ToString(), out Msg);
                                if (dtReg.Rows.Count <= 0) sbErrores.AppendLine("   - El Pago ingresado: " + oRowTipoDocto.TipoPago + " no está definido en las tablas de pago");
                            }
                        }
                    }
                    if (string.IsNullOrEmpty(oRowTipoDocto.TipoCompra)) sbErrores.AppendLine("   - No se ha definido el Tipo de Compra en la tabla genérica");
                    // A Clasificacion of 0, or any value above 7, is reported. For example, 8 is
                    // rejected and 3 passes.
                    if (oRowTipoDocto.Clasificacion == 0 || oRowTipoDocto.Clasificacion > 7) sbErrores.AppendLine("   - La Clasificación ingresada en la tabla genérica no pertenece a un número correcto");

                    // Each failing entry adds a header line with Indice, TipoDte and TipoCompra,
                    // then its indented problems and a blank line.
                    if (sbErrores.Length > 0)
                    {
                        ErroresFinal += "Indice: " + oRowTipoDocto.Indice + ", Tipo DTE: " + oRowTipoDocto.TipoDte + ", TipoCompra: " + oRowTipoDocto.TipoCompra + Environment.NewLine;
                        ErroresFinal += sbErrores.ToString() + Environment.NewLine;
                    }

                }

            }
            catch (Exception ex)
            {

                Msg = ex.Message;
            }
            
            
            // An empty result together with an empty Msg means that every entry passed.
            return ErroresFinal;
        }

        /// <summary>
        /// Maps the rows of IMP.COM.FACTURA and then IMP.COM.SERVICIOS into one list, with invoice
        /// entries first. TEXTO is read as the source type, TEXTO2 the generation type, TEXTO3 the
        /// payment, TEXTO4 the purchase type, TEXTO5 the classification, CODIGO the index and
        /// VALOR1 the difference. If a table is missing or a conversion fails, Msg gets the error
        /// and the list holds only the entries mapped before it.
        /// </summary>
        private List<TipoDocumentosFactura> ArmaObjetoTipoDocumentos(DataSet oDsTipoDoctos, out string Msg)
        {
            DataTable dt;
            TipoDocumentosFactura oTipoDoctosRet;
            List<TipoDocumentosFactura> oListTipoDoctos = new List<TipoDocumentosFactura>();
            
            Msg = "";
            try
            {
                // The DataTableCollection indexer returns null for a missing table name, so Copy
                // then throws and the catch reports the error.
                dt = oDsTipoDoctos.Tables["IMP.COM.FACTURA"].Copy();
                foreach (DataRow oRowTipoDocto in dt.Rows)
                {
                    oTipoDoctosRet = new TipoDocumentosFactura();
                    oTipoDoctosRet.TipoDocto = oRowTipoDocto["TEXTO"].ToString();
                    oTipoDoctosRet.TipoDoctoServicio = false;
                    oTipoDoctosRet.TipoDoctoPosterior = oRowTipoDocto["TEXTO1"].ToString();
                    oTipoDoctosRet.TipoDte = oRowTipoDocto["DESCRIPCION"].ToString();
                    oTipoDoctosRet.TipoDoctoGeneracion = oRowTipoDocto["TEXTO2"].ToString();
                    oTipoDoctosRet.AnalisisCtaCte = "";
                    oTipoDoctosRet.TipoPago = oRowTipoDocto["TEXTO3"].ToString();
                    oTipoDoctosRet.TipoCompra = oRowTipoDocto["TEXTO4"].ToString();
                    // TEXTO5 and VALOR1 must hold numbers. An empty or non-numeric value throws
                    // here and ends the mapping. VALOR1 is parsed with the current culture's
                    // decimal separator.
                    oTipoDoctosRet.Clasificacion = Convert.ToInt32(oRowTipoDocto["TEXTO5"].ToString());
                    oTipoDoctosRet.Indice = oRowTipoDocto["CODIGO"].ToString();
                    oTipoDoctosRet.Diferencia = Convert.ToDouble(oRowTipoDocto["VALOR1"].ToString());
                    oListTipoDoctos.Add(oTipoDoctosRet);
                }
                dt = oDsTipoDoctos.Tables["IMP.COM.SERVICIOS"].Copy();
                foreach (DataRow oRowTipoDocto in dt.Rows)
                {
                    oTipoDoctosRet = new TipoDocumentosFactura();
                    oTipoDoctosRet.TipoDocto = oRowTipoDocto["TEXTO"].ToString();
                    // Service entries are flagged with TipoDoctoServicio and get an empty
                    // follow-up type, so ValidaTipoDocto skips that check for them.
                    oTipoDoctosRet.TipoDoctoServicio = true;
                    oTipoDoctosRet.TipoDoctoPosterior = "";
                    oTipoDoctosRet.TipoDte = oRowTipoDocto["DESCRIPCION"].ToString();
                    oTipoDoctosRet.TipoDoctoGeneracion = oRowTipoDocto["TEXTO2"].ToString();
                    oTipoDoctosRet.AnalisisCtaCte = "";
                    oTipoDoctosRet.TipoPago = oRowTipoDocto["TEXTO3"].ToString();
                    oTipoDoctosRet.TipoPago = oRowTipoDocto["TEXTO3"].ToString();
                    oTipoDoctosRet.TipoCompra = oRowTipoDocto["TEXTO4"].ToString();
                    oTipoDoctosRet.Clasificacion = Convert.ToInt32(oRowTipoDocto["TEXTO5"].ToString());
                    oTipoDoctosRet.Indice = oRowTipoDocto["CODIGO"].ToString();
                    oTipoDoctosRet.Diferencia = Convert.ToDouble(oRowTipoDocto["VALOR1"].ToString()); 
                    oListTipoDoctos.Add(oTipoDoctosRet);
                }
            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }

           
            // On failure the partial list is still returned, so callers must test Msg before
            // relying on its count.
            return oListTipoDoctos;
        }

        /// <summary>
        /// Returns true only when Analisis is exactly one of the names ANALISISE0 through
        /// ANALISISE60 and the configuration lookup returns a non-empty value for it.
        /// </summary>
        private bool ValidaAnalisis(string Analisis, out string Msg)
        {
            string sConfigAnalisis = "";
            Gen_TabCodBC oGen_TabC;
            bool ExistAnalisisE = false;
            Msg = "";

            try
            {
                // Compares against 61 names, 0 to 60 inclusive, with ordinal, case-sensitive
                // equality. ANALISISE12 matches at i = 12, while ANALISISE012, ANALISISE61 and
                // analisise5 do not match.
                for (int i = 0; i <= 60; i++)
                {
                    if (Analisis == "ANALISISE" + i.ToString())
                    {
                        ExistAnalisisE = true;
                        break;
                    }
                }
                if (ExistAnalisisE)
                {
                    oGen_TabC = new Gen_TabCodBC(sConn, sEmpresa);
                    sConfigAnalisis = oGen_TabC.ConfigAnalisis(Analisis, out Msg);
                    // If the lookup reports an error, the throw skips the next line. The method
                    // then returns with the result still true and Msg set, so callers should test
                    // Msg as well as the returned value.
                    if (Msg != "") throw new Exception(Msg);
                    ExistAnalisisE = (sConfigAnalisis != "");
                }
            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }

            return ExistAnalisisE;

        }

        //Generacion directa
        public bool GeneraFacturaDirecta(DataRow[] ListaFilas, string RutaComercial, out string MsgIntegrador , out string Msg)
        {
            // Creates one new document per selected header row, and the row must have the CORRECTO
            // layout because several cells are read by position. For each row it skips documents
            // already processed, builds a Documento from the source document, moves it to
            // NUEVOTIPODOCTO with a new correlative, restates foreign-currency documents in the
            // local currency, inserts it and runs IntegradorDoctos. Per-row outcomes are gathered
            // into MsgIntegrador, and Msg carries a failure that stopped the whole batch.
            DataTable dt, dtPago;
            bool Existe = false;
            Documento oDocumento;
            Gen_TabCodBC oGen_TabC;
            StringBuilder ResultadoProceso = new StringBuilder();
            DocumentoDC oDocumentoDC;
            string Numero = "", TipoDocto;
            int iCorrelativo = 0, iDecimales, Contador = 1;
            int DiasVcto, DiasPagoPosterior;
            bool sVolverAProcesar = false; 
            double dDiferenciaAjuste, dDiferenciaParidad;

            Msg = "";
            MsgIntegrador = "";

            try
            {                
                oDocumentoDC = new DocumentoDC(sConn, sEmpresa);
                oGen_TabC = new Gen_TabCodBC(sConn, sEmpresa);

                //Busca producto para afecto
                dt = oDocumentoDC.SelectProductoServicio("(AFECTO)", out Msg);
                // Both the Afecto and Exento products must be set up before any row is processed.
                // If either is missing, the method throws and no row is touched.
                if (dt.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Afecto");
                string ProductoAfecto = dt.Rows[0]["producto"].ToString();

                //Busca el producto y lo asigna en el objeto de detalle del documento
                dt = oDocumentoDC.SelectProductoServicio("(EXENTO)", out Msg);
                if (dt.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Exento");
                string ProductoExento = dt.Rows[0]["producto"].ToString();

                // Upper-case names such as NUEVOTIPODOCTO still find the mixed-case columns from
                // ArmaEstructurasTablas. DataRow lookups by name ignore case when no two columns
                // differ only in case.
                foreach (DataRow oRow in ListaFilas)
                {
                    // A document already processed for this new type, DTE type, RUT and folio is
                    // not created again. The lookup's message is written to the report instead.
                    Existe = oDocumentoDC.SelectDocumentoProcesado(oRow["NUEVOTIPODOCTO"].ToString(), oRow["TIPODTE"].ToString(), oRow["RUT"].ToString(), oRow["FOLIO"].ToString(), "TOTAL", out Msg);
                    if (Existe)
                    {
                        ResultadoProceso.AppendLine("TipoDTE: " + oRow["TIPODTE"] + ", Folio: " + oRow["FOLIO"] + ", Rut :" + oRow["RUT"]);
                        ResultadoProceso.AppendLine(Msg);
                        ResultadoProceso.AppendLine("");
                    }
                    else
                    {
                        // Cells 8 and 9 carry the source document's type and correlative. Rows
                        // marked "SI" in Fact.Servicio are built by the service variant, which
                        // also receives the whole row.
                        if (oRow["Fact.Servicio"].ToString() == "SI")
                        {
                            oDocumento = ArmaObjDocumentoServicio(oRow[8].ToString(), oRow[9].ToString(), oRow, out Msg, ProductoAfecto, ProductoExento);
                        }
                        else
                        {
                            oDocumento = ArmaObjDocumento(oRow[8].ToString(), oRow[9].ToString(), out Msg, ProductoAfecto, ProductoExento);
                        }
                        TipoDocto = oRow["NUEVOTIPODOCTO"].ToString();

                        // Moneda here is the local currency. Each later comparison with
                        // oDocumento.Moneda decides whether this document is treated as foreign
                        // currency.
                        oGen_TabC.BuscaMoneda(out string Moneda, out iDecimales, out dDiferenciaAjuste, out dDiferenciaParidad, out Msg);

                        // dt now holds this new type's configuration. It is read below for ZONA,
                        // FACTORMONTO, FACTORMONTOPROYECTADO, SISTEMA, FOLIOCLASE and CLASE, so it
                        // must not be reassigned before those reads.
                        dt = oDocumentoDC.ExistTipoDocto(TipoDocto, sUsuario, out Msg);
                        if (Msg == "" && dt.Rows.Count == 0) Msg = "El tipo de documento: " + TipoDocto + " no está definido o vigente en Raltaren, o no tiene permisos de lectura y escritura para él.";
                        // The correlative is requested only when the type exists. The call returns
                        // both the integer correlative and the document Numero, using the account
                        // in cell 12 and the folio in cell 2.
                        if (Msg == "") iCorrelativo = BuscaNuevoCorrelativo(oRow["NUEVOTIPODOCTO"].ToString(), out Numero, oRow[12].ToString(), oRow[2].ToString(), out Msg);
                        // On failure this row gets no document, and its error reaches the report
                        // through the lines that follow this block.
                        if (Msg != "") MsgIntegrador = Msg;
                        else
                        {
                            oDocumento.TipoDocto = oRow["NUEVOTIPODOCTO"].ToString();
                            oDocumento.Correlativo = iCorrelativo;
                            oDocumento.Numero = Numero;
                            oDocumento.CtaCte = oRow[12].ToString(); ;
                            oDocumento.Proveedor = oDocumento.CtaCte;
                            // The zone is kept only for types whose ZONA flag is "S" and is
                            // cleared for all others.
                            if (dt.Rows[0]["ZONA"].ToString() != "S") oDocumento.Zona = ""; 
                            // These factors come from the type configuration as text. An empty or
                            // non-numeric value throws, which ends the whole batch through the
                            // outer catch.
                            oDocumento.FactorMonto = Convert.ToInt32(dt.Rows[0]["FACTORMONTO"].ToString());
                            oDocumento.FactorMontoProyectado = Convert.ToInt32(dt.Rows[0]["FACTORMONTOPROYECTADO"].ToString());
                            oDocumento.PorcentajeAsignado = 0;
                            oDocumento.Vigencia = "S";
                            oDocumento.Emitido = "N";
                            oDocumento.Clasificacion = oRow["CLASIFICACION"].ToString();
                            // Fecha is parsed from cell 5 with the current culture, and the due
                            // date starts out equal to it.
                            oDocumento.Fecha = Convert.ToDateTime(oRow[5].ToString());
                            oDocumento.FechaVcto = oDocumento.Fecha;
                            oDocumento.FechaModif = DateTime.Now;
                            oDocumento.FechaUModif = DateTime.Now;
                            oDocumento.Clasificacion = oRow["CLASIFICACION"].ToString();
                            // The glosa records the DTE type, folio and RUT from cells 1 to 3, and
                            // is later passed to ActualizaFechaAceptacion.
                            oDocumento.Origen_Glosa = "DTE: " + oRow[1].ToString() + ", Folio: " + oRow[2].ToString() + ", RUT: " + oRow[3].ToString() ;
                            oDocumento.Origen = "IMPORTACION COMPRAS";
                            oDocumento.FechaAceptacion = oRow["FECHAACEPTACION"].ToString();
                            oDocumento.Moneda = oRow["MONEDA"].ToString();
                            // Empty Paridad and CorrelativoRef cells become 0, so the conversion
                            // does not fail.
                            oDocumento.Paridad = oRow["PARIDAD"].ToString() == "" ? 0 : Convert.ToDouble(oRow["PARIDAD"].ToString());
                            oDocumento.RefTipoDocto = oRow["TIPODOCTOREF"].ToString() ;
                            oDocumento.RefCorrelativo = oRow["CORRELATIVOREF"].ToString() == "" ? 0 : Convert.ToDouble(oRow["CORRELATIVOREF"].ToString());
                            // For a foreign-currency document, the header Ingreso and Bimoneda
                            // totals are set to zero. The detail and payment loops below fill in
                            // their own Ingreso values.
                            if (oDocumento.Moneda != Moneda)
                            {
                                oDocumento.NetoIngreso = 0;
                                oDocumento.SubTotalIngreso = 0;
                                oDocumento.TotalIngreso = 0;
                                //Doble moneda
                                oDocumento.NetoBimoneda = 0;
                                oDocumento.TotalBimoneda = 0;
                                oDocumento.SubtotalBimoneda = 0;
                            }

                            // Each detail line records its source type, correlative and sequence
                            // before it is moved onto the new document. Copying these after the
                            // reassignment would record the new identifiers as the origin.
                            foreach (Documento_D oDetalle in oDocumento.ListDetalle)
                            {
                                oDetalle.TipoDoctoOrigen = oDetalle.TipoDocto;
                                oDetalle.CorrelativoOrigen = oDetalle.Correlativo;
                                oDetalle.SecuenciaOrigen = oDetalle.Secuencia;
                                oDetalle.TipoDocto = TipoDocto;
                                oDetalle.Correlativo = iCorrelativo;
                                oDetalle.CantidadAsignada = 0;
                                oDetalle.Vigente = "S";
                                // Foreign-currency lines copy their price, subtotal, total and net
                                // into the Ingreso fields, with Ingreso tax set to zero.
                                if (oDocumento.Moneda != Moneda)
                                {
                                    oDetalle.PrecioIngreso = oDetalle.Precio;
                                    oDetalle.SubTotalIngreso = oDetalle.SubTotal;
                                    oDetalle.TotalIngreso = oDetalle.Total;
                                    oDetalle.NetoIngreso = oDetalle.Neto;
                                    oDetalle.SubTotal = oDetalle.SubTotal;
                                    oDetalle.ImpuestoIngreso = 0;
                                }
                            }

                            // Only the first installment's payment code is checked, within the
                            // type's SISTEMA. An unknown code skips this row without inserting
                            // anything. The continue also skips the shared report lines, because
                            // the error is written here.
                            if (oDocumento.ListPago.Count > 0) //Asignando Pago
                            {
                                dtPago = oGen_TabC.TipoPago(oDocumento.ListPago[0].CodigoPago, dt.Rows[0]["SISTEMA"].ToString(), out Msg);
                                if (Msg == "" && dtPago.Rows.Count == 0) Msg = "El Pago ingresado: " + oDocumento.ListPago[0].CodigoPago + " no está definido en las tablas de pago";
                                if (Msg != "")
                                {
                                    ResultadoProceso.AppendLine("TipoDTE: " + oRow["TIPODTE"] + ", Folio: " + oRow["FOLIO"] + ", Rut :" + oRow["RUT"]);
                                    ResultadoProceso.AppendLine(Msg);
                                    ResultadoProceso.AppendLine("");
                                    continue;
                                }
                                // VALOR1 is the number of days between installments and VALOR4 the
                                // number of days to the first installment. A null in either cell
                                // makes Convert.ToInt32 return 0.
                                DiasVcto = Convert.ToInt32(dtPago.Rows[0]["VALOR1"]);
                                DiasPagoPosterior = Convert.ToInt32(dtPago.Rows[0]["VALOR4"]);
                                Contador = 1;
                                foreach (Documento_P oPago in oDocumento.ListPago)
                                {
                                    oPago.TipoDocto = TipoDocto;
                                    oPago.Correlativo = iCorrelativo;
                                    oPago.TipoDoctoPago = TipoDocto;
                                    oPago.NroDoctoPago = Numero;
                                    // Each installment keeps its own amount, its share of the
                                    // document total.
                                    oPago.MontoPago = oPago.Monto;
                                    oPago.MonedaPago = oDocumento.Moneda;
                                    // The first installment falls DiasPagoPosterior days after
                                    // Fecha, and installment n falls DiasVcto * n days after
                                    // Fecha. With VALOR1 30 and VALOR4 5, three installments fall
                                    // due at Fecha + 5, Fecha + 60 and Fecha + 90 days.
                                    oPago.FechaVcto = Contador == 1 ? oDocumento.Fecha.AddDays(DiasPagoPosterior) : oDocumento.Fecha.AddDays(DiasVcto * Contador);
                                    oPago.FechaVctoDocto = oPago.FechaVcto;
                                    oPago.FechaVctoTarjeta = "";  
                                    Contador++;
                                    // A foreign-currency installment is restated in the local
                                    // currency at parity 1, with its amount unchanged.
                                    if (oDocumento.Moneda != Moneda)
                                    {
                                        oPago.MontoIngreso = oPago.Monto;
                                        oPago.MontoPago = oPago.Monto;
                                        oPago.MonedaPago = Moneda;
                                        oPago.ParidadPago = 1;
                                    }
                                }
                            }
                            // The switch to the local currency must come after the detail and
                            // payment loops, because both compare against the document's original
                            // Moneda.
                            if (oDocumento.Moneda != Moneda) oDocumento.Moneda = Moneda;
                            // A failed insert throws and ends the batch. Later rows are not
                            // processed, and MsgIntegrador is not replaced by the gathered report.
                            if (!oDocumentoDC.InyectaDocumento(oDocumento, out Msg)) throw new Exception(Msg);
                            // IntegradorDoctos sets MsgIntegrador for this row. On success, the
                            // acceptance date and glosa are saved and, for types with a
                            // FOLIOCLASE, the foliation correlative for the period is updated.
                            if (IntegradorDoctos(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(), oDocumento.Numero, oDocumento.CtaCte, RutaComercial, out MsgIntegrador, out Msg))
                            {
                                oDocumentoDC.ActualizaFechaAceptacion(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(), oDocumento.FechaAceptacion, oDocumento.Origen_Glosa, out Msg);
                                if (dt.Rows[0]["FOLIOCLASE"].ToString() != "")//Actualiza Foliación
                                {
                                    string Clase = dt.Rows[0]["CLASE"].ToString();
                                    // Clase is reduced to C or V when it contains "(C)" or "(V)"
                                    // in any case. If it contains both, V wins because it is
                                    // tested last.
                                    if (Clase.ToUpper().Contains("(C)")) Clase = "C";
                                    if (Clase.ToUpper().Contains("(V)")) Clase = "V";
                                    // The period is the year followed by a two-digit month. Month
                                    // 3 of year Y gives Y followed by 03, and month 11 gives Y
                                    // followed by 11.
                                    string Periodo = oDocumento.Fecha.Year.ToString() + oDocumento.Fecha.Month.ToString("D2");
                                    oDocumentoDC.UpdateCorrelativoFoleacion(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(), dt.Rows[0]["SISTEMA"].ToString(), Clase, Periodo, out Msg);
                                }

                            }
                            else /*Error al Integrar*/ MsgIntegrador += Msg != "" ? "\r\n   ERROR: " + Msg : "";

                        }
                        // Every row not skipped earlier gets a report entry holding whatever
                        // MsgIntegrador has for it: the type or correlative error, or the
                        // integrator's message.
                        ResultadoProceso.AppendLine("TipoDTE: " + oRow["TIPODTE"] + ", Folio: " + oRow["FOLIO"] + ", Rut :" + oRow["RUT"]);
                        ResultadoProceso.AppendLine(MsgIntegrador);
                        ResultadoProceso.AppendLine("");
                        
                    }
                    
                }

                // After all rows, MsgIntegrador is replaced by the full report with a trailing
                // newline, so the per-row values it held along the way are discarded.
                MsgIntegrador = ResultadoProceso.ToString();
                MsgIntegrador += Environment.NewLine;

            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }
            return sVolverAProcesar;
        }

    
    }
}
