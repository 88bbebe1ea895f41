//
// Spectrum.Data.DB
// 
// A stateless database access object consisting of
// static methods that remain open only as long as
// the duration of the method
// 

using System;
using System.Data;
using System.Data.SqlClient;
using System.Configuration;

namespace Spectrum.Data {
    
    /// <summary>
    /// Runs SQL Server commands using a connection string looked up by key in the application
    /// settings, and returns either a filled DataSet or a single value. The shorter overloads fall
    /// through to the full ones, using an empty result name (table name left unchanged) and the
    /// settings key "ConnectionString" by default. Each call gives the caller's command a new
    /// connection and applies the optional CommandTimeout setting. Any SqlException is rethrown as
    /// a plain Exception whose message lists the command text and each parameter name and value,
    /// with the original exception kept as the inner exception.
    /// </summary>
    public class DB {
        public static DataSet ExecuteCommand(System.Data.SqlClient.SqlCommand command) {
            return ExecuteCommand(command, "");
        }

        public static DataSet ExecuteCommand(System.Data.SqlClient.SqlCommand command, string result_name) {
            return ExecuteCommand(command, result_name, "ConnectionString");
        }

        public static DataSet ExecuteCommand(System.Data.SqlClient.SqlCommand command, string result_name, string connection_string) {
            DataSet ds = new DataSet();
            // The argument is an appSettings key, not connection text, and any Connection the
            // caller set on the command is replaced.
            command.Connection = new SqlConnection(ConfigurationSettings.AppSettings[connection_string]);

            try {
                SqlDataAdapter da = new SqlDataAdapter(command);
                // An empty or missing CommandTimeout keeps the command's default timeout.
                if (!string.IsNullOrEmpty(ConfigurationSettings.AppSettings["CommandTimeout"])) {
                    // A non-numeric value makes int.Parse throw a FormatException, which is not a
                    // SqlException and so reaches the caller unwrapped.
                    command.CommandTimeout = int.Parse(ConfigurationSettings.AppSettings["CommandTimeout"]);
                }
                // Fill opens the closed connection itself and closes it again afterwards, so this
                // method has no Open or Close.
                da.Fill(ds);

                // Only the first table is renamed: with result_name "items" and two result sets,
                // Tables[0] becomes "items" and the second keeps its default name.
                if (result_name != "" && ds.Tables.Count > 0) {
                    ds.Tables[0].TableName = result_name;
                }
            }
            catch (SqlException e) {
                // For one parameter @id with value 5 the message reads "Failure executing '<text>'
                // Parameters:" followed by "@id=[5]", each on its own line.
                string error_message = "\r\nFailure executing '" + command.CommandText + "' Parameters:\r\n";
                foreach (SqlParameter p in command.Parameters) {
                    error_message += p.ParameterName + "=[" + p.Value + "]\r\n";
                }

                throw new Exception(error_message, e);
            }
            return ds;
        }

        public static object ExecuteScalar(System.Data.SqlClient.SqlCommand command) {
            return ExecuteScalar(command, "ConnectionString");
        }

        public static object ExecuteScalar(System.Data.SqlClient.SqlCommand command, string connection_string) {
            command.Connection = new SqlConnection(ConfigurationSettings.AppSettings[connection_string]);

            try {
                if (!string.IsNullOrEmpty(ConfigurationSettings.AppSettings["CommandTimeout"])) {
                    command.CommandTimeout = int.Parse(ConfigurationSettings.AppSettings["CommandTimeout"]);
                }
                // ExecuteScalar needs an open connection, unlike Fill, so it is opened here.
                command.Connection.Open();
                return command.ExecuteScalar();
            }
            catch (SqlException e) {
                string error_message = "\r\nFailure executing '" + command.CommandText + "' Parameters:\r\n";
                foreach (SqlParameter p in command.Parameters) {
                    error_message += p.ParameterName + "=[" + p.Value + "]\r\n";
                }

                throw new Exception(error_message, e);
            }
            finally {
                // Runs after the scalar is read and also when an exception is thrown, so the
                // connection never stays open after the call.
                command.Connection.Close();
            }
        }

    }
}
