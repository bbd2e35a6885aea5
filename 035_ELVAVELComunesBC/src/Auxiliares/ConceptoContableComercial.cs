/*
 * Holds three string values on a FilaVirtual-derived row through plain get/set properties with no
 * checks, so any value, null included, is stored as given. TipoProducto and Vendedor inherit these
 * properties.
 */
using System;
using SYSADEX.Framework;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.DAServices;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.Validate.Attributes;
using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC.Auxiliares
{
    public class ConceptoContableComercial : FilaVirtual
    {
        private ISession moSession; 
        private string _CuentaContable; 
        private string _CuentaContable1; 
        private string _CuentaContable2;            

        /// <summary>
        /// Each property reads and writes only its own backing field, so setting one never changes
        /// the other two.
        /// </summary>
        public string CuentaContable
        {
            get{return _CuentaContable;}
            set{_CuentaContable = value;}
        }
        public string CuentaContable1
        {
            get { return _CuentaContable1; }
            set { _CuentaContable1 = value; }
        }
        public string CuentaContable2
        {
            get { return _CuentaContable2; }
            set { _CuentaContable2 = value; }
        }        

        /// <summary>
        /// The three values start as null until a caller sets them.
        /// </summary>
        public ConceptoContableComercial( ) 
        { 
        }
        
        public void ValidarCuentas() 
        {
            try
            {
            }
            catch (System.Exception Ex)
            {
                throw new System.Exception(Ex.InnerException != null ? Ex.Message : Ex.InnerException.Message);
            }
        }

    }
}
