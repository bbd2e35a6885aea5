/*
 * Wraps one GEN_TABCOD_DTO header record as a virtual table whose detail rows are FilaVirtual
 * entities, and exposes the header's fields as properties. SetDTO keeps the given DTO as the
 * primitive snapshot, works on a clone of it, and keys the entity by the session company and the
 * header code. AcceptChanges later copies the working DTO back into that snapshot. AddDetail
 * stamps each row with the company and the header code, and Validate runs table-wide rules before
 * each row's own checks. Failures are recorded in oStatus rather than thrown, and TablasDenied
 * tells whether the code belongs to another maintainer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SYSADEX.Framework;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.BC;
using SYSADEX.Framework.BC.Metadata;
using ELVAVEL.Contabilidad.Cuentas.BC;

namespace ELVAVEL.Comunes.BC
{
    public class TablaVirtual : sysadexVirtualTable
    {
        /// <summary>
        /// Working copy of the header. Every property setter writes here, and SetDTO replaces it
        /// with a clone of the DTO it is given.
        /// </summary>
        protected GEN_TABCOD_DTO _oDto = new GEN_TABCOD_DTO();
        /// <summary>
        /// Snapshot kept from SetDTO. objectIsNew reads it, and AcceptChanges overwrites it from
        /// the working copy.
        /// </summary>
        protected GEN_TABCOD_DTO _oDtoPrimitive = new GEN_TABCOD_DTO();

        /// <summary>
        /// Repository used by ValidaVendedor and ValidaSupervisor. Only the session constructor
        /// creates it and gives it the session.
        /// </summary>
        bGenericRepository _oGenRep;
        /// <summary>
        /// Not used by the header itself; Validate copies it onto every row before that row
        /// validates.
        /// </summary>
        bool _ValidaCta = false;
        
        public string Codigo
        {
            get { return this._oDto.CODIGO; }
            set { _oDto.CODIGO = value; }
        }
        public string Tipo 
        {
            // Returns CODIGO, the same value as Codigo. AddDetail assigns it to each row's Tipo,
            // and status messages use it.
            get { return this._oDto.CODIGO; }
        }
        public string Descripcion
        {
            get { return this._oDto.DESCRIPCION; }
            set { _oDto.DESCRIPCION = value; }
        }
        public string Texto
        {
            get { return this._oDto.TEXTO; }
            set { _oDto.TEXTO = value; }
        }
        public string Texto1
        {
            get { return this._oDto.TEXTO1; }
            set { _oDto.TEXTO1 = value; }
        }
        public string Texto2
        {
            get { return this._oDto.TEXTO2; }
            set { _oDto.TEXTO2 = value; }
        }
        public string Texto3
        {
            get { return this._oDto.TEXTO3; }
            set { _oDto.TEXTO3 = value; }
        }
        public string Texto4
        {
            get { return this._oDto.TEXTO4; }
            set { _oDto.TEXTO4 = value; }
        }
        public string Texto5
        {
            get { return this._oDto.TEXTO5; }
            set { _oDto.TEXTO5 = value; }
        }
        /// <summary>
        /// The Valor properties convert between double and the DTO's decimal fields. Setting NaN,
        /// infinity or a double outside decimal's range throws OverflowException from the cast, and
        /// reading a null DTO value throws as well.
        /// </summary>
        public double  Valor1
        {
            get { return (double)this._oDto.VALOR1; }
            set { _oDto.VALOR1 = (decimal)value; }
        }
        public double Valor5
        {
            get { return (double)this._oDto.VALOR5; }
            set { _oDto.VALOR5 = (decimal)value; }
        }
        public double Valor4
        {
            get { return (double)this._oDto.VALOR4; }
            set { _oDto.VALOR4 = (decimal)value; }
        }
        public double Valor3
        {
            get { return (double)this._oDto.VALOR3; }
            set { _oDto.VALOR3 = (decimal)value; }
        }
        public double Valor2
        {
            get { return (double)this._oDto.VALOR2; }
            set { _oDto.VALOR2 = (decimal)value; }
        }
        public bool ValidaCta
        {
            get { return this._ValidaCta; }
            set { _ValidaCta = value; }
        }
        /// <summary>
        /// Stays true until a SetDTO call gets past the entity-key setup without throwing;
        /// objectIsEmpty reports it.
        /// </summary>
        bool IsEmpty;
        /// <summary>
        /// Without a session there is no repository and EMPRESA is left unset. TIPO "*" marks this
        /// record as the header of the virtual table.
        /// </summary>
        public TablaVirtual() 
        {
            this.IsEmpty = true;
            this.SetData(_oDto);
            this._oDto.TIPO = "*"; // Patrón Broker-Handler "se usa al usar los services de Tablas Virtuales"
        }
        public TablaVirtual(ISession oSession) : base(oSession)
        {
            // The session is stored before EMPRESA is read from it and before it is handed to the
            // repository.
            this.moSession = oSession;
            this._oGenRep = new bGenericRepository();
            this.IsEmpty = true;
            this.SetData(_oDto);
            this._oDto.TIPO = "*"; // Patrón Broker-Handler "se usa al usar los services de Tablas Virtuales"
            this._oDto.EMPRESA = this.moSession.CodEmpresa;
            this._oGenRep.SetSession(moSession);
        }
        /// <summary>
        /// Stores the caller's object as the primitive and the result of its Clone as the working
        /// DTO, then rebuilds the entity key from EMPRESA and CODIGO. Any exception, for example
        /// from a null session or a null argument, is caught into oStatus, and IsEmpty then keeps
        /// its old value.
        /// </summary>
        public void SetDTO(GEN_TABCOD_DTO oDto)
        {
            try
            {
                this.oStatus.Init("Al asignar DTO interno en Tabla Virtual");

                this._oDtoPrimitive = oDto;
                this._oDto = (GEN_TABCOD_DTO)this._oDtoPrimitive.Clone();
                this.setDTOPrimitive(_oDtoPrimitive);

                this.SetData(_oDto);
                this.Code = _oDto.Code;
                this._oEntityKey = (EntityKey)base.getEntityKey();
                this._oEntityKey.SetValue("EMPRESA", this.moSession.CodEmpresa);
                // The key's TIPO receives the header's CODIGO, so the key identifies the table by
                // its code within the company.
                this._oEntityKey.SetValue("TIPO", _oDto.CODIGO);
                if (IsEmpty)
                {
                    this.IsEmpty = false;
                }
            }
            catch (Exception exc)
            {
                this.oStatus.SetException(exc, "");
            }
        }
        public GEN_TABCOD_DTO GetDTO()
        {
            return this._oDto;
        }
        public GEN_TABCOD_DTO GetDTOPrimitive()
        {
            return this._oDtoPrimitive;
        }
        /// <summary>
        /// Empties only the detail list; the header DTO and both of its copies stay as they are.
        /// </summary>
        public void Clear()
        {
            this.oListDetails.Clear();
        }
        /// <summary>
        /// The row must be a FilaVirtual: any other entity makes the cast throw, and the error goes
        /// to oStatus. base.AddDetail runs before the DTO and key checks, so a row that fails those
        /// checks has already been added when the error is recorded.
        /// </summary>
        public void AddDetail(SYSADEX.Framework.ICommon.Metadata.IEntity oDet)
        {
            this.oStatus.Init("Al intentar agregar un detalle a la tabla virtual de Tipo: '" + this.Tipo + "'");
            try
            {
                if (oDet == null)
                {
                    throw new Exception("El detalle de tabla virtual a agregar, no puede ser nulo");
                }
                this.oStatus.Init("Al intentar agregar el detalle código: '" + oDet.Code + "', a la tabla virtual de Tipo: '" + this.Tipo + "'");
                ((FilaVirtual)oDet).Tipo = Tipo;
                base.AddDetail(oDet);

                GEN_TABCOD_DTO oDtoc = (GEN_TABCOD_DTO)((FilaVirtual)oDet).oEntityData;
                if (oDtoc == null)
                    throw new Exception("DTO no puede ser nulo");

                if (this.moSession != null)
                    oDtoc.EMPRESA = this.moSession.CodEmpresa;
                // Sets the row's TIPO to the header's code, which ties each detail record to this
                // table.
                oDtoc.TIPO = Codigo;

                SYSADEX.Framework.ICommon.Metadata.IEntityKey oEtKey = oDet.getEntityKey();
                if (oEtKey == null)
                    throw new Exception("El objeto EntityKey no puede ser nulo");

                if (this.moSession != null)
                    oEtKey.SetValue("EMPRESA", this.moSession.CodEmpresa);
            }
            catch (Exception Ex)
            {
                this.oStatus.SetException(Ex, "");
            }
        }
        /// <summary>
        /// Runs the base commit first, then copies the working DTO into the primitive through ref,
        /// so later objectIsNew calls see the accepted values.
        /// </summary>
        public void AcceptChanges()
        {
            this.oStatus.Init("Al intentar aceptar cambios de objeto de tipo TablaVirtual");
            try
            {
                base.AcceptChanges();
                this._oDto.Copy(ref this._oDtoPrimitive);
            }
            catch (Exception exc)
            {
                this.oStatus.SetException(exc, "");
            }
        }
        public bool objectIsEmpty() 
        {
            bool result = this.IsEmpty;
            return result;
        }
        /// <summary>
        /// Returns true in every case.
        /// </summary>
        public bool objectIsModified()
        {
            bool result = true;
            return result;
        }

        /// <summary>
        /// True only when Id has a value equal to 0. For example, Id 0 gives true, Id null gives
        /// false because the second test fails, and Id 5 gives false.
        /// </summary>
        public bool objectIsNew()
        {
            bool result = true;
            result = this._oDtoPrimitive.Id.GetValueOrDefault() == 0 && this._oDtoPrimitive.Id != null;
            return result;
        }
        /// <summary>
        /// Runs the table-wide rules first and stops on their failure. Then it validates the rows
        /// in list order and stops at the first row that fails, copying that row's status message
        /// into this object's status.
        /// </summary>
        public bool Validate()
        {
            bool result = true;

            // valida integridad de la tabla en la BD 
            if (!ValidaDBTable())
                return false;

            foreach (FilaVirtual oFila in this.oListDetails)
            {
                // para que unidad monetaria haga una validación especial; de que si el codigo esta vacío entra a la validación;
                oFila.ValidaCta = this.ValidaCta; 
                if (oFila.Codigo == "")
                    result = true;

                if (!oFila.Validate())
                {// la fila notifica el error;
                    this.oStatus.Status = oFila.oStatus.Status;
                    result = false;
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Checks rules that depend on the header code across all rows and sets a message on the
        /// first violation. The empty-code test sits inside the loop, so it only fires when there
        /// is at least one row.
        /// </summary>
        public bool ValidaDBTable()
        {
            bool result = true;
            decimal Sum = 0;
            foreach (FilaVirtual oFila in this.oListDetails)
            {
                if (this._oDto.CODIGO == "")
                {
                    this.oStatus.Status = "Debe ingresar Codigo";
                    return false;
                }
                // A row always matches itself, so a count above 1 means another row has the same
                // Texto1 and Texto2 pair.
                if (this._oDto.CODIGO == "POS.VENDEDOR")
                {
                    if (this.oListDetails.Where(x => ((FilaVirtual)x).Texto1 == oFila.Texto1 && ((FilaVirtual)x).Texto2 == oFila.Texto2).Count() > 1)
                    {
                        this.oStatus.Status = "La asociación de Usuario " + oFila.Texto1 + ", Vendedor " + oFila.Texto2 + " ya existe";
                        return false;
                    }
                    if (!ValidaVendedor(oFila.Texto2))
                    {
                        this.oStatus.Status = "El Vendedor  " + oFila.Texto2 + "  se encuentra no vigente o ya no existe, modifique las líneas asociadas a él";
                        return false;
                    }
                }
                else
                    if (this._oDto.CODIGO.StartsWith("GEN_PAGOVENTAS"))
                    {
                        // A row may set Valor4 or Valor5, but not both to nonzero values. For
                        // example, 30 and 0 passes, while 30 and 5 fails.
                        if (oFila.Valor4 != 0 && oFila.Valor5 != 0)
                        {

                            this.oStatus.Status = "Existen registros que tienen asignado NUMERO DE DIAS 1° CUOTA y DIA CUOTA, debe asignar solamente uno de estos, por favor revise.";
                            return false;
                        }
                    }
                else
                        if (this._oDto.CODIGO.StartsWith("GEN_DIST"))
                {
                    // Adds up the row percentages. For example, rows of 40 and 60 give 100 and
                    // pass, while 40 and 50 give "Total parcial = 90" and fail.
                    Sum = Sum + (decimal)oFila.Valor1;
                }
                else
                    if (this._oDto.CODIGO == "GEN_SUPERVISOR")
                {
                    if (this.oListDetails.Where(x => ((FilaVirtual)x).Texto1 == oFila.Texto1 && ((FilaVirtual)x).Texto2 == oFila.Texto2).Count() > 1)
                    {
                        this.oStatus.Status = "La asociación de Supervisor " + oFila.Texto1 + ", Local " + oFila.Texto2 + " ya existe";
                        return false;
                    }
                    if (!ValidaSupervisor(oFila.Texto2))
                    {
                        this.oStatus.Status = "El Supervisor " + oFila.Texto2 + " ya no existe en los registros";
                        return false;
                    }
                }
            }
            // Checked after the loop, so a GEN_DIST table with no rows has a sum of 0 and fails.
            if (this._oDto.CODIGO.StartsWith("GEN_DIST"))
            {
                if (Sum != 100)
                {
                    this.oStatus.Status = "La suma de los porcentajes debe ser igual a 100. \nTotal parcial = " + Sum.ToString();
                    return false;
                }
            }
            return result;
        }
        public bool ValidaVendedor(string vendedor)
        {
            bool result;
            GEN_TABCOD_DTO oVendedor;
            result = true;
            if (vendedor != null)
            {
                if (vendedor.ToUpper() != "TODOS")
                {
                    oVendedor = _oGenRep.First<GEN_TABCOD_DTO>(x => x.EMPRESA == this.moSession.CodEmpresa && x.TIPO == "GEN_VENDEDOR" && x.VIGENCIA != "N" && x.CODIGO == vendedor.Trim());
                    if (oVendedor == null)
                        result = false;
                }
            }
            else
                result = false;
            return result;
        }
        /// <summary>
        /// Null fails. Otherwise the supervisor needs a SUPER permission record for COMERCIAL and
        /// retiros in the session company, and USR must match the value exactly, with no trimming.
        /// </summary>
        public bool ValidaSupervisor(string Supervisor)
        {
            bool result;
            SEG_PERMISO_DTO oSupervisor;
            result = true;
            if (Supervisor != null)
            {
                oSupervisor = _oGenRep.First<SEG_PERMISO_DTO>(x => x.EMPRESA == this.moSession.CodEmpresa
                            && x.PARAMETRO == "SUPER"
                            && x.SISTEMA == "COMERCIAL"
                            && x.COMPONENTE == "retiros"
                            && x.USR == Supervisor
                            );
                if (oSupervisor == null)
                    result = false;
            }
            else
                result = false;
            return result;
        }
        /// <summary>
        /// Returns true when the code may be maintained here. Otherwise it returns false and puts
        /// into Mensaje the name of the maintainer that owns the table. The comparison uses the
        /// upper-cased code, while the message shows the code as stored.
        /// </summary>
        public bool TablasDenied(out string Mensaje)
        {
            bool result = false;
            Mensaje = "";
            string sCodigo = this._oDto.CODIGO.ToUpper();
            if (sCodigo == "CON_TIPCOM"
                || sCodigo == "CONFIG.AFIJO"
                || sCodigo == "CONFIG.COMERCIAL"
                || sCodigo == "CONFIG.CONTAB"
                || sCodigo == "CONFIG.EMPRESA"
                || sCodigo == "CONFIG.IMPUESTO"
                || sCodigo == "GEN_MONEDA"
                || sCodigo == "CONFIG.RRHH"
                || sCodigo == "CONFIG.TABDOC"
                || sCodigo == "GEN_TIPOPRODUCTO") // CONFIG, tablas de mantenedor de parámetros
            {
                Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el Mantenedor de Parámetros";
            }
            else
            {
                // Any other code that begins with these prefixes is refused as reserved. For
                // example, "cfg_x" becomes "CFG_X" and gets the reserved-word message.
                if (sCodigo.StartsWith("CONFIG") || sCodigo.StartsWith("CFG")) // palabras reservadas
                {
                    Mensaje = "Palabra " + this._oDto.CODIGO + ", es de carácter reservado";
                }
                else
                {
                    if (sCodigo == "ACT_CENCON" || sCodigo == "ACT_DEPACU" || sCodigo == "CON_TIPCOM")
                    {
                        Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el configurador del Maestro de Bienes de Activo Fijo";
                    }
                    else
                    {
                        if (sCodigo == "ACT_CAR")
                        {
                            Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el configurador de Cartolas de Activo Fijo";
                        }
                        else
                        {
                            if (sCodigo == "CONFIG.PERIODO")
                            {
                                Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el Mantenedor de Períodos";
                            }
                            else
                            {
                                if (sCodigo == "GEN_CALEND")
                                {
                                    Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el ingreso de Calendario de Recursos Humanos";
                                }
                                else
                                {
                                    if (sCodigo == "PER_CAMCEN")
                                    {
                                        Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el configurador de campos de centralización de Recursos Humanos";
                                    }
                                    else
                                    {
                                        if (sCodigo == "PER_MOVCER")
                                        {
                                            Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el generador de archivos de SII de Recursos Humanos";
                                        }
                                        else
                                        {
                                            if (sCodigo == "PER_TRAMOS")
                                            {
                                                Mensaje = "Tabla " + this._oDto.CODIGO + ", administrada por el mantenedor de Tramos de Recursos Humanos";
                                            }
                                            else
                                                result = true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Mensaje is left empty when the result is true.
            return result;
        }
    }
}
