/*
 * ValorVigencia is a bObjectBase object pairing a DateTime Fecha with a double Valor. Its session
 * constructor passes the session to the base, then sets moSession inside a try whose catch
 * discards any exception.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.AD.DA;
using ELVAVEL.Comunes.Common.AD;

using ELVAVEL.Comunes.Common.Auxiliares;                       
using ELVAVEL.Comunes.BC.Common;
using SYSADEX.Framework.Common;

namespace ELVAVEL.Comunes.BC
{
    public class ValorVigencia : SYSADEX.Framework.BC.Common.bObjectBase
    {
          
           /// <summary>
           /// Until they are set, Fecha is DateTime.MinValue and Valor is 0.
           /// </summary>
           private DateTime _fecha;
           public DateTime Fecha
           {
              get { return _fecha; } 
              set { _fecha = value;}
           }
           
           private double _valor;
           public double Valor
           {
              get { return _valor; } 
              set { _valor = value;}
           }


       #region Constructores
       public ValorVigencia() { }

       public ValorVigencia(ISession oSession)
           : base(oSession)
        {
         try
            {
                this.moSession = oSession;
            }
            catch (Exception)
            {
                
            }
        }
        #endregion
    }
}
