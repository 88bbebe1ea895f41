/*
 * Holds the offline program's SQL helpers. Each helper builds a text SqlCommand with named
 * parameters and passes it to DB.ExecuteCommand for result sets or to DB.ExecuteScalar for single
 * values, always through the default "ConnectionString" settings key. The helpers fall into three
 * groups: description lookups by id that return a string or null, list and detail queries that
 * return a DataSet, and inserts or deletes on saved signatures. Two queries filter by the
 * country_id in Properties.Settings.Default, not by an argument. Exceptions from DB reach the
 * caller, except in bp_saved_signatures_create, which turns any failure into false.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using Spectrum.Data;

namespace SpectrumOffline
{
    class DBProxy
    {
        #region saved_signatures
        /// <summary>
        /// Goes through ExecuteCommand and discards the empty DataSet it returns; an id that
        /// matches no row deletes nothing and raises no error.
        /// </summary>
        public static void bp_saved_signatures_delete(int saved_signature_id)
        {
            string sql_str = "DELETE FROM SAVED_SIGNATURES WHERE id = @id";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", saved_signature_id);

            DB.ExecuteCommand(cmd);
        }
        #endregion

        #region text_items

        public static string uf_text_item_decode(int text_item_id)
        {
            SqlCommand cmd = new SqlCommand("SELECT description FROM TEXT_ITEMS WHERE id = @id");
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", text_item_id);
            // ExecuteScalar gives DBNull when the description is NULL and null when no row
            // matches; (string)null is null, so both cases return null.
            object output = DB.ExecuteScalar(cmd);
            if (output is System.DBNull)
            {
                return null;
            }
            else
            {
                // A non-string column value would throw InvalidCastException here.
                return (string)output;
            }
        }

        #endregion

        #region product_thickness_translation
        public static string uf_product_thickness_translation(int product_thickness_id)
        {
            // The + concatenation is done in SQL, so a NULL in any joined description turns the
            // whole result NULL and the method returns null. Parts "A", "B" and 4 give "A, B,
            // 4mm".
            string sql_str = "SELECT pt.description + ', ' + pr.description + ', '+ CAST(th.mm as varchar(10)) + 'mm' as description ";
            sql_str += "FROM PRODUCT_THICKNESSES pth ";
            sql_str += "JOIN PRODUCTS p on p.id=pth.product_id ";
            sql_str += "JOIN PRODUCT_TYPES pt on pt.id=p.product_type_id ";
            sql_str += "JOIN PROCESSES pr on pr.id=p.process_id ";
            sql_str += "JOIN THICKNESSES th on th.id=pth.thickness_id ";
            sql_str += "WHERE pth.id = @product_thickness_id";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@product_thickness_id", product_thickness_id);
            // A product thickness id with no row in any one of the inner-joined tables gives no
            // row, and therefore null.
            object output = DB.ExecuteScalar(cmd);
            if (output is System.DBNull)
            {
                return null;
            }
            else
            {
                return (string)output;
            }
        }
        #endregion

        #region product_type_translation

        public static string uf_product_type_translation(int product_type_id)
        {
            SqlCommand cmd = new SqlCommand("SELECT description FROM PRODUCT_TYPES WHERE id = @id");
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", product_type_id);
            // Same null handling as uf_text_item_decode, but reading PRODUCT_TYPES.
            object output = DB.ExecuteScalar(cmd);
            if (output is System.DBNull)
            {
                return null;
            }
            else
            {
                return (string)output;
            }
        }

        #endregion

        #region process_translation
        public static string uf_process_translation(int process_id)
        {
            SqlCommand cmd = new SqlCommand("SELECT description FROM PROCESSES WHERE id = @id");
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", process_id);
            // Same pattern, reading PROCESSES.
            object output = DB.ExecuteScalar(cmd);
            if (output is System.DBNull)
            {
                return null;
            }
            else
            {
                return (string)output;
            }
        }

        #endregion

        #region saved_signatures

        public static bool bp_saved_signatures_create(int registration_id, String signature, int signature_id)
        {
            // Starts as true and is cleared only when DB throws.
            bool success = true;
            string sql_str = "INSERT SAVED_SIGNATURES(registration_id, signature, signature_id, created_on) ";
            sql_str += "VALUES (@registration_id, @signature, @signature_id, @today)";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            cmd.Parameters.AddWithValue("@registration_id", registration_id);
            cmd.Parameters.AddWithValue("@signature", signature);
            cmd.Parameters.AddWithValue("@signature_id", signature_id);
            // created_on takes the local clock of the machine running this code, not the server's
            // time.
            cmd.Parameters.AddWithValue("@today", DateTime.Now);

            try
            {
                // ExecuteScalar is used only to run the INSERT; its result (null for an INSERT) is
                // not kept.
                DB.ExecuteScalar(cmd);
            }
            catch (Exception)
            {
                // All exceptions are caught, including the wrapped SqlException, so the caller
                // gets false with no error details.
                success = false;
            }

            return success;
        }
        #endregion

        #region gas_translation

        public static string uf_gas_translation(int gas_id)
        {
            SqlCommand cmd = new SqlCommand("SELECT description FROM GASSES WHERE id = @id");
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", gas_id);
            // Same lookup pattern, reading GASSES.
            object output = DB.ExecuteScalar(cmd);
            if (output is System.DBNull)
            {
                return null;
            }
            else
            {
                return (string)output;
            }
        }

        #endregion

        #region hierarchy

        public static DataSet pr_product_hierarchy(int signature_id, int position)
        {
            // Returns the benefit, family, type, process and thickness rows allowed in a given
            // position for the configured country. For each row, the character at offset
            // @signature_id of allowed_in_position_N (N = @position) must be 1 or 2; with position
            // 2 and signature_id 3, the third character of allowed_in_position_2 is checked. A
            // position outside 1 to 4 makes the CASE NULL, so no rows return. Rows are ordered by
            // benefit, link, process sort orders and then thickness.
            string sql_str = "SELECT DISTINCT b.description as benefit, 	               b.id as benefit_id,  	        pf.description as product_family,  	        pf.id as product_family_id,             pt.description as product_type,             pt.id as product_type_id, 	        prc.description as process,  	        prc.id as process_id,             cast(cast(th.mm  as float) as varchar(20))+'mm' as thickness,  	        product_thickness_id,             th.mm,             b.sort_order,             bpfl.sort_order,             pfptl.sort_order,             prc.sort_order FROM     BENEFITS b  \tJOIN BENEFIT_PRODUCT_FAMILY_LINKS bpfl ON bpfl.benefit_id = b.id \tJOIN PRODUCT_FAMILY_PRODUCT_TYPE_LINKS pfptl ON pfptl.product_family_id = bpfl.product_family_id \tJOIN PRODUCT_TYPES PT ON PT.id=pfptl.product_type_id \tJOIN PRODUCTS PR ON PR.product_type_id = pt.id \tJOIN PRODUCT_THICKNESSES PTH on pth.product_id=pr.id JOIN PRODUCT_THICKNESS_COUNTRY_LINKS ptcl on ptcl.product_thickness_id=pth.id AND country_id=@country_id \tJOIN PRODUCT_FAMILIES PF ON PF.id = pfptl.product_family_id JOIN THICKNESSES th on th.id=pth.thickness_id JOIN PROCESSES prc on prc.id=pr.process_id  	WHERE  	    CASE @position 		WHEN 1 THEN SUBSTRING(allowed_in_position_1,@signature_id,1)  		WHEN 2 THEN SUBSTRING(allowed_in_position_2,@signature_id,1)  		WHEN 3 THEN SUBSTRING(allowed_in_position_3,@signature_id,1)  		WHEN 4 THEN SUBSTRING(allowed_in_position_4,@signature_id,1)  	END in (1,2) ORDER BY        b.sort_order,        bpfl.sort_order,        pfptl.sort_order,        prc.sort_order,        th.mm ";
            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@position", position);
            cmd.Parameters.AddWithValue("@signature_id", signature_id);
            // The country comes from application settings, so product thicknesses not linked to
            // that country are left out by the join.
            cmd.Parameters.AddWithValue("@country_id", Properties.Settings.Default.country_id);

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }

        

        #endregion

        #region saved_signatures

        public static DataSet bp_saved_signatures_list()
        {
            // The constant -1 is written into the SQL text, not passed as a parameter, so only
            // rows with registration_id -1 come back, oldest created_on first.
            string sql_str = string.Format("SELECT * FROM SAVED_SIGNATURES WHERE registration_id = {0} ORDER BY created_on", (-1));

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region get_default_settings

        public static DataSet get_default_settings()
        {
            // SELECT * means the returned columns follow the table's current schema.
            string sql_str = "SELECT * FROM DEFAULT_SETTINGS";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region cavity_thickness_list

        public static DataSet bp_cavity_thicknesses_list()
        {
            // Returns every row and column of CAVITY_THICKNESSES, unfiltered.
            string sql_str = "SELECT * FROM CAVITY_THICKNESSES";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region secondary_thickness_list

        public static DataSet bp_secondary_thicknesses_list()
        {
            // Returns every row and column of SECONDARY_THICKNESSES, unfiltered.
            string sql_str = "SELECT * FROM SECONDARY_THICKNESSES";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region gasses_list

        public static DataSet bp_gasses_list()
        {
            // Returns all gasses, unlike bp_secondary_gasses_list, which keeps only those flagged
            // secondary.
            string sql_str = "SELECT * FROM GASSES";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region secondary_gasses_list

        public static DataSet bp_secondary_gasses_list()
        {
            // Keeps only gasses with can_be_secondary = 1.
            string sql_str = "SELECT * FROM GASSES WHERE can_be_secondary = 1";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }
        #endregion

        #region languages

        public static DataSet up_languages_list(int country_id)
        {
            // Renames the columns to id and description; a country with no language links gives an
            // empty table.
            string sql_str = "SELECT language_id AS id, translation AS description FROM COUNTRY_LANGUAGE_LINKS cll JOIN LANGUAGES l on l.id=cll.language_id WHERE country_id=@country_id";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@country_id", country_id);

            DataSet ds = DB.ExecuteCommand(cmd);

            return ds;
        }

        #endregion

        #region product_type
        public static DataSet pr_product_type_from_product_thickness(int product_thickness_id)
        {
            // Loads the optical, weight and position data for one product thickness. IsNull turns
            // missing weights into 0. The country join gives an empty table when the product
            // thickness is not linked to the configured country.
            string sql_str = "  SELECT DISTINCT resistivity,         emissivity1,         emissivity2,         mm,         mm_for_weight_calculation,         flip_spectral_data,         side_1_coating_id,         side_2_coating_id,                     product_code_first_pane,                    product_code_other_panes,         pty.id as product_type_id,         process_id,         allowed_in_position_1,         allowed_in_position_2,         allowed_in_position_3,         allowed_in_position_4,         flip_coating_in_position_1,         flip_coating_in_position_2,         flip_coating_in_position_3,         flip_coating_in_position_4,         IsNull(pth.weight_25,0) as weight_25,         IsNull(pth.weight_10,0) as weight_10,         IsNull(pth.weight_07,0) as weight_07 FROM PRODUCT_TYPES pty JOIN PRODUCTS p ON p.product_type_id=pty.id JOIN PRODUCT_THICKNESSES pth ON pth.product_id=p.id JOIN THICKNESSES th ON th.id=pth.thickness_id JOIN PRODUCT_THICKNESS_COUNTRY_LINKS ptcl ON ptcl.product_thickness_id=pth.id  AND country_id = @country_id WHERE pth.id = @product_thickness_id";
            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@country_id", Properties.Settings.Default.country_id);
            cmd.Parameters.AddWithValue("@product_thickness_id", product_thickness_id);
            DataSet ds = DB.ExecuteCommand(cmd);
            return ds;
        }
        #endregion

        #region get_signature
        public static string get_signature(int signature_id)
        {
            string sql_str = "SELECT signature FROM DEFAULT_SPECTRUM_SIGNATURES WHERE id = @signature_id";
            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;

            cmd.Parameters.AddWithValue("@signature_id", signature_id);
            DataSet ds = DB.ExecuteCommand(cmd);
            // Reads the first row only; when no row matches, the row indexer throws
            // IndexOutOfRangeException, and a NULL signature becomes "" through DBNull.ToString.
            return ds.Tables[0].Rows[0]["signature"].ToString();
        }
        #endregion

        #region get_product_thickness_description

        public static string get_product_thickness_description(int product_thickness_id)
        {
            // With no format arguments, string.Format returns the text unchanged. The query builds
            // the same text as uf_product_thickness_translation, but goes through a DataSet.
            string sql_str = string.Format("SELECT pt.description + ', ' + pr.description + ', ' + cast(th.mm as varchar(10)) + 'mm' as description ");
            sql_str += "FROM PRODUCT_TYPES pt ";
            sql_str += "JOIN PRODUCTS p on pt.id=p.product_type_id ";
            sql_str += "join PRODUCT_THICKNESSES pth on pth.product_id=p.id ";
            sql_str += "JOIN PROCESSES pr on pr.id=p.process_id ";
            sql_str += "JOIN THICKNESSES th on th.id=pth.thickness_id ";
            sql_str += "WHERE pth.id=@product_thickness_id ";

            SqlCommand cmd = new SqlCommand(sql_str);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@product_thickness_id", product_thickness_id);

            DataSet ds = DB.ExecuteCommand(cmd);

            // Unlike uf_product_thickness_translation, a NULL description here gives "" rather
            // than null, and a missing row throws IndexOutOfRangeException.
            return ds.Tables[0].Rows[0]["description"].ToString();
        }

        #endregion

    }
}
