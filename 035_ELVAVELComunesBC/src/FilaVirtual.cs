/*
 * Wraps one row of a generic code table (a GEN_TABCOD_DTO) as a framework virtual row, with
 * properties that read and write the DTO directly. Init must run before SetDTO or Validate,
 * because it attaches the session and builds the repositories and object context they use. SetDTO
 * loads a row and edits a clone of it. Validate then refreshes the accounting flag, classifies the
 * row through GetTypeTabla, and runs the column checks, the per-code database checks and the
 * table-specific rules in that order. Failures come back as false, with the reason in
 * oStatus.Status.
 */
using System;
using System.Linq;
using SYSADEX.Framework.BC.Metadata;
using SYSADEX.Framework.DAServices;
using ELVAVEL.Comunes.Common.DTO;

namespace ELVAVEL.Comunes.BC
{
    #region VirtualTables
    public class FilaVirtual : SYSADEX.Framework.BC.Metadata.sysadexVirtualRow
    {
        #region Atributos
        /// <summary>
        /// Working copy behind every property, and the object that Validate normalises. The
        /// constructor binds it as the row data, and SetDTO replaces it with a clone of the
        /// incoming DTO.
        /// </summary>
        protected ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO _oDto = new GEN_TABCOD_DTO();
        /// <summary>
        /// The DTO exactly as passed to SetDTO, kept apart from the clone that holds the edits.
        /// </summary>
        protected ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO _oDtoPrimitive = null;

        private SYSADEX.Framework.ICommon.Data.IObjectContext oContext;
        /// <summary>
        /// True from construction until the first SetDTO call.
        /// </summary>
        private bool IsEmpty;
        private ELVAVEL.Comunes.BC.Repositories.ParametrosRepository ParamRep;
        private SYSADEX.Framework.BC.bGenericRepository _oGenRep;
        private ELVAVEL.Comercial.BC.Repositories.ProductosRepository oProductoRep;

        private ELVAVEL.Comunes.BC.Repositories.TablasVirtuales oRepTV;
        private TablaVirtual oTabDoc;
        private ELVAVEL.Contabilidad.BC.Repositories.CuentasContablesRepository Cuenta;
        

        /// <summary>
        /// When true, Texto3, Texto4 and Texto5 of TABDOC rows must name existing accounts.
        /// </summary>
        private bool _ValidaCta = false; 
        public string _Tipo;
        private string _TypeTabla;
        private string _Codigo;
        /// <summary>
        /// Recomputed by GetContabFound at the start of every Validate, so a value set from outside
        /// is overwritten.
        /// </summary>
        public bool _ContabFound = false;
        /// <summary>
        /// Passed by ref to each getAliasCuenta call, which reports through it whether the account
        /// was found.
        /// </summary>
        private bool ExisteCuenta = false;
        private string RetCuenta;
        private SYSADEX.Framework.Validation.DigitoVerificador ValidaRUT;
        #endregion

        #region Propiedades
        public string Tipo
        {
            get { return _oDto.TIPO; }
            set { _oDto.TIPO = value; }
        }

        public string Codigo
        {
            get { return _oDto.CODIGO; }
            set { _oDto.CODIGO = value; }
        }

        public string Descripcion
        {
            get { return _oDto.DESCRIPCION; }
            set { _oDto.DESCRIPCION = value; }
        }

        public string Texto
        {
            get { return _oDto.TEXTO; }
            set { _oDto.TEXTO = value; }
        }

        public string Texto1
        {
            get { return _oDto.TEXTO1; }
            set { _oDto.TEXTO1 = value; }
        }

        public string Texto2
        {
            get { return _oDto.TEXTO2; }
            set { _oDto.TEXTO2 = value; }
        }

        public string Texto3
        {
            get { return _oDto.TEXTO3; }
            set { _oDto.TEXTO3 = value; }
        }

        public string Texto4
        {
            get { return _oDto.TEXTO4; }
            set { _oDto.TEXTO4 = value; }
        }

        public string Texto5
        {
            get { return _oDto.TEXTO5; }
            set { _oDto.TEXTO5 = value; }
        }

        public Double Valor1
        {
            // A null VALOR reads as 0. The decimal-to-double cast can lose digits beyond double
            // precision. The setter goes through Convert.ToDecimal, which throws OverflowException
            // for NaN, infinity or out-of-range values.
            get { Decimal? d = _oDto.VALOR1; return (Double)(d.HasValue ? d.GetValueOrDefault() : 0M); }
            set { _oDto.VALOR1 = Convert.ToDecimal(value); }
        }
        public Double Valor2
        {
            get { Decimal? d = _oDto.VALOR2; return (Double)(d.HasValue ? d.GetValueOrDefault() : 0M); }
            set { _oDto.VALOR2 = Convert.ToDecimal(value); }
        }
        public Double Valor3
        {
            get { Decimal? d = _oDto.VALOR3; return (Double)(d.HasValue ? d.GetValueOrDefault() : 0M); }
            set { _oDto.VALOR3 = Convert.ToDecimal(value); }
        }
        public Double Valor4
        {
            get { Decimal? d = _oDto.VALOR4; return (Double)(d.HasValue ? d.GetValueOrDefault() : 0M); }
            set { _oDto.VALOR4 = Convert.ToDecimal(value); }
        }
        public Double Valor5
        {
            get { Decimal? d = _oDto.VALOR5; return (Double)(d.HasValue ? d.GetValueOrDefault() : 0M); }
            set { _oDto.VALOR5 = Convert.ToDecimal(value); }
        }

        public string Moneda
        {
            get { return _oDto.MONEDA; }
            set { _oDto.MONEDA = value; }
        }

        public string Vigencia
        {
            get { return _oDto.VIGENCIA; }
            set { _oDto.VIGENCIA = value; }
        }

        public string RelacionTipo1
        {
            get { return _oDto.RELACIONTIPO1; }
            set { _oDto.RELACIONTIPO1 = value; }
        }

        public string RelacionCodigo1
        {
            get { return _oDto.RELACIONCODIGO1; }
            set { _oDto.RELACIONCODIGO1 = value; }
        }
        
        public bool ValidaCta
        {
            get { return _ValidaCta; }
            set { _ValidaCta = value; }
        }

        public bool ContabFound
        {
            get { return _ContabFound; }
            set { _ContabFound = value; }
        }

        /// <summary>
        /// Exposes the base class's entity data.
        /// </summary>
        public SYSADEX.Framework.ICommon.Metadata.IEntity oEntityData { get { return moEntityData; } }

        /// <summary>
        /// Auto-property that is separate from the _TypeTabla field, which Validate fills.
        /// </summary>
        public string TypeTabla { get; set; }

        #endregion


        #region Constructor
        /// <summary>
        /// Binds an empty DTO so the row has data before any load. Session and repositories stay
        /// null until Init runs.
        /// </summary>
        public FilaVirtual()
        {
            IsEmpty = true;
            SetData(_oDto);
        }

        /// <summary>
        /// Stamps the session's company on the empty DTO, then gives every repository the same
        /// session. The object context is taken last; GetContabFound queries through it.
        /// </summary>
        public override void Init(SYSADEX.Framework.ICommon.ISession oSession)
        {
            this.moSession = oSession;

            _oGenRep = new SYSADEX.Framework.BC.bGenericRepository();
            this._oDto.EMPRESA = this.moSession.CodEmpresa; 
            IsEmpty = true; 
            this.SetData(_oDto);
            _oGenRep.SetSession(this.moSession);

            this.ParamRep = new ELVAVEL.Comunes.BC.Repositories.ParametrosRepository(this.moSession);
            oRepTV = new ELVAVEL.Comunes.BC.Repositories.TablasVirtuales(this.moSession);

            this.oProductoRep = new ELVAVEL.Comercial.BC.Repositories.ProductosRepository();
            this.oProductoRep.Init(this.moSession);

            this.oTabDoc = new TablaVirtual(this.moSession);
            this.oTabDoc.Init(this.moSession);

            this.Cuenta = new ELVAVEL.Contabilidad.BC.Repositories.CuentasContablesRepository();
            this.Cuenta.Init(this.moSession);

            this.oContext = this.moSession.GetCurObjectContext();
        }

        #endregion
        
        /// <summary>
        /// Later property writes and Validate's edits land on the clone, not on the object passed
        /// in. Code is copied from the DTO. Any failure, including a null argument, is rethrown as
        /// a plain Exception that carries only the message.
        /// </summary>
        public void SetDTO(ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO oDto)
        {
            try
            {
                _oDtoPrimitive = oDto;
                _oDto = (ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)_oDtoPrimitive.Clone();

                setDTOPrimitive(_oDtoPrimitive);
                this.SetData(_oDto);

                Code = _oDto.Code;

                if (IsEmpty)
                {
                    IsEmpty = false;
                }
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Returns true when every rule passes. On a broken rule it returns false with
        /// oStatus.Status set. On an exception it returns false after recording the exception on
        /// oStatus. GetContabFound runs before the try, so _ContabFound is current for every later
        /// check.
        /// </summary>
        public bool Validate()
        {
            bool bValido = true;
            GetContabFound();
            try
            {
                if (moSession == null)
                    throw new Exception("Sesión no puede ser nula");

                // Builds the code from description and first value when it is empty. For example,
                // DESCRIPCION "P01" and VALOR1 5 give CODIGO "P01:5".
                if (_oDto.TIPO == "INSUMOS" && _oDto.CODIGO == "")
                {
                    _oDto.CODIGO = _oDto.DESCRIPCION + ":" + _oDto.VALOR1;
                }

                // Fills the fields _TypeTabla and _Codigo. _Codigo is non-empty only for rows
                // found in CONFIG.TABDOC.
                GetTypeTabla(out _TypeTabla, out _Codigo);
                // ValidateColumnas returns nothing and reports failure only by setting the status.
                // Clearing the status first makes any non-empty value afterwards mean failure. The
                // previous status is put back only when the check passed.
                string sStatusPrevio = oStatus.Status;
                oStatus.Status = "";
                ValidateColumnas(_TypeTabla, _Codigo);
                if (!string.IsNullOrEmpty(oStatus.Status))
                    return false;
                oStatus.Status = sStatusPrevio;
                // ValidateDBTable rejects an empty CODIGO, but the second condition lets that case
                // through here. The empty code is then reported by the "Debe ingresar nombre"
                // check further down.
                if (!ValidateDBTable(_Codigo) && _oDto.CODIGO != "")
                    return false;

                #region ValidacionTablasEspeciales
                // Rules for rows classified by CONFIG.TABDOC, chosen by that table's Codigo.
                // COSTOINSUMOS needs an existing product whose code has at most 13 characters, so
                // a 14-character code is rejected.
                if (_TypeTabla == "TABDOC")
                {
                    switch (_Codigo)
                    {
                        case "COSTOINSUMOS":
                            {
                                if (!oProductoRep.ExisteProducto(_oDto.DESCRIPCION))
                                {
                                    oStatus.Status = this.oProductoRep.oStatus.Status;
                                    return false;
                                }
                                if (_oDto.DESCRIPCION.Length > 13)
                                {
                                    oStatus.Status = "El largo del Código de Producto para el tipo Insumos no debe ser mayor a 13.";
                                    return false;
                                }
                            };
                            break;
                        case "SUBFAMILIA":
                            {
                                // When the CONFIG.TABDOC SUBFAMILIA flag is "S", a non-empty
                                // RELACIONCODIGO1 triggers the sub-family check. When the flag is
                                // anything else, no check is made.
                                bool bvalido = ((ParamRep.getRow("CONFIG.TABDOC", "SUBFAMILIA").Texto1.ToString()) == "S") ? (_oDto.RELACIONCODIGO1 == "") : true;
                                if (!bvalido)
                                {
                                    this.oProductoRep.Valida_SubFamilia(_oDto.RELACIONCODIGO1, _oDto.CODIGO);
                                }
                            };
                            break;
                        case "SUBTIPO":
                            {
                                bool bvalido = ((ParamRep.getRow("CONFIG.TABDOC", "SUBTIPO").Texto1.ToString()) == "S") ? (_oDto.RELACIONCODIGO1 == "") : true;
                                if (!bvalido)
                                {
                                    this.oProductoRep.Valida_SubTipo(_oDto.RELACIONCODIGO1, _oDto.CODIGO);
                                }
                            };
                            break;
                        default:
                            {
                            };
                            break;
                    }
                    // Only the first failing account field is named in the status. Unlike
                    // ValidateColumnas, these checks do not depend on _ContabFound.
                    if (_oDto.TEXTO3 != "" && _ValidaCta)
                    {
                        RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO3, ref ExisteCuenta);
                        if (!ExisteCuenta)
                        {
                            oStatus.Status = "Cuenta No valida, campo: Texto3";
                            return false;
                        }
                    }
                    if (_oDto.TEXTO4 != "" && _ValidaCta)
                    {
                        RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO4, ref ExisteCuenta);
                        if (!ExisteCuenta)
                        {
                            oStatus.Status = "Cuenta No valida, campo: Texto4";
                            return false;
                        }
                    }

                    if (_oDto.TEXTO5 != "" && _ValidaCta)
                    {
                        RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO5, ref ExisteCuenta);
                        if (!ExisteCuenta)
                        {
                            oStatus.Status = "Cuenta No valida, campo: Texto5";
                            return false;
                        }
                    }
                }
                else if (_TypeTabla == "CONDPAGO")
                {
                    // For the CTA_SALDOCLIENTE and CTA_DEUDACLIENTE types, Texto2 and Texto3 are
                    // not checked here; the code itself is checked as the account in
                    // ValidateColumnas.
                    if (_oDto.TEXTO2 != "" && !_oDto.TIPO.Contains("CTA_SALDOCLIENTE") && !_oDto.TIPO.Contains("CTA_DEUDACLIENTE"))
                    {
                        RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO2, ref ExisteCuenta);
                        if (!ExisteCuenta)
                        {
                            oStatus.Status = "Cuenta No valida, campo: Texto2";
                            return false;
                        }
                    }

                    if (_oDto.TEXTO3 != "" && !_oDto.TIPO.Contains("CTA_SALDOCLIENTE") && !_oDto.TIPO.Contains("CTA_DEUDACLIENTE"))
                    {
                        RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO3, ref ExisteCuenta);
                        if (!ExisteCuenta)
                        {
                            oStatus.Status = "Cuenta No valida, campo: Texto3";
                            return false;
                        }
                    }

                    //validamos el campo dias
                    if ((_oDto.VALOR1 < 0) && (_oDto.VALOR1 != null))
                    {
                        oStatus.Status = "Número de días para la condición " + _oDto.CODIGO + ", no puede ser menor a cero.";
                        return false;
                    }

                    //validamos el campo cuotas
                    if ((_oDto.VALOR2 < 0) && (_oDto.VALOR2 != null))
                    {
                        oStatus.Status = "Número de cuotas para la condicion " + _oDto.CODIGO + ", no puede ser menor a cero.";
                        return false;
                    }

                    if ((_oDto.VALOR3 < 0) && (_oDto.VALOR3 != null))
                    {
                        oStatus.Status = "Número de días para la condición " + _oDto.CODIGO + ", debe ser un número entero.";
                        return false;
                    }

                    if ((_oDto.VALOR4 < 0) && (_oDto.VALOR4 != null))
                    {
                        oStatus.Status = "Número de cuotas para la condicion " + _oDto.CODIGO + ", debe ser un número entero.";
                        return false;
                    }
                }
                #endregion

                // The exemption tests whether TIPO is a substring of the whole list string, not
                // whether it equals one entry. So "VENDEDOR" on its own is exempt as well.
                if (_oDto.CODIGO == "" && !"POS.ACCESO,POS.VENDEDOR,GEN_SUPERVISOR".Contains(_oDto.TIPO))
                {
                    oStatus.Status = "Debe ingresar nombre";
                    return false;
                }

                if (_oDto.TIPO != null)
                {
                    // True when TIPO equals "POS.ACCESO" or is any substring of it.
                    if ("POS.ACCESO".Contains(_oDto.TIPO))
                    {
                        if (_oDto.TEXTO == "" || _oDto.TEXTO1 == "")
                        {
                            oStatus.Status = "Debe ingresar Local y Usuario";
                            return false;
                        }
                    }

                    if ("POS.VENDEDOR,GEN_SUPERVISOR".Contains(_oDto.TIPO))
                    {
                        if (_oDto.TEXTO1 == "" || _oDto.TEXTO2 == "" || _oDto.TEXTO1 == null || _oDto.TEXTO2 == null)
                        {
                            switch (_oDto.TIPO)
                            {
                                case "POS.VENDEDOR":
                                    oStatus.Status = "Debe ingresar Usuario y Vendedor";
                                    break;
                                case "GEN_SUPERVISOR":
                                    oStatus.Status = "Debe ingresar Supervisor y Local";
                                    break;
                                default:
                                    oStatus.Status = "Debe ingresar Texto1 y Texto2";
                                    break;
                            }
                            return false;
                        }
                    }

                    // A numeric code is split into its parts. For example, "123456" gives VALOR4
                    // 1234, VALOR3 56 and VALOR5 123456, while a code of exactly 4 digits gets
                    // VALOR3 0. A non-numeric code zeroes all three. A numeric code shorter than 4
                    // characters makes Substring(0, 4) throw, and the outer catch turns that into
                    // a false result.
                    if (this._oDto.TIPO.StartsWith("FACTOR.") || this._oDto.TIPO.StartsWith("CM."))
                    {

                        try
                        {
                            decimal dout = 0;
                            if (!Decimal.TryParse(_oDto.CODIGO, out dout)) //Para validar si contiene 'alfanuméricos'
                            {
                                _oDto.VALOR3 = 0;
                                _oDto.VALOR4 = 0;
                                _oDto.VALOR5 = 0;
                            }
                            else
                            {
                                _oDto.VALOR3 = _oDto.CODIGO.Length > 4 ? decimal.Parse(_oDto.CODIGO.Substring(4)) : 0;
                                _oDto.VALOR4 = decimal.Parse(_oDto.CODIGO.Substring(0, 4));
                                _oDto.VALOR5 = decimal.Parse(_oDto.CODIGO.ToString());
                            }
                        }
                        catch (Exception ex)
                        {
                            throw new Exception(ex.Message);
                        }

                    }

                    // VALOR1 is a percentage and must lie between 0 and 100 inclusive. A null
                    // value passes.
                    if (this._oDto.TIPO.Contains("GEN_DIST."))
                    {
                        if ((_oDto.VALOR1 > 100) || (_oDto.VALOR1 < 0))
                        {
                            oStatus.Status = "Porcentaje " + _oDto.VALOR1.ToString().Trim() + " inválido.";
                            bValido = false;
                            return bValido;
                        }
                    }
                }

                // The check digit of CODIGO is validated only for rows linked to accounting, and
                // only when the company's USADIGITO parameter is "S". A new CuentaCorriente is
                // created on each such call.
                if (_ContabFound)
                {
                    if ((ParamRep.getRow("CONFIG.EMPRESA", "USADIGITO").Texto.ToString()) == "S")
                    {
                        ELVAVEL.Comercial.BC.CuentaCorriente oCuentaCor = new ELVAVEL.Comercial.BC.CuentaCorriente();
                        oCuentaCor.Init(this.moSession);

                        if (!oCuentaCor.Valida_DigCodigo(this._oDto.CODIGO))
                        {
                            oStatus.Status = "Código de cuenta corriente " + _oDto.CODIGO.ToString().Trim() + " inválido.";
                            return false;
                        }

                    }
                }

            }
            catch (Exception ex)
            {
                this.oStatus.SetException(ex);
                bValido = false;
            }
            return bValido;
        }


        #region Métodos_de_Validacion
        /// <summary>
        /// The switch uses the configuration code passed in, while the checks read _oDto.CODIGO.
        /// Because the caller passes _Codigo, these cases fire only for rows classified through
        /// CONFIG.TABDOC.
        /// </summary>
        private bool ValidateDBTable(string Codigo)
        {
            bool bvalido = true;
            try
            {
                if (this._oDto.CODIGO == "")
                {
                    oStatus.Status = "Debe ingresar Codigo";
                    return false;
                }

                switch (Codigo)
                {
                    case "POS.VENDEDOR":
                        if (oTabDoc.ValidaVendedor(this._oDto.CODIGO) == false)
                        {
                            oStatus.Status = "El Vendedor  " + _oDto.CODIGO + "  se encuentra no vigente o ya no existe, modifique las líneas asociadas a él";
                            return false;
                        }
                        break;
                    case "GEN_PAGOVENTAS":
                        // A null value counts as 0. For example, VALOR4 30 with VALOR5 null
                        // passes, but 30 with 10 is rejected.
                        if (((_oDto.VALOR4 ?? 0) != 0) && ((_oDto.VALOR5 ?? 0) != 0))
                        {
                            oStatus.Status = "Existen registros que tienen asignado NUMERO DE DIAS 1° CUOTA y DIA CUOTA, debe asignar solamente uno de estos, por favor revise.";
                            return false;
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return bvalido;
        }
        /// <summary>
        /// Reports the first failure by setting oStatus.Status and returning, and may rewrite
        /// CODIGO along the way. When the account case below does not apply, CODIGO is normalised.
        /// A COSTOINSUMOS code gets ":VALOR1" appended in upper case unless it already ends with
        /// it, so "ab" with VALOR1 7 becomes "AB:7". CTA types keep their case, and every other
        /// code is upper-cased.
        /// </summary>
        private void ValidateColumnas(string TypeTabla, string Codigo)
        {
            Double n;
            if (this._oDto.CODIGO != "" && TypeTabla == "CONDPAGO" && _ContabFound &&
                (_oDto.TIPO == "CTA_SALDOCLIENTE" || _oDto.TIPO == "CTA_DEUDACLIENTE"))
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.CODIGO, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: CODIGO";
                    return;
                }
            }
            else
            {
                if (Codigo == "COSTOINSUMOS" && _oDto.DESCRIPCION != "" &&
                    !_oDto.CODIGO.ToUpper().EndsWith(":" + _oDto.VALOR1.ToString().Trim().ToUpper()))
                    this._oDto.CODIGO = _oDto.CODIGO.ToUpper() + ":" + _oDto.VALOR1.ToString().Trim().ToUpper();
                else if (_oDto.TIPO == "CTA_SALDOCLIENTE" || _oDto.TIPO == "CTA_DEUDACLIENTE")
                    this._oDto.CODIGO = this._oDto.CODIGO;
                else
                    this._oDto.CODIGO = this._oDto.CODIGO.ToUpper();
            }

            // Returns without a status. Validate's own COSTOINSUMOS branch later reports the
            // missing product.
            if (Codigo == "COSTOINSUMOS" && _oDto.DESCRIPCION != "")
                if (!oProductoRep.ExisteProducto(_oDto.DESCRIPCION))
                    return;


            // Account checks for RET.TRAMO and CONDPAGO rows apply only when the row is linked to
            // accounting.
            if (_oDto.TEXTO1 != "" && TypeTabla.StartsWith("RET.TRAMO") && _ContabFound)
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO1, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto1";
                    return;
                }
            }

            if (this._oDto.TEXTO2 != "" && (TypeTabla == "CONDPAGO" || TypeTabla.StartsWith("RET.TRAMO")) && _ContabFound &&
                _oDto.TIPO.Trim() != "CTA_SALDOCLIENTE" && _oDto.TIPO.Trim() != "CTA_DEUDACLIENTE")
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO2, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto2";
                    return;
                }
            }

            if (this._oDto.TEXTO3 != "" && TypeTabla == "CONDPAGO" && _ContabFound &&
                _oDto.TIPO.Trim() != "CTA_SALDOCLIENTE" && _oDto.TIPO.Trim() != "CTA_DEUDACLIENTE")
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO3, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto3";
                    return;
                }
            }
            else if (this._oDto.TEXTO3 != "" && TypeTabla == "TABDOC" && _ContabFound && _ValidaCta)
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO3, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto3";
                    return;
                }
            }

            if (this._oDto.TEXTO4 != "" && TypeTabla == "TABDOC" && _ContabFound && _ValidaCta)
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO4, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto4";
                    return;
                }
            }
            if (this._oDto.TEXTO5 != "" && TypeTabla == "TABDOC" && _ContabFound && _ValidaCta)
            {
                RetCuenta = Cuenta.getAliasCuenta(_oDto.TEXTO5, ref ExisteCuenta);
                if (!ExisteCuenta)
                {
                    oStatus.Status = "Cuenta No valida, campo: Texto5";
                    return;
                }
            }


            // Each VALOR is tested in turn, with null read as 0, and the first failure sets the
            // message. GEN_PAGOVENTAS rows get column-specific wording.
            if (!Double.TryParse((_oDto.VALOR1 ?? 0).ToString(), out n))
            {
                if (_oDto.TIPO == "GEN_PAGOVENTAS")
                    oStatus.Status = "Valor para Columna  No. DE DIAS, inválido(a)";
                else
                    oStatus.Status = "Valor1 inválido(a)";
                return;
            }
            else
                if (!Double.TryParse((_oDto.VALOR2 ?? 0).ToString(), out n))
                {
                    if (_oDto.TIPO == "GEN_PAGOVENTAS")
                        oStatus.Status = "Valor para Columna  No. DE DIAS, inválido(a)";
                    else
                        oStatus.Status = "Valor2 inválido(a)";
                    return;
                }
                else
                    if (!Double.TryParse((_oDto.VALOR3 ?? 0).ToString(), out n))
                    {
                        if (_oDto.TIPO == "GEN_PAGOVENTAS")
                            oStatus.Status = "Valor para Columna % D/R , inválido(a)";
                        else
                            oStatus.Status = "Valor3 inválido(a)";
                        return;
                    }
                    else
                        if (_oDto.VALOR3.ToString() != "" && _TypeTabla.StartsWith("RET.TRAMO"))
                            if (_oDto.VALOR3 < 0 || _oDto.VALOR3 > 100)
                            {
                                oStatus.Status = "Porcentaje inválido(a)";
                            }
            if (!Double.TryParse((_oDto.VALOR4 ?? 0).ToString(), out n))
                if (_oDto.TIPO == "GEN_PAGOVENTAS")
                    oStatus.Status = "Valor para Columna No. DIAS 1ra. CUOTA, inválido(a)";
                else
                    oStatus.Status = "Valor4 inválido(a)";
            else
                if (!Double.TryParse((_oDto.VALOR5 ?? 0).ToString(), out n))
                    if (_oDto.TIPO == "GEN_PAGOVENTAS")
                        oStatus.Status = "Valor para Columna DIA CUOTA, inválido(a)";
                    else
                        oStatus.Status = "Valor5 inválido(a)";
                else
                {

                // Relation checks run only when VALOR4 and VALOR5 both parse, RELACIONCODIGO1 is
                // set and the matching CONFIG.TABDOC flag is "S".
                if (this._oDto.RELACIONCODIGO1 != "" && this._oDto.TIPO == "PRODUCTO.SUBFAMILIA" && (ParamRep.getRow("CONFIG.TABDOC", "SUBFAMILIA").Texto1.ToString()) == "S")
                {
                    this.oProductoRep.Valida_SubFamilia(this._oDto.RELACIONCODIGO1, this._oDto.CODIGO);
                }

                if (this._oDto.RELACIONCODIGO1 != "" && this._oDto.TIPO == "PRODUCTO.SUBTIPO" && (ParamRep.getRow("CONFIG.TABDOC", "SUBTIPO").Texto1.ToString()) == "S")
                {
                    this.oProductoRep.Valida_SubTipo(this._oDto.RELACIONCODIGO1, this._oDto.CODIGO);
                }
            }
        }
        /// <summary>
        /// Counts secondary-auxiliary entries for the session's company whose value code equals
        /// TIPO and is marked "C". The XOR chain accepts a Tipo containing an odd number of the
        /// four words, such as exactly one. If the query throws, the exception goes to oStatus and
        /// ContabFound keeps its previous value.
        /// </summary>
        private void GetContabFound()
        {
            try
            {
                System.Data.Objects.IObjectSet<ELVAVEL.Contabilidad.Common.DTO.CON_SECAUX_DTO> oHDTAB = oContext.CreateObjectSet<ELVAVEL.Contabilidad.Common.DTO.CON_SECAUX_DTO>();

                int cHDTABS = (from p in oHDTAB
                               where p.EMPRESA == this.moSession.CodEmpresa && p.CODIGO_VALOR == this._oDto.TIPO &&
                               (p.IND_CODIGO_VALOR == "C") &&
                               (p.Tipo.Contains("PROVEEDOR") ^ p.Tipo.Contains("CLIENTE") ^ p.Tipo.Contains("PERSONAL") ^ p.Tipo.Contains("OTRO"))
                               select p).Count<ELVAVEL.Contabilidad.Common.DTO.CON_SECAUX_DTO>();

                if (cHDTABS > 0) this.ContabFound = true; else this.ContabFound = false;
            }
            catch (Exception ex)
            {
                this.oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Reads the CONFIG.TABDOC virtual table on every call and looks for the first row whose
        /// Texto equals TIPO. A match yields "TABDOC" with that row's Codigo. Otherwise the prefix
        /// rules are tried in order, the first match wins, and Codigo stays "". For example,
        /// "GEN_PAGOVENTAS.X" gives "CONDPAGO", and a null TIPO gives "" for both outputs.
        /// </summary>
        public void GetTypeTabla(out string _TypeTabla, out string Codigo)
        {
            TablaVirtual Tabla = oRepTV.getVirtualTable("CONFIG.TABDOC", true);

            // The cast assumes every detail row of the configuration table is a FilaVirtual.
            FilaVirtual FilaAsoc = (FilaVirtual)Tabla.oListDetails.FirstOrDefault(delegate(SYSADEX.Framework.ICommon.Metadata.IEntity p) { return ((FilaVirtual)p).Texto == this._oDto.TIPO; });

            Codigo = "";

            if (FilaAsoc != null)
            {
                _TypeTabla = "TABDOC";
                Codigo = FilaAsoc.Codigo;
            }
            else
            {
                if (this._oDto.TIPO == null)
                {
                    _TypeTabla = "";
                    return;
                }

                if (this._oDto.TIPO.StartsWith("FACTOR.") || this._oDto.TIPO.StartsWith("CM.") )
                    _TypeTabla = "FACTOR";
                else if (this._oDto.TIPO.StartsWith("GEN_DIST."))
                    _TypeTabla = "GEN_DIST";
                else if (_oDto.TIPO.StartsWith("ORD.Emis"))
                    _TypeTabla = "Tab_OrdLiq";
                else if (_oDto.TIPO.StartsWith("GEN_PAGOCOMPRAS") || _oDto.TIPO.StartsWith("GEN_PAGOVENTAS") ||
                    _oDto.TIPO.StartsWith("CTA_SALDOCLIENTE") || _oDto.TIPO.StartsWith("CTA_DEUDACLIENTE"))
                    _TypeTabla = "CONDPAGO";
                else if (_oDto.TIPO.StartsWith("RET.TRAMO"))
                    _TypeTabla = "RET.TRAMO";
                else if (_oDto.TIPO.Contains("TIPOCONTRIBUYENTE"))
                    _TypeTabla = this._oDto.CODIGO;
                else if (_oDto.TIPO.Contains("GEN_PAGOVTASCONTADO"))
                    _TypeTabla = "CONDPAGOCONT";
                else if (_oDto.TIPO.Contains("CON_MONEDADEF"))
                    _TypeTabla = "CON_MONEDADEF";
                else if (_oDto.TIPO.Contains("GEN_CICLOSISTEMA"))
                    _TypeTabla = "GEN_CICLOSISTEMA";
                else
                    _TypeTabla = "";
            }
        }
        
        /// <summary>
        /// Builds "DESCRIPCION:VALOR1" when the description is non-empty and VALOR1 is not 0. A
        /// null VALOR1 compares as not equal to 0, so "P01" with a null value gives "P01:".
        /// </summary>
        private void CodigoInsumos() 
        {
            if ((_oDto.DESCRIPCION != "") && (_oDto.VALOR1 != 0))
            {
                _oDto.CODIGO = _oDto.DESCRIPCION + ":" + _oDto.VALOR1;
            }
        }
        #endregion
    }
    #endregion

}
