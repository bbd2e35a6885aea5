/*
 * Converts values between .NET objects and SQL text in both directions, keyed by Visual Basic
 * VariantType codes. Vb2Sql turns a value into the text placed inside a SQL statement, inferring
 * the type from the value when the caller passes 0. Sql2Vb turns a value read from the database
 * back into a typed object and replaces database nulls with a default for each type. The two are
 * paired: booleans go out as S or N and come back by comparing with S, and a date of 1 January
 * 1900 stands for an empty date in both directions.
 */
namespace DraviFen.AccesoDatos
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Data.SqlClient;
    using System.Runtime.CompilerServices;
    
    /// <summary>
    /// Clase que contiene las funciones comunes del acceso a Datos de Raltaren Presupuestos
    /// </summary>
    public class FuncionesSQL
    {
        // Tipos que reciben Vb2Sql y Sql2Vb, con los valores de VariantType.
        public enum VB2SQLType
        {
            TipoFecha = 7,
            TipoString = 8
        }

        public enum TipoDato
        {
            deFecha = 7,
            deString = 8
        }

        public enum Sql2VbTypes
        {
            String = 8,
            Long = 20
        }

        #region Metodos Publicos
        /// <summary>
        /// Returns the value as text for a SQL statement, with no quotes added around it; a VbType
        /// of 0 means the type is inferred. A database null gives an empty string whatever the
        /// type, so the caller decides how to write it.
        /// </summary>
        public static string Vb2Sql(object VbValue, int VbType = 0)
        {
            string returnValue;

            // Si mandan el tipo en cero debemos de agregarlo nosotros Usando el VarType
            if ((VbType == 0)) {
                // Inference only changes a few cases: Empty is treated as text, Byte as Integer,
                // and Single, Currency and Decimal as Double so they get the dot decimal separator
                // below; any other VarType is used as it is.
                switch (Information.VarType(RuntimeHelpers.GetObjectValue(VbValue))) {
                    case Microsoft.VisualBasic.VariantType.Empty:
                        // Texto
                        VbType = (int)VariantType.String;
                        break;
                    case Microsoft.VisualBasic.VariantType.Byte:
                        // Integrer
                        VbType = (int)VariantType.Integer;
                        break;
                    // Caso 1,3,4,x Falla enviado 87.02 double
                    case Microsoft.VisualBasic.VariantType.Single:
                    case Microsoft.VisualBasic.VariantType.Currency:
                    case Microsoft.VisualBasic.VariantType.Decimal:
                        VbType = (int)VariantType.Double;
                        break;
                    default:
                        VbType = (int)Information.VarType(RuntimeHelpers.GetObjectValue(VbValue));
                        break;
                }
            }
    
    
            if ((Information.VarType(RuntimeHelpers.GetObjectValue(VbValue)) == VariantType.Null)) {
                returnValue = "";
            } else {
                switch ((VariantType)VbType) {
                    case Microsoft.VisualBasic.VariantType.String: //8:  Texto, duplicar comillas simples
                        // Only single quotes are doubled, for example it's becomes it''s; the
                        // caller still has to wrap the result in quotes.
                        returnValue = Strings.Replace(Conversions.ToString(VbValue), "\'", "\'\'", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                        break;
                    case Microsoft.VisualBasic.VariantType.Double: //5:   Double con punto decimal
                        // Format with an empty pattern gives the culture's general form, so under
                        // a comma-decimal culture 87.02 first becomes 87,02 and the replace turns
                        // it back into 87.02; every comma in the text is replaced.
                        returnValue = Strings.Replace(Strings.Format(RuntimeHelpers.GetObjectValue(VbValue), ""), ",", ".", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                        break;
                    case Microsoft.VisualBasic.VariantType.Integer: //3:  Entero
                    case Microsoft.VisualBasic.VariantType.Long: //20:  Entero largo
                        // Integer and Long are written in general format, with no separator
                        // replacement.
                        returnValue = Strings.Format(RuntimeHelpers.GetObjectValue(VbValue), "");
                        break;
                    case Microsoft.VisualBasic.VariantType.Date: // 7:  Fecha Mapear a Fecha tambien
                        // En Caso sea una fecha vacia regresar al año 1900 Es necesario para las consultas
                        if ((Conversions.ToBoolean(Operators.OrObject(Operators.CompareObjectEqual(VbValue, "01/01/1900", false), Operators.CompareObjectEqual(VbValue, "12:00:00 AM", false))))) {
                            returnValue = "01/01/1900";
                        } else {
                            returnValue = Conversions.ToString(VbValue);
                        }
                        break;
                    case Microsoft.VisualBasic.VariantType.Boolean: //11:   Boolean
                        // En Caso que sea un Boolean de True a S y de False a N
                        returnValue = Conversions.ToString(Interaction.IIf(Conversions.ToBoolean(VbValue), "S", "N"));
                        break;
                    default:
                        returnValue = Conversions.ToString(VbValue);
                        break;
                }
            }
    
            return returnValue;
        }

        /// <summary>
        /// Turns a database value into an object of the VariantType given by VbType; there is no
        /// inference here, so an unknown code falls to the default case and returns the value
        /// unchanged except for null.
        /// </summary>
        public static object Sql2Vb(object SqlValue, int VbType)
        {
            DateTime vDummy = default(DateTime);

            switch ((VariantType)VbType) {
                case Microsoft.VisualBasic.VariantType.String: // 8 Requiere Que sea String
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = "";
                    }
                    return RuntimeHelpers.GetObjectValue(SqlValue);
                case Microsoft.VisualBasic.VariantType.Double: // 5
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = 0.0;
                    }
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Decimal)) {
                        // A Decimal is turned into text and its comma replaced by a dot because
                        // Conversion.Val only reads a dot as the decimal separator; for example
                        // 12,5 under a comma culture becomes 12.5 instead of stopping at 12.
                        SqlValue = Strings.Replace(Conversions.ToString(SqlValue), ",", ".", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    }
                   
                    return Conversion.Val(RuntimeHelpers.GetObjectValue(SqlValue));
                case Microsoft.VisualBasic.VariantType.Integer: // 3
                case Microsoft.VisualBasic.VariantType.Long: // 20
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = 0.0;
                    }
    
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Decimal)) {
                        SqlValue = Strings.Replace(Conversions.ToString(SqlValue), ",", ".", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    }

                    // Val returns a Double, Math.Round rounds halves to even (2.5 becomes 2, 3.5
                    // becomes 4), and the checked cast throws OverflowException outside the long
                    // range; the result is a boxed long for both Integer and Long codes.
                    return checked((long)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(SqlValue))));
                case Microsoft.VisualBasic.VariantType.Date: // 7
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = vDummy;
                    }
    
                    // Both a null and the 1900-01-01 placeholder written by Vb2Sql come back as
                    // DateTime's default value, 1 January of year 1.
                    if ((Operators.ConditionalCompareObjectEqual(SqlValue, DateAndTime.DateSerial(1900, 1, 1), false))) {
                        SqlValue = vDummy;
                    }
                    return RuntimeHelpers.GetObjectValue(SqlValue);
                case Microsoft.VisualBasic.VariantType.Boolean: // 11
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = "";
                    }
                    // Only a value equal to S gives true; N, a null turned into empty text, or
                    // anything else gives false.
                    return RuntimeHelpers.GetObjectValue(Operators.CompareObjectEqual(SqlValue, "S", false));
                default:
                    if ((Information.VarType(RuntimeHelpers.GetObjectValue(SqlValue)) == VariantType.Null)) {
                        SqlValue = "";
                    }
                    return RuntimeHelpers.GetObjectValue(SqlValue);
            }
        }
    
        #endregion
    }
}
