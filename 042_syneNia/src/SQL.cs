/*
 * Wraps one SqlConnection and an optional SqlTransaction so callers can run SQL text through a
 * single object. The connection is opened with ConnectionOpen and the command timeout is set with
 * New. Writes and reads can then be grouped between BeginTransaction and Commit or Rollback. Each
 * Read attaches the transaction only while InTrans is true. Every operation returns Results.Ok as
 * a double on success and passes any exception up to the caller.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace syneNia
{
    public class SQL
    {
        /// <summary>
        /// These values are returned cast to double; the methods here only ever return Ok, since
        /// failures leave by exception.
        /// </summary>
        public enum Results
        {
            Empty = 0,
            Ok = 1,
            Err = 2
        }

        private SqlTransaction oTransaccion;
        private SqlConnection oConexion;
        /// <summary>
        /// Commit and Rollback act only while this is true, so calling either twice, or without
        /// BeginTransaction, does nothing.
        /// </summary>
        private bool InTrans = false;
        private SqlDataAdapter DataAdapter = new SqlDataAdapter();
        // ''      'este es el timeout que se le asigna al comando
        private int gTimeOut;

        public void BeginTransaction()
        {
            try
            {
                // Needs ConnectionOpen first, because oConexion stays null until then.
                this.oTransaccion = this.oConexion.BeginTransaction();
                this.InTrans = true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void Commit()
        {
            try
            {
                if (this.InTrans)
                {
                    this.oTransaccion.Commit();
                    // Clearing the flag means later Reads stop attaching the finished transaction.
                    this.InTrans = false;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void Rollback()
        {
            try
            {
                if (this.InTrans)
                {
                    this.oTransaccion.Rollback();
                    this.InTrans = false;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void ConnectionOpen(string StringConexion)
        {
            // Me conecto a la base de datos
            this.oConexion = new SqlConnection(StringConexion);
            // Each call replaces oConexion with a new connection, but the transaction fields and
            // InTrans are left as they were.
            this.oConexion.Open();
        }

        public void ConnectionClose()
        {
            // cierro la conexion
            this.oConexion.Close();
        }

        public double Write(string sSql, out double nFilasAfectadas)
        {
            try
            {
                SqlCommand Comando = new SqlCommand(sSql, this.oConexion);
                // Write sets the transaction without checking InTrans; before any BeginTransaction
                // the field is null and the command runs on its own.
                Comando.Transaction = this.oTransaccion;
                // gTimeOut stays zero until New is called, and SqlCommand treats zero as no time
                // limit.
                Comando.CommandTimeout = this.gTimeOut;
                // ''Ejecuto la Sentencia y guardo las Filas afectadas en nFilasAfectadas
                nFilasAfectadas = Comando.ExecuteNonQuery();
                // Rows affected come back through the out parameter, for example 3 for an UPDATE
                // touching three rows, while the return value is always 1.
                return (double)Results.Ok;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public double Read(string sSql, out DataTable oDataTable)
        {
            try
            {
                // ''Declaro el Objeto Comando
                SqlCommand Comando = new SqlCommand(sSql, this.oConexion);
                Comando.CommandTimeout = this.gTimeOut;
                if (this.InTrans)
                    Comando.Transaction = this.oTransaccion;

                // ''Ejecuto la sentencia
                SqlDataAdapter DataAdapter = new SqlDataAdapter(Comando);

                oDataTable = new DataTable();
                // The connection is already open, so Fill loads the first result set into the
                // table without opening or closing it.
                DataAdapter.Fill(oDataTable);

                return (double)Results.Ok;
            }

            catch (Exception ex)
            {
                throw ex;
            }
        }

        public double Read(string sSql, out DataSet oDataSet)
        {
            try
            {
                // ''Declaro el Objeto Comando
                SqlCommand Comando = new SqlCommand(sSql, this.oConexion);
                Comando.CommandTimeout = this.gTimeOut;
                if (this.InTrans)
                    Comando.Transaction = this.oTransaccion;

                // ''Ejecuto la sentencia
                SqlDataAdapter DataAdapter = new SqlDataAdapter(Comando);

                oDataSet = new DataSet();
                // The DataSet overload gets one table per result set, so a batch of two SELECTs
                // gives two tables.
                DataAdapter.Fill(oDataSet);

                return (double)Results.Ok;
            }

            catch (Exception ex)
            {
                throw ex;
            }
        }

        public double Read(string sSql, out SqlDataReader oDataReader)
        {
            try
            {
                // Declaro el Objeto Comando
                SqlCommand Comando = new SqlCommand(sSql, this.oConexion);
                Comando.CommandTimeout = this.gTimeOut;

                if (this.InTrans)
                    Comando.Transaction = this.oTransaccion;

                // Ejecuto la sentencia
                oDataReader = Comando.ExecuteReader();
                // The reader stays open on the shared connection, so the caller must close it
                // before running another command here.
                return (double)Results.Ok;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Despite the name this builds nothing; it only stores the timeout in seconds used by
        /// every later command.
        /// </summary>
        public void New(int QueryTimeOut)
        {
            // ''Este no es el Timeout de la Base de Datos
            // ''es el del Objeto SqlCommand
            this.gTimeOut = QueryTimeOut;
        }
    }
}
