/*
 * Wraps one SqlConnection and at most one active transaction for running raw SQL text.
 * ConnectionOpen must be called first; BeginTransaction then sets the flag that Commit and
 * Rollback check, so calling either with no open transaction does nothing. Write always attaches
 * the stored transaction, which is null until BeginTransaction runs, while the three Read
 * overloads attach it only while the flag is set. Every command uses the timeout given to the
 * constructor, and errors are rethrown to the caller, so a returned value is always Ok.
 */
namespace DraviFen.AccesoDatos{
    using System;
    using System.Data;
    using System.Data.SqlClient;
    
    public class SQL
    {
        /// <summary>
        /// Several names share a value, so the enum has only five distinct values, 0 to 4, and
        /// converting a value back to a name may give any of its aliases.
        /// </summary>
        public enum Results
        {
            Empty = 0,
            Ok = 1,
            Err = 2,
            // Otros nombres con que los llamadores usan estos resultados.
            Exito = 1,
            Bien = 1,
            Correcto = 1,
            Success = 1,
            SQL_EXECUTED_OK = 1,
            SinRegistros = 0,
            Warning = 0,
            Error = 2,
            ErrorBD = 3,
            Failed = 4
        }

        public class Registros
        {
        }
    
        private System.Data.SqlClient.SqlTransaction oTransaccion;
        public System.Data.SqlClient.SqlConnection  oConexion;
        /// <summary>
        /// True only between BeginTransaction and the next Commit or Rollback.
        /// </summary>
        private bool InTrans;
        /// <summary>
        /// Seconds applied as CommandTimeout to each command; 0 means no limit.
        /// </summary>
        private int gTimeOut;
        private System.Data.SqlClient.SqlDataAdapter DataAdapter;
        
        public void BeginTransaction()
        {
            try
            {
                oTransaccion = oConexion.BeginTransaction();
                InTrans = true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    
        public void Commit() {
            try {
                if ((InTrans)) {
                    oTransaccion.Commit();
                    InTrans = false;
                }
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
        public void Rollback() {
            try {
                if ((InTrans)) {
                    oTransaccion.Rollback();
                    InTrans = false;
                }
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
        public void ConnectionOpen(string StringConexion) {
            // Each call replaces the stored connection with a new one and opens it.
            oConexion = new SqlConnection( StringConexion);
            oConexion.Open();
        }
    
        public void ConnectionClose() {
            oConexion.Close();
        }
    
        public long Write(string sSql, ref double nFilasAfectadas) {
            try {
                SqlCommand oCommand = new SqlCommand(sSql, oConexion);
                oCommand.Transaction = oTransaccion;
                oCommand.CommandTimeout = gTimeOut;
                // The affected row count is passed back through the double reference; for
                // statements other than INSERT, UPDATE or DELETE ExecuteNonQuery gives -1.
                nFilasAfectadas = oCommand.ExecuteNonQuery();
                return Convert.ToInt64(Results.Ok);
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
        public long Read(string sSql, ref DataSet oDataSet) {
            try {
                SqlCommand oCommand= new SqlCommand(sSql,oConexion);
                oCommand.CommandTimeout =gTimeOut;

                if ((InTrans)) {
                    oCommand.Transaction = oTransaccion;
                }

                SqlDataAdapter oDa = new SqlDataAdapter(oCommand);
    
                oDataSet = new DataSet();
                // Fill only opens and closes the connection when it is closed; here it is already
                // open, so it stays open afterwards.
                oDa.Fill(oDataSet);
                return Convert.ToInt64(Results.Ok);
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
        public long Read(string sSql, ref DataTable oDataTable) {
            try {
                SqlCommand oCommand = new SqlCommand(sSql, oConexion);
                oCommand.CommandTimeout = gTimeOut;
    
                if ((InTrans)) {
                    oCommand.Transaction = oTransaccion;
                }
    
                SqlDataAdapter oDa = new SqlDataAdapter(oCommand);
    
                oDataTable = new DataTable();
                oDa.Fill(oDataTable);
                return Convert.ToInt64(Results.Ok);
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
        public long Read(string sSql, ref SqlDataReader oDataReader) {
            try {
                SqlCommand oCommand = new SqlCommand(sSql, oConexion);
                oCommand.CommandTimeout = gTimeOut;
    
                if ((InTrans)) {
                    oCommand.Transaction = oTransaccion;
                }

                // The caller receives the open reader and must close it; until then this
                // connection cannot run other commands unless the connection string enables
                // multiple active result sets.
                oDataReader = oCommand.ExecuteReader();
    
                return Convert.ToInt64(Results.Ok);
            }
            catch (Exception ex) {
                throw ex;
            }
        }
    
           /// <summary>
           /// Starts outside any transaction with the timeout stored for all later commands; there
           /// is no connection until ConnectionOpen runs.
           /// </summary>
           public SQL(int QueryTimeOut) {
            InTrans = false;
            DataAdapter = new SqlDataAdapter();
            gTimeOut = QueryTimeOut;
        }
    }
}
