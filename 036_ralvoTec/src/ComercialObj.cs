/*
 * Holds plain data objects for commercial documents and has no behaviour beyond storing and
 * returning values. An outer ComercialObj with an empty constructor groups six nested public
 * classes. Documento is a header that owns three lists of child records: Documento_D lines,
 * Documento_P payment rows and Documento_V value rows. Each child repeats Empresa, TipoDocto and
 * Correlativo, and nothing here copies those values from the header into its children.
 * DoctoxProcesObj pairs loose, mostly text fields with a list of DoctoRaltarenObj records and a
 * list of strings. Most string setters in Documento and its child classes turn null into an empty
 * string, while DoctoxProcesObj, DoctoRaltarenObj and a few named properties store whatever they
 * are given.
 */
using System;
using System.Collections.Generic;

namespace ralvoTec
{
    /// <summary>
    /// Acts only as a container: its sole instance member is an empty constructor, and every other
    /// member is a nested public class. The nested classes do not use the outer instance, so code
    /// can write new ComercialObj.Documento() without first creating a ComercialObj.
    /// </summary>
    public class ComercialObj
    {
        #region Objetos

        /// <summary>
        /// Sets nothing and allocates nothing. A ComercialObj instance carries no state, and
        /// creating one has no effect on any nested type.
        /// </summary>
        public ComercialObj()
        {

        }

        #region DoctoxProces

        /// <summary>
        /// Carries loose fields plus two lists, and performs no validation, parsing or defaulting.
        /// Its properties pass values straight to and from fields, so a null string stays null and
        /// an unset list stays null. Amounts here are text (Monto, TotalFactura), while Diferencia
        /// is a double. Any arithmetic across these fields needs an explicit parse, and nothing in
        /// the class keeps the text and numeric values consistent with each other.
        /// </summary>
        public class DoctoxProcesObj
        {
            /// <summary>
            /// Holds text with no format check. Numbers such as TipoDte and Folio are stored as
            /// strings, so "033" and "33" are different values. Code that compares them as keys has
            /// to normalise them first.
            /// </summary>
            private string tipoDte;
            private string folio;
            private string fechaDocto;
            private string rut;
            private string razonSocial;
            /// <summary>
            /// Holds the amount as a string rather than a number. Parsing it with double.Parse uses
            /// the current culture, so the same text can read as different numbers on machines with
            /// different decimal separators. For example, "1.500" is 1.5 under a dot-decimal
            /// culture but 1500 under a culture that uses the dot for grouping.
            /// </summary>
            private string monto;
            /// <summary>
            /// These four flags default to false when an object is created. Until a caller sets
            /// them, a new object reports MultipleLinea, SinReferencias, Excento and ProdAsignados
            /// all as false.
            /// </summary>
            private bool multipleLinea;
            private bool sinReferencias;
            private bool excento;
            private bool prodAsignados;
            private string comentario;
            /// <summary>
            /// Starts as null because it has no initializer, unlike the lists in Documento. Calling
            /// ListDoctosRaltaren.Add on a fresh object throws NullReferenceException until a list
            /// has been assigned through the property.
            /// </summary>
            private List<DoctoRaltarenObj> listDoctosRaltaren;
            /// <summary>
            /// Also starts as null. Assign a List&lt;string&gt; before adding account entries.
            /// </summary>
            private List<String> listCtaCte;
            private string nuevoTipoDocto;
            private string tipoPago;
            private string tipoCompra;
            /// <summary>
            /// Stored as an int here, while Documento.Clasificacion is a string. Moving a value
            /// between the two needs an explicit conversion, such as ToString() one way and
            /// int.Parse the other.
            /// </summary>
            private int clasificacion;
            private string fechaAceptacion;
            private string linea;
            /// <summary>
            /// Defaults to false. Nothing in this class sets it, so it changes only when outside
            /// code assigns it.
            /// </summary>
            private bool procesado;
            private string moneda;
            /// <summary>
            /// Text, like Monto. Comparing TotalFactura with Monto as strings compares characters,
            /// not amounts: "100" and "100.0" differ as text even though they are the same number.
            /// </summary>
            private string totalFactura;
            /// <summary>
            /// The one numeric amount field in this class, defaulting to 0.0. It is not computed
            /// from Monto or TotalFactura; whoever sets it decides its value.
            /// </summary>
            private double diferencia;



            /// <summary>
            /// Every property in this class is a direct pass-through with no null handling. This
            /// differs from Documento, whose string setters replace null with an empty string.
            /// </summary>
            public string TipoDte { get => tipoDte; set => tipoDte = value; }
            public string Folio { get => folio; set => folio = value; }
            public string FechaDocto { get => fechaDocto; set => fechaDocto = value; }
            public string Rut { get => rut; set => rut = value; }
            public string RazonSocial { get => razonSocial; set => razonSocial = value; }
            public string Monto { get => monto; set => monto = value; }
            public bool MultipleLinea { get => multipleLinea; set => multipleLinea = value; }
            public bool SinReferencias { get => sinReferencias; set => sinReferencias = value; }
            public bool Excento { get => excento; set => excento = value; }
            public bool ProdAsignados { get => prodAsignados; set => prodAsignados = value; }
            public string Comentario { get => comentario; set => comentario = value; }
            /// <summary>
            /// Returns the stored list reference itself, not a copy. Adding to the returned list
            /// changes the object's list: after obj.ListDoctosRaltaren = new
            /// List&lt;DoctoRaltarenObj&gt;(), calling obj.ListDoctosRaltaren.Add(x) makes Count go
            /// from 0 to 1 on the same object.
            /// </summary>
            public List<DoctoRaltarenObj> ListDoctosRaltaren { get => listDoctosRaltaren; set => listDoctosRaltaren = value; }
            /// <summary>
            /// Same sharing rule as ListDoctosRaltaren. Assigning one list to two objects makes
            /// both see every later change.
            /// </summary>
            public List<string> ListCtaCte { get => listCtaCte; set => listCtaCte = value; }
            public string NuevoTipoDocto { get => nuevoTipoDocto; set => nuevoTipoDocto = value; }
            public string TipoPago { get => tipoPago; set => tipoPago = value; }
            public string TipoCompra { get => tipoCompra; set => tipoCompra = value; }
            /// <summary>
            /// An int that defaults to 0 when unset. A caller cannot tell "unset" apart from an
            /// explicit 0.
            /// </summary>
            public int Clasificacion { get => clasificacion; set => clasificacion = value; }
            public string FechaAceptacion { get => fechaAceptacion; set => fechaAceptacion = value; }
            public string Linea { get => linea; set => linea = value; }
            public bool Procesado { get => procesado; set => procesado = value; }
            public string Moneda { get => moneda; set => moneda = value; }
            public string TotalFactura { get => totalFactura; set => totalFactura = value; }
            /// <summary>
            /// A double, so sums of fractional amounts can carry binary rounding. For example, 0.1
            /// + 0.2 stored here reads back as 0.30000000000000004, so comparisons against expected
            /// amounts should use a tolerance or rounding.
            /// </summary>
            public double Diferencia { get => diferencia; set => diferencia = value; }
        }


        #endregion

        #region DoctoRaltaren

        /// <summary>
        /// Holds one related record as text only: every field, including amounts, dates and the
        /// parity value, is a string. No property coerces null, so any field that is never set
        /// reads back as null.
        /// </summary>
        public class DoctoRaltarenObj
        {
            private string empresa;
            private string tipoDocto;
            /// <summary>
            /// Correlativo and Numero are strings here, while Documento.Correlativo is an int.
            /// Matching a DoctoRaltarenObj to a Documento by this field needs a conversion, and
            /// leading zeros or spaces in the text would make int.Parse results differ from plain
            /// string equality.
            /// </summary>
            private string correlativo;
            private string numero;
            private string rut;
            private string razonSocial;
            private string tipoCtaCte;
            /// <summary>
            /// A date held as text with no fixed format enforced. Converting it with DateTime.Parse
            /// depends on the current culture, and text in an unexpected layout throws
            /// FormatException.
            /// </summary>
            private string fechaDocto;
            /// <summary>
            /// Monto and Paridad are text. Multiplying them requires parsing both, and an empty or
            /// null value makes double.Parse throw, so callers that convert should check them
            /// first.
            /// </summary>
            private string monto;
            private string moneda;
            private string paridad;
            /// <summary>
            /// Reference fields, also text. Documento stores its equivalent RefCorrelativo as a
            /// double, so carrying a value across needs parsing.
            /// </summary>
            private string tipoDoctoRef;
            private string correlativoRef;
            /// <summary>
            /// Ten numbered text slots with identical handling. The class gives them no meaning of
            /// their own; what each one holds is decided by the code that fills it.
            /// </summary>
            private string analisisEConfig1;
            private string analisisEConfig2;
            private string analisisEConfig3;
            private string analisisEConfig4;
            private string analisisEConfig5;
            private string analisisEConfig6;
            private string analisisEConfig7;
            private string analisisEConfig8;
            private string analisisEConfig9;
            private string analisisEConfig10;



            /// <summary>
            /// Plain pass-through properties. Assigning null stores null, so reads must tolerate
            /// null on any of them.
            /// </summary>
            public string Empresa { get => empresa; set => empresa = value; }
            public string TipoDocto { get => tipoDocto; set => tipoDocto = value; }
            public string Correlativo { get => correlativo; set => correlativo = value; }
            public string Numero { get => numero; set => numero = value; }
            public string Rut { get => rut; set => rut = value; }
            public string RazonSocial { get => razonSocial; set => razonSocial = value; }
            public string TipoCtaCte { get => tipoCtaCte; set => tipoCtaCte = value; }
            public string FechaDocto { get => fechaDocto; set => fechaDocto = value; }
            public string Monto { get => monto; set => monto = value; }
            public string Moneda { get => moneda; set => moneda = value; }
            public string Paridad { get => paridad; set => paridad = value; }
            public string TipoDoctoRef { get => tipoDoctoRef; set => tipoDoctoRef = value; }
            public string CorrelativoRef { get => correlativoRef; set => correlativoRef = value; }
            /// <summary>
            /// Each numbered property maps to the field with the same number. Adding an eleventh
            /// slot would need both a new field and a new property, since there is no indexed
            /// access.
            /// </summary>
            public string AnalisisEConfig1 { get => analisisEConfig1; set => analisisEConfig1 = value; }
            public string AnalisisEConfig2 { get => analisisEConfig2; set => analisisEConfig2 = value; }
            public string AnalisisEConfig3 { get => analisisEConfig3; set => analisisEConfig3 = value; }
            public string AnalisisEConfig4 { get => analisisEConfig4; set => analisisEConfig4 = value; }
            public string AnalisisEConfig5 { get => analisisEConfig5; set => analisisEConfig5 = value; }
            public string AnalisisEConfig6 { get => analisisEConfig6; set => analisisEConfig6 = value; }
            public string AnalisisEConfig7 { get => analisisEConfig7; set => analisisEConfig7 = value; }
            public string AnalisisEConfig8 { get => analisisEConfig8; set => analisisEConfig8 = value; }
            public string AnalisisEConfig9 { get => analisisEConfig9; set => analisisEConfig9 = value; }
            public string AnalisisEConfig10 { get => analisisEConfig10; set => analisisEConfig10 = value; }
        }
        #endregion

        #region Documento

        /// <summary>
        /// Holds a document header plus three child lists. String setters here mostly replace null
        /// with an empty string, but fields that are never assigned still hold null, because the
        /// fields have no initializers. A new Documento therefore returns null for Glosa until
        /// something sets it, and returns "" after Glosa = null. Numeric fields default to 0, and
        /// DateTime fields default to DateTime.MinValue.
        /// </summary>
        public class Documento
        {
            private string empresa;
            private string tipoDocto;
            /// <summary>
            /// An int that defaults to 0. Each child class has its own Correlativo field; changing
            /// this one does not update any Documento_D, Documento_P or Documento_V already in the
            /// lists.
            /// </summary>
            private int correlativo;
            private string ctaCte;          
            private string numero;
            /// <summary>
            /// DateTime is a value type, so an unset Fecha is DateTime.MinValue rather than null. A
            /// check such as Fecha == default(DateTime) is the way to detect that Fecha was never
            /// assigned.
            /// </summary>
            private DateTime fecha;
            private string proveedor;
            private string cliente;
            private string bodega;
            private string bodega2;
            private string local;
            private string comprador;
            private string vendedor;
            private string centroCosto;
            /// <summary>
            /// Same default rule as Fecha. An unset FechaVcto compares earlier than any real date,
            /// so filters like FechaVcto &lt; limit include unset documents.
            /// </summary>
            private DateTime fechaVcto;
            private string listaPrecio;
            private string analisis;
            private string zona;
            private string tipoCta;
            private string moneda;
            /// <summary>
            /// A double that defaults to 0.0. Multiplying an amount by an unset Paridad yields 0,
            /// and dividing by it yields Infinity or NaN rather than throwing, because double
            /// division by zero does not raise an exception.
            /// </summary>
            private double paridad;
            private string refTipoDocto;
            /// <summary>
            /// A double, while Correlativo is an int. Assigning an int widens implicitly:
            /// RefCorrelativo = 42 stores 42.0. Reading it back into an int needs a cast, and
            /// (int)42.7 truncates to 42.
            /// </summary>
            private double refCorrelativo;
            private string referenciaExterna;
            /// <summary>
            /// The plain and Ingreso variants of Neto, SubTotal and Total are independent doubles.
            /// None is derived from another or from the lines in listDetalle, so totals stay
            /// whatever was last assigned, even after lines are added or removed.
            /// </summary>
            private double neto;
            private double subTotal;
            private double total;
            private double netoIngreso;
            private double subTotalIngreso;
            private double totalIngreso;
            private string centraliza;
            private string valoriza;
            private string costeo;
            private string aprobacion;
            private string tipoComprobante;
            /// <summary>
            /// A double even though it is named like a counter. Values above 2^53 lose integer
            /// precision, and converting to int needs a cast that truncates.
            /// </summary>
            private double nroComprobante;
            /// <summary>
            /// Defaults to DateTime.MinValue like the other DateTime fields. A comprobante number
            /// without a date shows up as this minimum value.
            /// </summary>
            private DateTime fechaComprobante;
            /// <summary>
            /// These ints default to 0. FactorMonto and FactorMontoProyectado are stored
            /// separately, and nothing here keeps them in step.
            /// </summary>
            private int periodoLibro;
            private int factorMonto;
            private int factorMontoProyectado;
            private string tipoCtaCte;
            private string idCtaCte;
            private string glosa;
            private string comentario1;
            private string comentario2;
            private string comentario3;
            private string comentario4;
            private string estado;
            private DateTime fechaEstado;
            private int nroMensaje;
            private string vigencia;
            private string emitido;
            /// <summary>
            /// A double with no range check. The class accepts negative values or values above any
            /// expected maximum exactly as given.
            /// </summary>
            private double porcentajeAsignado;
            private string adjuntos;
            private string direccion;
            private string ciudad;
            private string comuna;
            private string estadoDir;
            private string pais;
            private string contacto;
            private DateTime fechaModif;
            private DateTime fechaUModif;
            private string usuarioModif;
            private double comisionCantidad;
            private double comisionLPrecio;
            private double comisionMonto;
            private string hora;
            private string caja;
            /// <summary>
            /// Pago and Donacion are independent doubles that default to 0.0. Nothing here relates
            /// them to Total.
            /// </summary>
            private double pago;
            private double donacion;
            private int idApertura;
            /// <summary>
            /// DrCondPago and PorcDr1 through PorcDr4 are separate doubles with no combined check.
            /// The class does not sum or cap them.
            /// </summary>
            private double drCondPago;
            private double porcDr1;
            private double porcDr2;
            private double porcDr3;
            private double porcDr4;
            /// <summary>
            /// Stored as text. It is not a bool, so code testing it must compare against whatever
            /// string the filling code uses.
            /// </summary>
            private string multipagina;
            /// <summary>
            /// The Bimoneda amounts and parities are separate from Neto, SubTotal, Total and
            /// Paridad. Nothing converts between them, so each has to be set on its own.
            /// </summary>
            private double netoBimoneda;
            private double subtotalBimoneda;
            private double totalBimoneda;
            private double paridadBimoneda;
            private double paridadAdic;
            /// <summary>
            /// Thirty numbered text slots whose setters turn null into "". Slots 31 to 60 further
            /// down do not coerce null, so reading AnalisisE5 from a Documento where null was
            /// assigned gives "", while AnalisisE35 under the same assignment gives null.
            /// </summary>
            private string analisisE1;
            private string analisisE2;
            private string analisisE3;
            private string analisisE4;
            private string analisisE5;
            private string analisisE6;
            private string analisisE7;
            private string analisisE8;
            private string analisisE9;
            private string analisisE10;
            private string analisisE11;
            private string analisisE12;
            private string analisisE13;
            private string analisisE14;
            private string analisisE15;
            private string analisisE16;
            private string analisisE17;
            private string analisisE18;
            private string analisisE19;
            private string analisisE20;
            private string analisisE21;
            private string analisisE22;
            private string analisisE23;
            private string analisisE24;
            private string analisisE25;
            private string analisisE26;
            private string analisisE27;
            private string analisisE28;
            private string analisisE29;
            private string analisisE30;
            private string usuarioAprueba;
            private string idFolioSucursal;
            /// <summary>
            /// Backs SUPER_DR. Its setter turns null into "" like the other early string
            /// properties.
            /// </summary>
            private string sUPER_DR;
            private string usuarioCierre;
            /// <summary>
            /// Like the other DateTime fields, it defaults to DateTime.MinValue. FechaCierre and
            /// FechaAprueba do not depend on UsuarioCierre or UsuarioAprueba being set.
            /// </summary>
            private DateTime fechaCierre;
            private DateTime fechaAprueba;
            private int nroImprimir;
            private string telefono;
            private string fax;
            private string emailc;
            /// <summary>
            /// Integer identifiers that all default to 0. Code that treats 0 as "no id" should be
            /// aware that a freshly built Documento has 0 in every one of them.
            /// </summary>
            private int idSeg_EMPRESA;
            private int idLISTAPRECIO;
            private int idTIPODOCUMENTO_REF;
            private int idDOCUMENTO_REF;
            private int idCON_ENCCOM;
            private int idTIPODOCUMENTO;
            private int id_CTACTE;
            /// <summary>
            /// BoletaIni, BoletaFin and CantAnulados are unconstrained ints. The class does not
            /// check that BoletaIni &lt;= BoletaFin or that CantAnulados fits the span between
            /// them.
            /// </summary>
            private int boletaIni;
            private int boletaFin;
            private int cantAnulados;
            /// <summary>
            /// A string here, while DoctoxProcesObj.Clasificacion is an int.
            /// </summary>
            private string clasificacion;
            /// <summary>
            /// A double that defaults to 0.0. It is not applied to Total by anything in this class.
            /// </summary>
            private double ajusteRedondeo;
            private string ajusteCondPagoEfectivo;
            /// <summary>
            /// Unlike the other dates in this class, FechaAceptacion is a string. Its setter also
            /// does not coerce null, so an unset or null-assigned value reads back as null.
            /// </summary>
            private string fechaAceptacion;
            /// <summary>
            /// A string here, while Documento_D, Documento_P and Documento_V each store IdDocto as
            /// an int. Linking children to the header by this id needs a conversion, and int.Parse
            /// throws on null or non-numeric text.
            /// </summary>
            private string idDocto;
            /// <summary>
            /// AnalisisE31 to AnalisisE60 back properties whose setters store the value unchanged,
            /// including null. Code that concatenates or trims them must handle null, unlike slots
            /// 1 to 30.
            /// </summary>
            private string analisisE31;
            private string analisisE32;
            private string analisisE33;
            private string analisisE34;
            private string analisisE35;
            private string analisisE36;
            private string analisisE37;
            private string analisisE38;
            private string analisisE39;
            private string analisisE40;
            private string analisisE41;
            private string analisisE42;
            private string analisisE43;
            private string analisisE44;
            private string analisisE45;
            private string analisisE46;
            private string analisisE47;
            private string analisisE48;
            private string analisisE49;
            private string analisisE50;
            private string analisisE51;
            private string analisisE52;
            private string analisisE53;
            private string analisisE54;
            private string analisisE55;
            private string analisisE56;
            private string analisisE57;
            private string analisisE58;
            private string analisisE59;
            private string analisisE60;
            /// <summary>
            /// Origen and Origen_Glosa setters replace null with "", like the early string
            /// properties.
            /// </summary>
            private string origen;
            private string origen_glosa;


            /// <summary>
            /// The three lists are created when the Documento is constructed, so ListDetalle.Add
            /// works on a new object without further setup. Their setters accept any list,
            /// including null, and after ListDetalle = null a later Add throws
            /// NullReferenceException.
            /// </summary>
            private List<Documento_D> listDetalle = new List<Documento_D>();
            private List<Documento_P> listPago = new List<Documento_P>();
            private List<Documento_V> listValores = new List<Documento_V>();


            /// <summary>
            /// Every setter written in this form stores "" in place of null. For example, Empresa =
            /// null followed by reading Empresa gives "", not null. The coercion happens only
            /// inside the setter, so a field that is never assigned still reads as null.
            /// </summary>
            public string Empresa { get { return empresa; } set { empresa = value == null ? "" : value; } }
            public string TipoDocto { get { return tipoDocto; } set { tipoDocto = value == null ? "" : value; } }
            /// <summary>
            /// A plain int setter, so no defaulting applies beyond the field's initial 0.
            /// </summary>
            public int Correlativo { get { return correlativo; } set { correlativo = value; } }
            public string CtaCte { get { return ctaCte; } set { ctaCte = value == null ? "" : value; } }         
            public string Numero { get { return numero; } set { numero = value == null ? "" : value; } }
            /// <summary>
            /// DateTime setters take any value, including DateTime.MinValue and DateTime.MaxValue,
            /// without range checks.
            /// </summary>
            public DateTime Fecha { get { return fecha; } set { fecha = value; } }
            public string Proveedor { get { return proveedor; } set { proveedor = value == null ? "" : value; } }
            public string Cliente { get { return cliente; } set { cliente = value == null ? "" : value; } }
            public string Bodega { get { return bodega; } set { bodega = value == null ? "" : value; } }
            public string Bodega2 { get { return bodega2; } set { bodega2 = value == null ? "" : value; } }
            public string Local { get { return local; } set { local = value == null ? "" : value; } }
            public string Comprador { get { return comprador; } set { comprador = value == null ? "" : value; } }
            public string Vendedor { get { return vendedor; } set { vendedor = value == null ? "" : value; } }
            public string CentroCosto { get { return centroCosto; } set { centroCosto = value == null ? "" : value; } }
            public DateTime FechaVcto { get { return fechaVcto; } set { fechaVcto = value; } }
            public string ListaPrecio { get { return listaPrecio; } set { listaPrecio = value == null ? "" : value; } }
            public string Analisis { get { return analisis; } set { analisis = value == null ? "" : value; } }
            public string Zona { get { return zona; } set { zona = value == null ? "" : value; } }
            public string TipoCta { get { return tipoCta; } set { tipoCta = value == null ? "" : value; } }
            public string Moneda { get { return moneda; } set { moneda = value == null ? "" : value; } }
            public double Paridad { get { return paridad; } set { paridad = value; } }
            public string RefTipoDocto { get { return refTipoDocto; } set { refTipoDocto = value == null ? "" : value; } }
            /// <summary>
            /// The getter returns the stored double unchanged. See the field above for the effect
            /// of casting it back to int.
            /// </summary>
            public double RefCorrelativo { get { return refCorrelativo; } set { refCorrelativo = value; } }
            public string ReferenciaExterna { get { return referenciaExterna; } set { referenciaExterna = value == null ? "" : value; } }
            /// <summary>
            /// These numeric setters store the given double as is. NaN and infinities are accepted,
            /// and they propagate through any later arithmetic that uses them.
            /// </summary>
            public double Neto { get { return neto; } set { neto = value; } }
            public double SubTotal { get { return subTotal; } set { subTotal = value; } }
            public double Total { get { return total; } set { total = value; } }
            public double NetoIngreso { get { return netoIngreso; } set { netoIngreso = value; } }
            public double SubTotalIngreso { get { return subTotalIngreso; } set { subTotalIngreso = value; } }
            public double TotalIngreso { get { return totalIngreso; } set { totalIngreso = value; } }
            public string Centraliza { get { return centraliza; } set { centraliza = value == null ? "" : value; } }
            public string Valoriza { get { return valoriza; } set { valoriza = value == null ? "" : value; } }
            public string Costeo { get { return costeo; } set { costeo = value == null ? "" : value; } }
            public string Aprobacion { get { return aprobacion; } set { aprobacion = value == null ? "" : value; } }
            public string TipoComprobante { get { return tipoComprobante; } set { tipoComprobante = value == null ? "" : value; } }
            /// <summary>
            /// Assigning a long here converts implicitly to double. Values beyond 2^53 may be
            /// stored as a nearby representable number.
            /// </summary>
            public double NroComprobante { get { return nroComprobante; } set { nroComprobante = value; } }
            public DateTime FechaComprobante { get { return fechaComprobante; } set { fechaComprobante = value; } }
            public int PeriodoLibro { get { return periodoLibro; } set { periodoLibro = value; } }
            public int FactorMonto { get { return factorMonto; } set { factorMonto = value; } }
            public int FactorMontoProyectado { get { return factorMontoProyectado; } set { factorMontoProyectado = value; } }
            public string TipoCtaCte { get { return tipoCtaCte; } set { tipoCtaCte = value == null ? "" : value; } }
            public string IdCtaCte { get { return idCtaCte; } set { idCtaCte = value == null ? "" : value; } }
            public string Glosa { get { return glosa; } set { glosa = value == null ? "" : value; } }
            public string Comentario1 { get { return comentario1; } set { comentario1 = value == null ? "" : value; } }
            public string Comentario2 { get { return comentario2; } set { comentario2 = value == null ? "" : value; } }
            public string Comentario3 { get { return comentario3; } set { comentario3 = value == null ? "" : value; } }
            public string Comentario4 { get { return comentario4; } set { comentario4 = value == null ? "" : value; } }
            public string Estado { get { return estado; } set { estado = value == null ? "" : value; } }
            public DateTime FechaEstado { get { return fechaEstado; } set { fechaEstado = value; } }
            public int NroMensaje { get { return nroMensaje; } set { nroMensaje = value; } }
            public string Vigencia { get { return vigencia; } set { vigencia = value == null ? "" : value; } }
            public string Emitido { get { return emitido; } set { emitido = value == null ? "" : value; } }
            public double PorcentajeAsignado { get { return porcentajeAsignado; } set { porcentajeAsignado = value; } }
            public string Adjuntos { get { return adjuntos; } set { adjuntos = value == null ? "" : value; } }
            public string Direccion { get { return direccion; } set { direccion = value == null ? "" : value; } }
            public string Ciudad { get { return ciudad; } set { ciudad = value == null ? "" : value; } }
            public string Comuna { get { return comuna; } set { comuna = value == null ? "" : value; } }
            public string EstadoDir { get { return estadoDir; } set { estadoDir = value == null ? "" : value; } }
            public string Pais { get { return pais; } set { pais = value == null ? "" : value; } }
            public string Contacto { get { return contacto; } set { contacto = value == null ? "" : value; } }
            public DateTime FechaModif { get { return fechaModif; } set { fechaModif = value; } }
            public DateTime FechaUModif { get { return fechaUModif; } set { fechaUModif = value; } }
            public string UsuarioModif { get { return usuarioModif; } set { usuarioModif = value == null ? "" : value; } }
            public double ComisionCantidad { get { return comisionCantidad; } set { comisionCantidad = value; } }
            public double ComisionLPrecio { get { return comisionLPrecio; } set { comisionLPrecio = value; } }
            public double ComisionMonto { get { return comisionMonto; } set { comisionMonto = value; } }
            public string Hora { get { return hora; } set { hora = value == null ? "" : value; } }
            public string Caja { get { return caja; } set { caja = value == null ? "" : value; } }
            public double Pago { get { return pago; } set { pago = value; } }
            public double Donacion { get { return donacion; } set { donacion = value; } }
            public int IdApertura { get { return idApertura; } set { idApertura = value; } }
            public double DrCondPago { get { return drCondPago; } set { drCondPago = value; } }
            public double PorcDr1 { get { return porcDr1; } set { porcDr1 = value; } }
            public double PorcDr2 { get { return porcDr2; } set { porcDr2 = value; } }
            public double PorcDr3 { get { return porcDr3; } set { porcDr3 = value; } }
            public double PorcDr4 { get { return porcDr4; } set { porcDr4 = value; } }
            public string Multipagina { get { return multipagina; } set { multipagina = value == null ? "" : value; } }
            public double NetoBimoneda { get { return netoBimoneda; } set { netoBimoneda = value; } }
            public double SubtotalBimoneda { get { return subtotalBimoneda; } set { subtotalBimoneda = value; } }
            public double TotalBimoneda { get { return totalBimoneda; } set { totalBimoneda = value; } }
            public double ParidadBimoneda { get { return paridadBimoneda; } set { paridadBimoneda = value; } }
            public double ParidadAdic { get { return paridadAdic; } set { paridadAdic = value; } }
            public string AnalisisE1 { get { return analisisE1; } set { analisisE1 = value == null ? "" : value; } }
            public string AnalisisE2 { get { return analisisE2; } set { analisisE2 = value == null ? "" : value; } }
            public string AnalisisE3 { get { return analisisE3; } set { analisisE3 = value == null ? "" : value; } }
            public string AnalisisE4 { get { return analisisE4; } set { analisisE4 = value == null ? "" : value; } }
            public string AnalisisE5 { get { return analisisE5; } set { analisisE5 = value == null ? "" : value; } }
            public string AnalisisE6 { get { return analisisE6; } set { analisisE6 = value == null ? "" : value; } }
            public string AnalisisE7 { get { return analisisE7; } set { analisisE7 = value == null ? "" : value; } }
            public string AnalisisE8 { get { return analisisE8; } set { analisisE8 = value == null ? "" : value; } }
            public string AnalisisE9 { get { return analisisE9; } set { analisisE9 = value == null ? "" : value; } }
            public string AnalisisE10 { get { return analisisE10; } set { analisisE10 = value == null ? "" : value; } }
            public string AnalisisE11 { get { return analisisE11; } set { analisisE11 = value == null ? "" : value; } }
            public string AnalisisE12 { get { return analisisE12; } set { analisisE12 = value == null ? "" : value; } }
            public string AnalisisE13 { get { return analisisE13; } set { analisisE13 = value == null ? "" : value; } }
            public string AnalisisE14 { get { return analisisE14; } set { analisisE14 = value == null ? "" : value; } }
            public string AnalisisE15 { get { return analisisE15; } set { analisisE15 = value == null ? "" : value; } }
            public string AnalisisE16 { get { return analisisE16; } set { analisisE16 = value == null ? "" : value; } }
            public string AnalisisE17 { get { return analisisE17; } set { analisisE17 = value == null ? "" : value; } }
            public string AnalisisE18 { get { return analisisE18; } set { analisisE18 = value == null ? "" : value; } }
            public string AnalisisE19 { get { return analisisE19; } set { analisisE19 = value == null ? "" : value; } }
            public string AnalisisE20 { get { return analisisE20; } set { analisisE20 = value == null ? "" : value; } }
            public string AnalisisE21 { get { return analisisE21; } set { analisisE21 = value == null ? "" : value; } }
            public string AnalisisE22 { get { return analisisE22; } set { analisisE22 = value == null ? "" : value; } }
            public string AnalisisE23 { get { return analisisE23; } set { analisisE23 = value == null ? "" : value; } }
            public string AnalisisE24 { get { return analisisE24; } set { analisisE24 = value == null ? "" : value; } }
            public string AnalisisE25 { get { return analisisE25; } set { analisisE25 = value == null ? "" : value; } }
            public string AnalisisE26 { get { return analisisE26; } set { analisisE26 = value == null ? "" : value; } }
            public string AnalisisE27 { get { return analisisE27; } set { analisisE27 = value == null ? "" : value; } }
            public string AnalisisE28 { get { return analisisE28; } set { analisisE28 = value == null ? "" : value; } }
            public string AnalisisE29 { get { return analisisE29; } set { analisisE29 = value == null ? "" : value; } }
            public string AnalisisE30 { get { return analisisE30; } set { analisisE30 = value == null ? "" : value; } }
            public string UsuarioAprueba { get { return usuarioAprueba; } set { usuarioAprueba = value == null ? "" : value; } }
            public string IdFolioSucursal { get { return idFolioSucursal; } set { idFolioSucursal = value == null ? "" : value; } }
            /// <summary>
            /// The setter converts null to "" like its neighbours. The property name keeps the
            /// field's casing with the first letter raised.
            /// </summary>
            public string SUPER_DR { get { return sUPER_DR; } set { sUPER_DR = value == null ? "" : value; } }
            public string UsuarioCierre { get { return usuarioCierre; } set { usuarioCierre = value == null ? "" : value; } }
            public DateTime FechaCierre { get { return fechaCierre; } set { fechaCierre = value; } }
            public DateTime FechaAprueba { get { return fechaAprueba; } set { fechaAprueba = value; } }
            public int NroImprimir { get { return nroImprimir; } set { nroImprimir = value; } }
            public string Telefono { get { return telefono; } set { telefono = value == null ? "" : value; } }
            public string Fax { get { return fax; } set { fax = value == null ? "" : value; } }
            public string Emailc { get { return emailc; } set { emailc = value == null ? "" : value; } }
            public int IdSeg_EMPRESA { get { return idSeg_EMPRESA; } set { idSeg_EMPRESA = value; } }
            public int IdLISTAPRECIO { get { return idLISTAPRECIO; } set { idLISTAPRECIO = value; } }
            public int IdTIPODOCUMENTO_REF { get { return idTIPODOCUMENTO_REF; } set { idTIPODOCUMENTO_REF = value; } }
            public int IdDOCUMENTO_REF { get { return idDOCUMENTO_REF; } set { idDOCUMENTO_REF = value; } }
            public int IdCON_ENCCOM { get { return idCON_ENCCOM; } set { idCON_ENCCOM = value; } }
            public int IdTIPODOCUMENTO { get { return idTIPODOCUMENTO; } set { idTIPODOCUMENTO = value; } }
            public int Id_CTACTE { get { return id_CTACTE; } set { id_CTACTE = value; } }
            public int BoletaIni { get { return boletaIni; } set { boletaIni = value; } }
            public int BoletaFin { get { return boletaFin; } set { boletaFin = value; } }
            public int CantAnulados { get { return cantAnulados; } set { cantAnulados = value; } }
            public string Clasificacion { get { return clasificacion; } set { clasificacion = value == null ? "" : value; } }
            public double AjusteRedondeo { get { return ajusteRedondeo; } set { ajusteRedondeo = value; } }
            public string AjusteCondPagoEfectivo { get { return ajusteCondPagoEfectivo; } set { ajusteCondPagoEfectivo = value == null ? "" : value; } }
            /// <summary>
            /// One of the few Documento string properties without null coercion. FechaAceptacion =
            /// null leaves the field null.
            /// </summary>
            public string FechaAceptacion { get { return fechaAceptacion; } set { fechaAceptacion = value; } }
            /// <summary>
            /// Stores the value as given, including null. Since IdDocto is the string form of an id
            /// that the child classes hold as ints, callers converting it should check for null
            /// first.
            /// </summary>
            public string IdDocto { get { return idDocto; } set { idDocto = value; } }
            /// <summary>
            /// From here through AnalisisE60, setters store the value unchanged. Reading any of
            /// these on a fresh Documento, or after assigning null, returns null.
            /// </summary>
            public string AnalisisE31 { get { return analisisE31; } set { analisisE31 = value; } }
            public string AnalisisE32 { get { return analisisE32; } set { analisisE32 = value; } }
            public string AnalisisE33 { get { return analisisE33; } set { analisisE33 = value; } }
            public string AnalisisE34 { get { return analisisE34; } set { analisisE34 = value; } }
            public string AnalisisE35 { get { return analisisE35; } set { analisisE35 = value; } }
            public string AnalisisE36 { get { return analisisE36; } set { analisisE36 = value; } }
            public string AnalisisE37 { get { return analisisE37; } set { analisisE37 = value; } }
            public string AnalisisE38 { get { return analisisE38; } set { analisisE38 = value; } }
            public string AnalisisE39 { get { return analisisE39; } set { analisisE39 = value; } }
            public string AnalisisE40 { get { return analisisE40; } set { analisisE40 = value; } }
            public string AnalisisE41 { get { return analisisE41; } set { analisisE41 = value; } }
            public string AnalisisE42 { get { return analisisE42; } set { analisisE42 = value; } }
            public string AnalisisE43 { get { return analisisE43; } set { analisisE43 = value; } }
            public string AnalisisE44 { get { return analisisE44; } set { analisisE44 = value; } }
            public string AnalisisE45 { get { return analisisE45; } set { analisisE45 = value; } }
            public string AnalisisE46 { get { return analisisE46; } set { analisisE46 = value; } }
            public string AnalisisE47 { get { return analisisE47; } set { analisisE47 = value; } }
            public string AnalisisE48 { get { return analisisE48; } set { analisisE48 = value; } }
            public string AnalisisE49 { get { return analisisE49; } set { analisisE49 = value; } }
            public string AnalisisE50 { get { return analisisE50; } set { analisisE50 = value; } }
            public string AnalisisE51 { get { return analisisE51; } set { analisisE51 = value; } }
            public string AnalisisE52 { get { return analisisE52; } set { analisisE52 = value; } }
            public string AnalisisE53 { get { return analisisE53; } set { analisisE53 = value; } }
            public string AnalisisE54 { get { return analisisE54; } set { analisisE54 = value; } }
            public string AnalisisE55 { get { return analisisE55; } set { analisisE55 = value; } }
            public string AnalisisE56 { get { return analisisE56; } set { analisisE56 = value; } }
            public string AnalisisE57 { get { return analisisE57; } set { analisisE57 = value; } }
            public string AnalisisE58 { get { return analisisE58; } set { analisisE58 = value; } }
            public string AnalisisE59 { get { return analisisE59; } set { analisisE59 = value; } }
            public string AnalisisE60 { get { return analisisE60; } set { analisisE60 = value; } }
            /// <summary>
            /// Null coercion resumes for Origen and Origen_Glosa, so these read "" after being
            /// given null.
            /// </summary>
            public string Origen { get { return origen; } set { origen = value == null ? "" : value; } }
            public string Origen_Glosa { get { return origen_glosa; } set { origen_glosa = value == null ? "" : value; } }

            /// <summary>
            /// These three properties hand out the live list objects. Changing the returned lists
            /// changes the Documento, and assigning a list shared with another Documento makes both
            /// see the same children.
            /// </summary>
            public List<Documento_D> ListDetalle { get => listDetalle; set => listDetalle = value; }
            /// <summary>
            /// ListPago follows the same rule: it starts as an empty list and holds whatever list,
            /// or null, was last assigned.
            /// </summary>
            public List<Documento_P> ListPago { get => listPago; set => listPago = value; }
            /// <summary>
            /// ListValores follows the same rule as ListDetalle and ListPago.
            /// </summary>
            public List<Documento_V> ListValores { get => listValores; set => listValores = value; }
        }
        #endregion

        #region Documento_D

        /// <summary>
        /// Holds one detail line. Most string setters coerce null to "", while the three reference
        /// properties at the end do not. Numeric fields default to 0 and dates to
        /// DateTime.MinValue. No field is computed from another, so Neto, Impuesto and Total keep
        /// their assigned values even if Cantidad or Precio change.
        /// </summary>
        public class Documento_D
        {
            private string empresa;
            private string tipoDocto;
            /// <summary>
            /// Correlativo, Secuencia and Linea are separate ints with no ordering or uniqueness
            /// check. Two lines in the same list may carry the same Linea value.
            /// </summary>
            private int correlativo;
            private int secuencia;
            private int linea;
            private string producto;
            /// <summary>
            /// Cantidad, Precio and PorcentajeDR are stored independently. Setting Cantidad = 3 and
            /// Precio = 10 does not make SubTotal 30; SubTotal stays at whatever was assigned, or
            /// 0.0 if it never was.
            /// </summary>
            private double cantidad;
            private double precio;
            private double porcentajeDR;
            private double subTotal;
            private double impuesto;
            private double neto;
            private double dRGlobal;
            private double costo;
            private double total;
            /// <summary>
            /// PrecioAjustado is stored alongside Precio. Neither is updated from the other.
            /// </summary>
            private double precioAjustado;
            /// <summary>
            /// UnidadIngreso is text, while the Ingreso amounts that follow are doubles. These
            /// values are kept separate from Cantidad, Precio and the other base amounts, with no
            /// conversion between them.
            /// </summary>
            private string unidadIngreso;
            private double cantidadIngreso;
            private double precioIngreso;
            private double subTotalIngreso;
            private double impuestoIngreso;
            private double netoIngreso;
            private double dRGlobalIngreso;
            private double totalIngreso;
            /// <summary>
            /// Serie and Lote are text with null coerced to "". A line without them reads as ""
            /// once either is assigned null, but as null if they were never assigned.
            /// </summary>
            private string serie;
            private string lote;
            private DateTime fechaVcto;
            /// <summary>
            /// TipoDoctoOrigen is text, while CorrelativoOrigen and SecuenciaOrigen are ints. These
            /// fields are just stored values; nothing here looks up or checks the referenced line.
            /// </summary>
            private string tipoDoctoOrigen;
            private int correlativoOrigen;
            private int secuenciaOrigen;
            private string bodega;
            private string centroCosto;
            private string proceso;
            /// <summary>
            /// FactorInventario and FactorInvProyectado are independent ints that default to 0.
            /// </summary>
            private int factorInventario;
            private int factorInvProyectado;
            private DateTime fechaEntrega;
            /// <summary>
            /// CantidadAsignada has no bound relative to Cantidad. It may be larger, smaller or
            /// negative as assigned.
            /// </summary>
            private double cantidadAsignada;
            private DateTime fecha;
            private int nivel;
            private int secciaProceso;
            private string comentario;
            private string vigente;
            private DateTime fechaModif;
            /// <summary>
            /// Twenty AUX_VALOR text slots, all with null coerced to "". As with the other numbered
            /// groups, each slot has its own field and property, and there is no indexer.
            /// </summary>
            private string aUX_VALOR1;
            private string aUX_VALOR2;
            private string aUX_VALOR3;
            private string aUX_VALOR4;
            private string aUX_VALOR5;
            private string aUX_VALOR6;
            private string aUX_VALOR7;
            private string aUX_VALOR8;
            private string aUX_VALOR9;
            private string aUX_VALOR10;
            private string aUX_VALOR11;
            private string aUX_VALOR12;
            private string aUX_VALOR13;
            private string aUX_VALOR14;
            private string aUX_VALOR15;
            private string aUX_VALOR16;
            private string aUX_VALOR17;
            private string aUX_VALOR18;
            private string aUX_VALOR19;
            private string aUX_VALOR20;
            /// <summary>
            /// Twenty VALOR text slots with the same handling as AUX_VALOR. They are separate from
            /// the AUX_VALOR slots, so setting VALOR1 leaves AUX_VALOR1 unchanged.
            /// </summary>
            private string vALOR1;
            private string vALOR2;
            private string vALOR3;
            private string vALOR4;
            private string vALOR5;
            private string vALOR6;
            private string vALOR7;
            private string vALOR8;
            private string vALOR9;
            private string vALOR10;
            private string vALOR11;
            private string vALOR12;
            private string vALOR13;
            private string vALOR14;
            private string vALOR15;
            private string vALOR16;
            private string vALOR17;
            private string vALOR18;
            private string vALOR19;
            private string vALOR20;
            /// <summary>
            /// CUP is a double that defaults to 0.0. It is separate from Costo and CupBimoneda.
            /// </summary>
            private double cUP;
            /// <summary>
            /// The setters for these location, account, group and transport text fields coerce null
            /// to "".
            /// </summary>
            private string ubicacion;
            private string ubicacion2;
            private string cuenta;
            private string rFGrupo1;
            private string rFGrupo2;
            private string rFGrupo3;
            private string estado_Prod;
            private string placa;
            private string transportista;
            private string tipoPallet;
            private string tipoCaja;
            /// <summary>
            /// FactorImpto is a double that nothing multiplies into Impuesto. Both are stored as
            /// assigned.
            /// </summary>
            private double factorImpto;
            private string seriePrint;
            /// <summary>
            /// The Bimoneda line amounts mirror the base amounts but are filled independently. A
            /// change to Precio leaves PrecioBimoneda as it was.
            /// </summary>
            private double precioBimoneda;
            private double subtotalBimoneda;
            private double impuestoBimoneda;
            private double netoBimoneda;
            private double drGlobalBimoneda;
            private double totalBimoneda;
            private double precioListaP;
            /// <summary>
            /// Analisis1 to Analisis20 are text slots with null coerced to "". Slots 21 to 30 below
            /// behave the same way.
            /// </summary>
            private string analisis1;
            private string analisis2;
            private string analisis3;
            private string analisis4;
            private string analisis5;
            private string analisis6;
            private string analisis7;
            private string analisis8;
            private string analisis9;
            private string analisis10;
            private string analisis11;
            private string analisis12;
            private string analisis13;
            private string analisis14;
            private string analisis15;
            private string analisis16;
            private string analisis17;
            private string analisis18;
            private string analisis19;
            private string analisis20;
            /// <summary>
            /// UniMedDynamic is a double that defaults to 0.0.
            /// </summary>
            private double uniMedDynamic;
            private string prodAlias;
            /// <summary>
            /// FechaVigenciaLp defaults to DateTime.MinValue like the other dates.
            /// </summary>
            private DateTime fechaVigenciaLp;
            private string loteDestino;
            private string serieDestino;
            private string doctoOrigenVal;
            /// <summary>
            /// DRGlobal1 to DRGlobal5 exist in three parallel sets: base, Ingreso and Bimoneda. All
            /// fifteen are separate doubles, and none is derived from DRGlobal or from another set.
            /// </summary>
            private double dRGlobal1;
            private double dRGlobal2;
            private double dRGlobal3;
            private double dRGlobal4;
            private double dRGlobal5;
            private double dRGlobal1Ingreso;
            private double dRGlobal2Ingreso;
            private double dRGlobal3Ingreso;
            private double dRGlobal4Ingreso;
            private double dRGlobal5Ingreso;
            private double dRGlobal1Bimoneda;
            private double dRGlobal2Bimoneda;
            private double dRGlobal3Bimoneda;
            private double dRGlobal4Bimoneda;
            private double dRGlobal5Bimoneda;
            /// <summary>
            /// The numbered series starts at 2 because the first percentage is the PorcentajeDR
            /// property above. Code iterating over percentages 1 to 5 has to read PorcentajeDR for
            /// the first one.
            /// </summary>
            private double porcentajeDr2;
            private double porcentajeDr3;
            private double porcentajeDr4;
            private double porcentajeDr5;
            /// <summary>
            /// ValPorcentajeDr1 to ValPorcentajeDr5 also come in base, Ingreso and Bimoneda sets.
            /// Like the percentages, they are stored values; nothing computes them from the
            /// percentage fields.
            /// </summary>
            private double valPorcentajeDr1;
            private double valPorcentajeDr2;
            private double valPorcentajeDr3;
            private double valPorcentajeDr4;
            private double valPorcentajeDr5;
            private double valPorcentajeDr1Ingreso;
            private double valPorcentajeDr2Ingreso;
            private double valPorcentajeDr3Ingreso;
            private double valPorcentajeDr4Ingreso;
            private double valPorcentajeDr5Ingreso;
            private double valPorcentajeDr1Bimoneda;
            private double valPorcentajeDr2Bimoneda;
            private double valPorcentajeDr3Bimoneda;
            private double valPorcentajeDr4Bimoneda;
            private double valPorcentajeDr5Bimoneda;
            /// <summary>
            /// CostoBimoneda and CupBimoneda pair with Costo and CUP but are set independently.
            /// </summary>
            private double costoBimoneda;
            private double cupBimoneda;
            /// <summary>
            /// MontoAsignado and the later MontoAsignadoIngreso are independent doubles.
            /// </summary>
            private double montoAsignado;
            private string analisis21;
            private string analisis22;
            private string analisis23;
            private string analisis24;
            private string analisis25;
            private string analisis26;
            private string analisis27;
            private string analisis28;
            private string analisis29;
            private string analisis30;
            /// <summary>
            /// Receta is text. CuotaContrato and SecuenciaKit are ints that default to 0.
            /// </summary>
            private string receta;
            private int cuotaContrato;
            private int secuenciaKit;
            /// <summary>
            /// IdDocto is an int here, while Documento.IdDocto is a string. Matching a line to its
            /// header by this id needs a conversion, for example int.Parse on the header value,
            /// which throws if that value is null or not numeric.
            /// </summary>
            private int idDocto;
            private int idDoctoDet;
            private double montoAsignadoIngreso;
            /// <summary>
            /// OrigenIngreso and OrigenCodigo are text with null coerced to "".
            /// </summary>
            private string origenIngreso;
            private string origenCodigo;
            /// <summary>
            /// tOTALRECAR and dESCPRORRA are doubles behind the upper-case TOTALRECAR and
            /// DESCPRORRA properties. They default to 0.0.
            /// </summary>
            private double tOTALRECAR;
            private double dESCPRORRA;
            /// <summary>
            /// These integer ids default to 0. This class has only IdTIPODOCUMENTO and no
            /// mixed-case IdTipoDocumento, unlike Documento_V.
            /// </summary>
            private int idSEG_EMPRESA;
            private int idTIPODOCUMENTO;
            private int idPRODUCTO;
            /// <summary>
            /// These three reference fields are strings, and CorrelativoRef is text even though
            /// Correlativo is an int. Their properties store null as is.
            /// </summary>
            private string tipoDoctoRef;
            private string correlativoRef;
            private string numeroRef;



            /// <summary>
            /// Setters in this style replace null with "". For example, Producto = null then
            /// reading Producto gives "". A line whose Producto was never assigned still reads
            /// null, because the field has no initializer.
            /// </summary>
            public string Empresa { get { return empresa; } set { empresa = value == null ? "" : value; } }
            public string TipoDocto { get { return tipoDocto; } set { tipoDocto = value == null ? "" : value; } }
            /// <summary>
            /// Int setters accept any value, including negatives and 0.
            /// </summary>
            public int Correlativo { get { return correlativo; } set { correlativo = value; } }
            public int Secuencia { get { return secuencia; } set { secuencia = value; } }
            public int Linea { get { return linea; } set { linea = value; } }
            public string Producto { get { return producto; } set { producto = value == null ? "" : value; } }
            /// <summary>
            /// Double setters store any double, including NaN, which then compares unequal to every
            /// value, itself included.
            /// </summary>
            public double Cantidad { get { return cantidad; } set { cantidad = value; } }
            public double Precio { get { return precio; } set { precio = value; } }
            public double PorcentajeDR { get { return porcentajeDR; } set { porcentajeDR = value; } }
            public double SubTotal { get { return subTotal; } set { subTotal = value; } }
            public double Impuesto { get { return impuesto; } set { impuesto = value; } }
            public double Neto { get { return neto; } set { neto = value; } }
            public double DRGlobal { get { return dRGlobal; } set { dRGlobal = value; } }
            public double Costo { get { return costo; } set { costo = value; } }
            public double Total { get { return total; } set { total = value; } }
            public double PrecioAjustado { get { return precioAjustado; } set { precioAjustado = value; } }
            public string UnidadIngreso { get { return unidadIngreso; } set { unidadIngreso = value == null ? "" : value; } }
            public double CantidadIngreso { get { return cantidadIngreso; } set { cantidadIngreso = value; } }
            public double PrecioIngreso { get { return precioIngreso; } set { precioIngreso = value; } }
            public double SubTotalIngreso { get { return subTotalIngreso; } set { subTotalIngreso = value; } }
            public double ImpuestoIngreso { get { return impuestoIngreso; } set { impuestoIngreso = value; } }
            public double NetoIngreso { get { return netoIngreso; } set { netoIngreso = value; } }
            public double DRGlobalIngreso { get { return dRGlobalIngreso; } set { dRGlobalIngreso = value; } }
            public double TotalIngreso { get { return totalIngreso; } set { totalIngreso = value; } }
            public string Serie { get { return serie; } set { serie = value == null ? "" : value; } }
            public string Lote { get { return lote; } set { lote = value == null ? "" : value; } }
            public DateTime FechaVcto { get { return fechaVcto; } set { fechaVcto = value; } }
            public string TipoDoctoOrigen { get { return tipoDoctoOrigen; } set { tipoDoctoOrigen = value == null ? "" : value; } }
            public int CorrelativoOrigen { get { return correlativoOrigen; } set { correlativoOrigen = value; } }
            public int SecuenciaOrigen { get { return secuenciaOrigen; } set { secuenciaOrigen = value; } }
            public string Bodega { get { return bodega; } set { bodega = value == null ? "" : value; } }
            public string CentroCosto { get { return centroCosto; } set { centroCosto = value == null ? "" : value; } }
            public string Proceso { get { return proceso; } set { proceso = value == null ? "" : value; } }
            public int FactorInventario { get { return factorInventario; } set { factorInventario = value; } }
            public int FactorInvProyectado { get { return factorInvProyectado; } set { factorInvProyectado = value; } }
            public DateTime FechaEntrega { get { return fechaEntrega; } set { fechaEntrega = value; } }
            public double CantidadAsignada { get { return cantidadAsignada; } set { cantidadAsignada = value; } }
            public DateTime Fecha { get { return fecha; } set { fecha = value; } }
            public int Nivel { get { return nivel; } set { nivel = value; } }
            public int SecciaProceso { get { return secciaProceso; } set { secciaProceso = value; } }
            public string Comentario { get { return comentario; } set { comentario = value == null ? "" : value; } }
            public string Vigente { get { return vigente; } set { vigente = value == null ? "" : value; } }
            public DateTime FechaModif { get { return fechaModif; } set { fechaModif = value; } }
            public string AUX_VALOR1 { get { return aUX_VALOR1; } set { aUX_VALOR1 = value == null ? "" : value; } }
            public string AUX_VALOR2 { get { return aUX_VALOR2; } set { aUX_VALOR2 = value == null ? "" : value; } }
            public string AUX_VALOR3 { get { return aUX_VALOR3; } set { aUX_VALOR3 = value == null ? "" : value; } }
            public string AUX_VALOR4 { get { return aUX_VALOR4; } set { aUX_VALOR4 = value == null ? "" : value; } }
            public string AUX_VALOR5 { get { return aUX_VALOR5; } set { aUX_VALOR5 = value == null ? "" : value; } }
            public string AUX_VALOR6 { get { return aUX_VALOR6; } set { aUX_VALOR6 = value == null ? "" : value; } }
            public string AUX_VALOR7 { get { return aUX_VALOR7; } set { aUX_VALOR7 = value == null ? "" : value; } }
            public string AUX_VALOR8 { get { return aUX_VALOR8; } set { aUX_VALOR8 = value == null ? "" : value; } }
            public string AUX_VALOR9 { get { return aUX_VALOR9; } set { aUX_VALOR9 = value == null ? "" : value; } }
            public string AUX_VALOR10 { get { return aUX_VALOR10; } set { aUX_VALOR10 = value == null ? "" : value; } }
            public string AUX_VALOR11 { get { return aUX_VALOR11; } set { aUX_VALOR11 = value == null ? "" : value; } }
            public string AUX_VALOR12 { get { return aUX_VALOR12; } set { aUX_VALOR12 = value == null ? "" : value; } }
            public string AUX_VALOR13 { get { return aUX_VALOR13; } set { aUX_VALOR13 = value == null ? "" : value; } }
            public string AUX_VALOR14 { get { return aUX_VALOR14; } set { aUX_VALOR14 = value == null ? "" : value; } }
            public string AUX_VALOR15 { get { return aUX_VALOR15; } set { aUX_VALOR15 = value == null ? "" : value; } }
            public string AUX_VALOR16 { get { return aUX_VALOR16; } set { aUX_VALOR16 = value == null ? "" : value; } }
            public string AUX_VALOR17 { get { return aUX_VALOR17; } set { aUX_VALOR17 = value == null ? "" : value; } }
            public string AUX_VALOR18 { get { return aUX_VALOR18; } set { aUX_VALOR18 = value == null ? "" : value; } }
            public string AUX_VALOR19 { get { return aUX_VALOR19; } set { aUX_VALOR19 = value == null ? "" : value; } }
            public string AUX_VALOR20 { get { return aUX_VALOR20; } set { aUX_VALOR20 = value == null ? "" : value; } }
            public string VALOR1 { get { return vALOR1; } set { vALOR1 = value == null ? "" : value; } }
            public string VALOR2 { get { return vALOR2; } set { vALOR2 = value == null ? "" : value; } }
            public string VALOR3 { get { return vALOR3; } set { vALOR3 = value == null ? "" : value; } }
            public string VALOR4 { get { return vALOR4; } set { vALOR4 = value == null ? "" : value; } }
            public string VALOR5 { get { return vALOR5; } set { vALOR5 = value == null ? "" : value; } }
            public string VALOR6 { get { return vALOR6; } set { vALOR6 = value == null ? "" : value; } }
            public string VALOR7 { get { return vALOR7; } set { vALOR7 = value == null ? "" : value; } }
            public string VALOR8 { get { return vALOR8; } set { vALOR8 = value == null ? "" : value; } }
            public string VALOR9 { get { return vALOR9; } set { vALOR9 = value == null ? "" : value; } }
            public string VALOR10 { get { return vALOR10; } set { vALOR10 = value == null ? "" : value; } }
            public string VALOR11 { get { return vALOR11; } set { vALOR11 = value == null ? "" : value; } }
            public string VALOR12 { get { return vALOR12; } set { vALOR12 = value == null ? "" : value; } }
            public string VALOR13 { get { return vALOR13; } set { vALOR13 = value == null ? "" : value; } }
            public string VALOR14 { get { return vALOR14; } set { vALOR14 = value == null ? "" : value; } }
            public string VALOR15 { get { return vALOR15; } set { vALOR15 = value == null ? "" : value; } }
            public string VALOR16 { get { return vALOR16; } set { vALOR16 = value == null ? "" : value; } }
            public string VALOR17 { get { return vALOR17; } set { vALOR17 = value == null ? "" : value; } }
            public string VALOR18 { get { return vALOR18; } set { vALOR18 = value == null ? "" : value; } }
            public string VALOR19 { get { return vALOR19; } set { vALOR19 = value == null ? "" : value; } }
            public string VALOR20 { get { return vALOR20; } set { vALOR20 = value == null ? "" : value; } }
            public double CUP { get { return cUP; } set { cUP = value; } }
            public string Ubicacion { get { return ubicacion; } set { ubicacion = value == null ? "" : value; } }
            public string Ubicacion2 { get { return ubicacion2; } set { ubicacion2 = value == null ? "" : value; } }
            public string Cuenta { get { return cuenta; } set { cuenta = value == null ? "" : value; } }
            public string RFGrupo1 { get { return rFGrupo1; } set { rFGrupo1 = value == null ? "" : value; } }
            public string RFGrupo2 { get { return rFGrupo2; } set { rFGrupo2 = value == null ? "" : value; } }
            public string RFGrupo3 { get { return rFGrupo3; } set { rFGrupo3 = value == null ? "" : value; } }
            public string Estado_Prod { get { return estado_Prod; } set { estado_Prod = value == null ? "" : value; } }
            public string Placa { get { return placa; } set { placa = value == null ? "" : value; } }
            public string Transportista { get { return transportista; } set { transportista = value == null ? "" : value; } }
            public string TipoPallet { get { return tipoPallet; } set { tipoPallet = value == null ? "" : value; } }
            public string TipoCaja { get { return tipoCaja; } set { tipoCaja = value == null ? "" : value; } }
            public double FactorImpto { get { return factorImpto; } set { factorImpto = value; } }
            public string SeriePrint { get { return seriePrint; } set { seriePrint = value == null ? "" : value; } }
            public double PrecioBimoneda { get { return precioBimoneda; } set { precioBimoneda = value; } }
            public double SubtotalBimoneda { get { return subtotalBimoneda; } set { subtotalBimoneda = value; } }
            public double ImpuestoBimoneda { get { return impuestoBimoneda; } set { impuestoBimoneda = value; } }
            public double NetoBimoneda { get { return netoBimoneda; } set { netoBimoneda = value; } }
            public double DrGlobalBimoneda { get { return drGlobalBimoneda; } set { drGlobalBimoneda = value; } }
            public double TotalBimoneda { get { return totalBimoneda; } set { totalBimoneda = value; } }
            public double PrecioListaP { get { return precioListaP; } set { precioListaP = value; } }
            public string Analisis1 { get { return analisis1; } set { analisis1 = value == null ? "" : value; } }
            public string Analisis2 { get { return analisis2; } set { analisis2 = value == null ? "" : value; } }
            public string Analisis3 { get { return analisis3; } set { analisis3 = value == null ? "" : value; } }
            public string Analisis4 { get { return analisis4; } set { analisis4 = value == null ? "" : value; } }
            public string Analisis5 { get { return analisis5; } set { analisis5 = value == null ? "" : value; } }
            public string Analisis6 { get { return analisis6; } set { analisis6 = value == null ? "" : value; } }
            public string Analisis7 { get { return analisis7; } set { analisis7 = value == null ? "" : value; } }
            public string Analisis8 { get { return analisis8; } set { analisis8 = value == null ? "" : value; } }
            public string Analisis9 { get { return analisis9; } set { analisis9 = value == null ? "" : value; } }
            public string Analisis10 { get { return analisis10; } set { analisis10 = value == null ? "" : value; } }
            public string Analisis11 { get { return analisis11; } set { analisis11 = value == null ? "" : value; } }
            public string Analisis12 { get { return analisis12; } set { analisis12 = value == null ? "" : value; } }
            public string Analisis13 { get { return analisis13; } set { analisis13 = value == null ? "" : value; } }
            public string Analisis14 { get { return analisis14; } set { analisis14 = value == null ? "" : value; } }
            public string Analisis15 { get { return analisis15; } set { analisis15 = value == null ? "" : value; } }
            public string Analisis16 { get { return analisis16; } set { analisis16 = value == null ? "" : value; } }
            public string Analisis17 { get { return analisis17; } set { analisis17 = value == null ? "" : value; } }
            public string Analisis18 { get { return analisis18; } set { analisis18 = value == null ? "" : value; } }
            public string Analisis19 { get { return analisis19; } set { analisis19 = value == null ? "" : value; } }
            public string Analisis20 { get { return analisis20; } set { analisis20 = value == null ? "" : value; } }
            public double UniMedDynamic { get { return uniMedDynamic; } set { uniMedDynamic = value; } }
            public string ProdAlias { get { return prodAlias; } set { prodAlias = value == null ? "" : value; } }
            public DateTime FechaVigenciaLp { get { return fechaVigenciaLp; } set { fechaVigenciaLp = value; } }
            public string LoteDestino { get { return loteDestino; } set { loteDestino = value == null ? "" : value; } }
            public string SerieDestino { get { return serieDestino; } set { serieDestino = value == null ? "" : value; } }
            public string DoctoOrigenVal { get { return doctoOrigenVal; } set { doctoOrigenVal = value == null ? "" : value; } }
            public double DRGlobal1 { get { return dRGlobal1; } set { dRGlobal1 = value; } }
            public double DRGlobal2 { get { return dRGlobal2; } set { dRGlobal2 = value; } }
            public double DRGlobal3 { get { return dRGlobal3; } set { dRGlobal3 = value; } }
            public double DRGlobal4 { get { return dRGlobal4; } set { dRGlobal4 = value; } }
            public double DRGlobal5 { get { return dRGlobal5; } set { dRGlobal5 = value; } }
            public double DRGlobal1Ingreso { get { return dRGlobal1Ingreso; } set { dRGlobal1Ingreso = value; } }
            public double DRGlobal2Ingreso { get { return dRGlobal2Ingreso; } set { dRGlobal2Ingreso = value; } }
            public double DRGlobal3Ingreso { get { return dRGlobal3Ingreso; } set { dRGlobal3Ingreso = value; } }
            public double DRGlobal4Ingreso { get { return dRGlobal4Ingreso; } set { dRGlobal4Ingreso = value; } }
            public double DRGlobal5Ingreso { get { return dRGlobal5Ingreso; } set { dRGlobal5Ingreso = value; } }
            public double DRGlobal1Bimoneda { get { return dRGlobal1Bimoneda; } set { dRGlobal1Bimoneda = value; } }
            public double DRGlobal2Bimoneda { get { return dRGlobal2Bimoneda; } set { dRGlobal2Bimoneda = value; } }
            public double DRGlobal3Bimoneda { get { return dRGlobal3Bimoneda; } set { dRGlobal3Bimoneda = value; } }
            public double DRGlobal4Bimoneda { get { return dRGlobal4Bimoneda; } set { dRGlobal4Bimoneda = value; } }
            public double DRGlobal5Bimoneda { get { return dRGlobal5Bimoneda; } set { dRGlobal5Bimoneda = value; } }
            public double PorcentajeDr2 { get { return porcentajeDr2; } set { porcentajeDr2 = value; } }
            public double PorcentajeDr3 { get { return porcentajeDr3; } set { porcentajeDr3 = value; } }
            public double PorcentajeDr4 { get { return porcentajeDr4; } set { porcentajeDr4 = value; } }
            public double PorcentajeDr5 { get { return porcentajeDr5; } set { porcentajeDr5 = value; } }
            public double ValPorcentajeDr1 { get { return valPorcentajeDr1; } set { valPorcentajeDr1 = value; } }
            public double ValPorcentajeDr2 { get { return valPorcentajeDr2; } set { valPorcentajeDr2 = value; } }
            public double ValPorcentajeDr3 { get { return valPorcentajeDr3; } set { valPorcentajeDr3 = value; } }
            public double ValPorcentajeDr4 { get { return valPorcentajeDr4; } set { valPorcentajeDr4 = value; } }
            public double ValPorcentajeDr5 { get { return valPorcentajeDr5; } set { valPorcentajeDr5 = value; } }
            public double ValPorcentajeDr1Ingreso { get { return valPorcentajeDr1Ingreso; } set { valPorcentajeDr1Ingreso = value; } }
            public double ValPorcentajeDr2Ingreso { get { return valPorcentajeDr2Ingreso; } set { valPorcentajeDr2Ingreso = value; } }
            public double ValPorcentajeDr3Ingreso { get { return valPorcentajeDr3Ingreso; } set { valPorcentajeDr3Ingreso = value; } }
            public double ValPorcentajeDr4Ingreso { get { return valPorcentajeDr4Ingreso; } set { valPorcentajeDr4Ingreso = value; } }
            public double ValPorcentajeDr5Ingreso { get { return valPorcentajeDr5Ingreso; } set { valPorcentajeDr5Ingreso = value; } }
            public double ValPorcentajeDr1Bimoneda { get { return valPorcentajeDr1Bimoneda; } set { valPorcentajeDr1Bimoneda = value; } }
            public double ValPorcentajeDr2Bimoneda { get { return valPorcentajeDr2Bimoneda; } set { valPorcentajeDr2Bimoneda = value; } }
            public double ValPorcentajeDr3Bimoneda { get { return valPorcentajeDr3Bimoneda; } set { valPorcentajeDr3Bimoneda = value; } }
            public double ValPorcentajeDr4Bimoneda { get { return valPorcentajeDr4Bimoneda; } set { valPorcentajeDr4Bimoneda = value; } }
            public double ValPorcentajeDr5Bimoneda { get { return valPorcentajeDr5Bimoneda; } set { valPorcentajeDr5Bimoneda = value; } }
            public double CostoBimoneda { get { return costoBimoneda; } set { costoBimoneda = value; } }
            public double CupBimoneda { get { return cupBimoneda; } set { cupBimoneda = value; } }
            public double MontoAsignado { get { return montoAsignado; } set { montoAsignado = value; } }
            public string Analisis21 { get { return analisis21; } set { analisis21 = value == null ? "" : value; } }
            public string Analisis22 { get { return analisis22; } set { analisis22 = value == null ? "" : value; } }
            public string Analisis23 { get { return analisis23; } set { analisis23 = value == null ? "" : value; } }
            public string Analisis24 { get { return analisis24; } set { analisis24 = value == null ? "" : value; } }
            public string Analisis25 { get { return analisis25; } set { analisis25 = value == null ? "" : value; } }
            public string Analisis26 { get { return analisis26; } set { analisis26 = value == null ? "" : value; } }
            public string Analisis27 { get { return analisis27; } set { analisis27 = value == null ? "" : value; } }
            public string Analisis28 { get { return analisis28; } set { analisis28 = value == null ? "" : value; } }
            public string Analisis29 { get { return analisis29; } set { analisis29 = value == null ? "" : value; } }
            public string Analisis30 { get { return analisis30; } set { analisis30 = value == null ? "" : value; } }
            public string Receta { get { return receta; } set { receta = value == null ? "" : value; } }
            public int CuotaContrato { get { return cuotaContrato; } set { cuotaContrato = value; } }
            public int SecuenciaKit { get { return secuenciaKit; } set { secuenciaKit = value; } }
            public int IdDocto { get { return idDocto; } set { idDocto = value; } }
            public int IdDoctoDet { get { return idDoctoDet; } set { idDoctoDet = value; } }
            public double MontoAsignadoIngreso { get { return montoAsignadoIngreso; } set { montoAsignadoIngreso = value; } }
            public string OrigenIngreso { get { return origenIngreso; } set { origenIngreso = value == null ? "" : value; } }
            public string OrigenCodigo { get { return origenCodigo; } set { origenCodigo = value == null ? "" : value; } }
            public double TOTALRECAR { get { return tOTALRECAR; } set { tOTALRECAR = value; } }
            public double DESCPRORRA { get { return dESCPRORRA; } set { dESCPRORRA = value; } }
            public int IdSEG_EMPRESA { get { return idSEG_EMPRESA; } set { idSEG_EMPRESA = value; } }
            public int IdTIPODOCUMENTO { get { return idTIPODOCUMENTO; } set { idTIPODOCUMENTO = value; } }
            public int IdPRODUCTO { get { return idPRODUCTO; } set { idPRODUCTO = value; } }
            /// <summary>
            /// These last three properties use expression bodies and do not coerce null.
            /// TipoDoctoRef = null stores null, unlike TipoDoctoOrigen above, which would store "".
            /// </summary>
            public string TipoDoctoRef { get => tipoDoctoRef; set => tipoDoctoRef = value; }
            public string CorrelativoRef { get => correlativoRef; set => correlativoRef = value; }
            public string NumeroRef { get => numeroRef; set => numeroRef = value; }
        }

    #endregion

        #region Documento_P

        /// <summary>
        /// Holds one payment row for a Documento. Every string setter coerces null to "", numeric
        /// fields default to 0, and date fields default to DateTime.MinValue. Nothing here sums
        /// rows or checks them against Documento.Total.
        /// </summary>
        public class Documento_P
        {
            private string empresa;
            private string tipoDocto;
            /// <summary>
            /// Correlativo and Linea are ints with no uniqueness check across the rows of a list.
            /// </summary>
            private int correlativo;
            private int linea;
            private string codigoPago;
            private string tipoPago;
            /// <summary>
            /// FechaVcto is a DateTime, while FechaVctoTarjeta further down is a string. The two
            /// are handled differently: an unset FechaVcto reads DateTime.MinValue, and an unset
            /// FechaVctoTarjeta reads null.
            /// </summary>
            private DateTime fechaVcto;
            /// <summary>
            /// Monto, MontoIngreso, MontoBimoneda and AjusteBimoneda are independent doubles.
            /// Setting one does not change the others.
            /// </summary>
            private double monto;
            private double montoIngreso;
            private string tipoDoctoPago;
            private string nroDoctoPago;
            private string cuenta;
            private double montoBimoneda;
            private double ajusteBimoneda;
            private string entidad;
            private string numAutoriza;
            private string cuentaPago;
            /// <summary>
            /// Held as text, so its format is whatever the filling code supplies. Its setter turns
            /// null into "".
            /// </summary>
            private string fechaVctoTarjeta;
            private string propietarioTarjeta;
            /// <summary>
            /// FechaVctoDocto is a separate DateTime from FechaVcto, and both default to
            /// DateTime.MinValue.
            /// </summary>
            private DateTime fechaVctoDocto;
            private string rutComprador;
            private string rutGirador;
            /// <summary>
            /// MonedaPago, MontoPago and ParidadPago are stored separately. MontoPago is not
            /// derived from Monto and ParidadPago, so for example Monto = 100 with ParidadPago = 2
            /// leaves MontoPago at 0.0 unless it is set.
            /// </summary>
            private string monedaPago;
            private double montoPago;
            private double paridadPago;
            /// <summary>
            /// Free text with null coerced to "".
            /// </summary>
            private string valorGenerico;
            /// <summary>
            /// LineaTipo is an int that defaults to 0, separate from Linea.
            /// </summary>
            private int lineaTipo;
            private int idDocto;
            private int idSeg_Empresa;
            private int idTipoDocumento;
            /// <summary>
            /// The id fields default to 0. IdDocto is an int here, while Documento.IdDocto is a
            /// string.
            /// </summary>
            private int idDoctoPag;



            /// <summary>
            /// Every string property in this class coerces null to "" on set. Reads of
            /// never-assigned strings still return null.
            /// </summary>
            public string Empresa { get { return empresa; } set { empresa = value == null ? "" : value; } }
            public string TipoDocto { get { return tipoDocto; } set { tipoDocto = value == null ? "" : value; } }
            public int Correlativo { get { return correlativo; } set { correlativo = value; } }
            public int Linea { get { return linea; } set { linea = value; } }
            public string CodigoPago { get { return codigoPago; } set { codigoPago = value == null ? "" : value; } }
            public string TipoPago { get { return tipoPago; } set { tipoPago = value == null ? "" : value; } }
            public DateTime FechaVcto { get { return fechaVcto; } set { fechaVcto = value; } }
            public double Monto { get { return monto; } set { monto = value; } }
            public double MontoIngreso { get { return montoIngreso; } set { montoIngreso = value; } }
            public string TipoDoctoPago { get { return tipoDoctoPago; } set { tipoDoctoPago = value == null ? "" : value; } }
            public string NroDoctoPago { get { return nroDoctoPago; } set { nroDoctoPago = value == null ? "" : value; } }
            public string Cuenta { get { return cuenta; } set { cuenta = value == null ? "" : value; } }
            public double MontoBimoneda { get { return montoBimoneda; } set { montoBimoneda = value; } }
            public double AjusteBimoneda { get { return ajusteBimoneda; } set { ajusteBimoneda = value; } }
            public string Entidad { get { return entidad; } set { entidad = value == null ? "" : value; } }
            public string NumAutoriza { get { return numAutoriza; } set { numAutoriza = value == null ? "" : value; } }
            public string CuentaPago { get { return cuentaPago; } set { cuentaPago = value == null ? "" : value; } }
            /// <summary>
            /// Coerces null to "" even though it holds a date-like value.
            /// </summary>
            public string FechaVctoTarjeta { get { return fechaVctoTarjeta; } set { fechaVctoTarjeta = value == null ? "" : value; } }
            public string PropietarioTarjeta { get { return propietarioTarjeta; } set { propietarioTarjeta = value == null ? "" : value; } }
            public DateTime FechaVctoDocto { get { return fechaVctoDocto; } set { fechaVctoDocto = value; } }
            public string RutComprador { get { return rutComprador; } set { rutComprador = value == null ? "" : value; } }
            public string RutGirador { get { return rutGirador; } set { rutGirador = value == null ? "" : value; } }
            public string MonedaPago { get { return monedaPago; } set { monedaPago = value == null ? "" : value; } }
            public double MontoPago { get { return montoPago; } set { montoPago = value; } }
            public double ParidadPago { get { return paridadPago; } set { paridadPago = value; } }
            public string ValorGenerico { get { return valorGenerico; } set { valorGenerico = value == null ? "" : value; } }
            /// <summary>
            /// A plain int that accepts any value.
            /// </summary>
            public int LineaTipo { get { return lineaTipo; } set { lineaTipo = value; } }
            public int IdDocto { get { return idDocto; } set { idDocto = value; } }
            public int IdSeg_Empresa { get { return idSeg_Empresa; } set { idSeg_Empresa = value; } }
            public int IdTipoDocumento { get { return idTipoDocumento; } set { idTipoDocumento = value; } }
            public int IdDoctoPag { get { return idDoctoPag; } set { idDoctoPag = value; } }
        }

        #endregion

        #region Documento_V

        /// <summary>
        /// Holds one named value row for a Documento. String setters coerce null to "". Monto,
        /// Ajuste and their Ingreso and Bimoneda variants are independent doubles that are not
        /// applied to the header totals by this class.
        /// </summary>
        public class Documento_V
        {
            private string empresa;
            private string tipoDocto;
            private int correlativo;
            private string nombre;
            /// <summary>
            /// Orden and Factor are ints that default to 0. No sorting by Orden happens here, so
            /// list order is insertion order unless a caller sorts the list.
            /// </summary>
            private int orden;
            private int factor;
            /// <summary>
            /// Monto and Ajuste are separate values. Nothing adds Ajuste into Monto.
            /// </summary>
            private double monto;
            private double montoIngreso;
            private double ajuste;
            private double ajusteIngreso;
            private string texto;
            /// <summary>
            /// Porcentaje is a double with no range check, and it is not used to compute Monto.
            /// </summary>
            private double porcentaje;
            private double montoBimoneda;
            private double ajusteBimoneda;
            private int idDocto;
            private int idSeg_Empresa;
            /// <summary>
            /// idTipoDocumento and idTIPODOCUMENTO are different fields because C# names are
            /// case-sensitive. Assigning 7 through IdTipoDocumento leaves IdTIPODOCUMENTO at 0, and
            /// the reverse also holds.
            /// </summary>
            private int idTipoDocumento;
            private int idDoctoVal;
            private int idTIPODOCUMENTO;




            /// <summary>
            /// String setters follow the null-to-"" pattern. Integer and double setters store
            /// values as given.
            /// </summary>
            public string Empresa { get { return empresa; } set { empresa = value == null ? "" : value; } }
            public string TipoDocto { get { return tipoDocto; } set { tipoDocto = value == null ? "" : value; } }
            public int Correlativo { get { return correlativo; } set { correlativo = value; } }
            public string Nombre { get { return nombre; } set { nombre = value == null ? "" : value; } }
            public int Orden { get { return orden; } set { orden = value; } }
            public int Factor { get { return factor; } set { factor = value; } }
            public double Monto { get { return monto; } set { monto = value; } }
            public double MontoIngreso { get { return montoIngreso; } set { montoIngreso = value; } }
            public double Ajuste { get { return ajuste; } set { ajuste = value; } }
            public double AjusteIngreso { get { return ajusteIngreso; } set { ajusteIngreso = value; } }
            public string Texto { get { return texto; } set { texto = value == null ? "" : value; } }
            public double Porcentaje { get { return porcentaje; } set { porcentaje = value; } }
            public double MontoBimoneda { get { return montoBimoneda; } set { montoBimoneda = value; } }
            public double AjusteBimoneda { get { return ajusteBimoneda; } set { ajusteBimoneda = value; } }
            /// <summary>
            /// Integer ids default to 0. IdDocto is an int here, while Documento.IdDocto is a
            /// string.
            /// </summary>
            public int IdDocto { get { return idDocto; } set { idDocto = value; } }
            public int IdSeg_Empresa { get { return idSeg_Empresa; } set { idSeg_Empresa = value; } }
            /// <summary>
            /// IdTipoDocumento reads and writes only the mixed-case field.
            /// </summary>
            public int IdTipoDocumento { get { return idTipoDocumento; } set { idTipoDocumento = value; } }
            public int IdDoctoVal { get { return idDoctoVal; } set { idDoctoVal = value; } }
            /// <summary>
            /// IdTIPODOCUMENTO reads and writes only the upper-case field. Code that sets one of
            /// these two properties will not see the value through the other.
            /// </summary>
            public int IdTIPODOCUMENTO { get { return idTIPODOCUMENTO; } set { idTIPODOCUMENTO = value; } }
        }
        #endregion
        #endregion
    }
}
