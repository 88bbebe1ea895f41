/*
 * Runs SQL Server Compact commands against either a caller-supplied connection string or, when
 * that string is empty, the ce_connection_string application setting. Each call assigns a new
 * SqlCeConnection to the command, replacing any it already had, so callers only supply the command
 * text and parameters. Both paths turn a SqlCeException into a plain Exception whose message lists
 * the command text and every parameter name and value, with the original exception kept as the
 * inner one.
 */
using System;
using System.Data;
using System.Data.SqlServerCe;
using SpectrumOffline.Properties;

namespace Spectrum.DataCe
{
    /// <summary>
    /// Database Access Class.  
    /// </summary>
    public class DBCe
    {
        public static DataSet ExecuteCommand(SqlCeCommand command)
        {
            return ExecuteCommand(command, "");
        }
       /// <summary>
       /// Method use to select all the information matching the command in the given command parameter
       /// </summary>
        public static DataSet ExecuteCommand(SqlCeCommand command, string connection_string)
        {
            DataSet ds = new DataSet();
            if (connection_string != "")
                command.Connection = new SqlCeConnection(connection_string);
            else
                command.Connection = new SqlCeConnection(SpectrumOffline.Properties.Settings.Default.ce_connection_string);

            try
            {
                // The data adapter opens the closed connection for the fill and closes it again
                // afterwards, so this path needs no explicit Open or Close, unlike ExecuteScalar.
                SqlCeDataAdapter da = new SqlCeDataAdapter(command);
                da.Fill(ds);
            }
            catch (SqlCeException sqle)
            {
                string text = "\r\nFailure executing '" + command.CommandText + "' Parameters:\r\n";
                foreach (SqlCeParameter param in command.Parameters)
                    text += param.ParameterName + "=[" + param.Value + "]\r\n";

                throw new Exception(text, sqle);
            }
            return ds;
        }

        public static object ExecuteScalar(SqlCeCommand command)
        {
            return ExecuteScalar(command, "");
        }
        /// <summary>
        /// Execute a select command with a scalar return
        /// </summary>
        public static object ExecuteScalar(SqlCeCommand command, string connection_string)
        {
            if (connection_string != "")
                command.Connection = new SqlCeConnection(connection_string);
            else
                command.Connection = new SqlCeConnection(SpectrumOffline.Properties.Settings.Default.ce_connection_string);

            try
            {
                // Here the connection must be opened by hand, and the finally block closes it
                // whether the scalar is returned or the wrapped exception is thrown.
                command.Connection.Open();
                return command.ExecuteScalar();
            }
            catch (SqlCeException sqle)
            {
                string text = "\r\nFailure executing '" + command.CommandText + "' Parameters:\r\n";
                foreach (SqlCeParameter param in command.Parameters)
                    text += param.ParameterName + "=[" + param.Value + "]\r\n";

                throw new Exception(text, sqle);
            }
            finally
            {
                command.Connection.Close();
            }
        }
    }
}
