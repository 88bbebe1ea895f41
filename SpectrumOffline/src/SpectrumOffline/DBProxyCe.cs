/*
 * Gives the program static helpers for queries against SQL Server Compact databases. Each method
 * builds a SqlCeCommand, hands it to Spectrum.DataCe.DBCe, and turns the resulting DataSet or
 * scalar into a string, bool or DataSet. Calls that pass
 * Settings.Default.local_ce_connection_string go to that local database, which holds settings
 * values and saved signatures. Catalogue lookups use the DBCe overloads without a connection
 * string. Language, country and connection values are read from Settings.Default on every call, so
 * a changed setting takes effect at the next query; the class holds no state, so methods can be
 * called in any order.
 */
using System;
using System.Data;
using System.Data.SqlServerCe;
using System.Windows.Forms;
using SpectrumOffline.Properties;

namespace SpectrumOffline
{
    class DBProxyCe
    {

        /// <summary>
        /// Creates a database at the location given by the local connection string setting.
        /// </summary>
        public static void LocalCreateDB(string db_name)
        {
            string connectionString = Settings.Default.local_ce_connection_string;
            SqlCeEngine en = new SqlCeEngine();
            en.LocalConnectionString = connectionString;
            // Any exception from CreateDatabase is swallowed, so the method returns the same way
            // whether or not a database was created, and callers cannot tell which happened.
            try
            {
                en.CreateDatabase();
            }
            catch (Exception)
            {
            }
            // Dispose sits after the try/catch, so it runs both after success and after a
            // swallowed failure.
            en.Dispose();
        }

        /// <summary>
        /// Runs any SQL text as is, so callers must build it themselves. The connection and command
        /// are disposed before it returns, whether the statement succeeds or throws.
        /// </summary>
        public static void LocalExecuteSQL(string sql)
        {
            string local_ce_connection_string = Settings.Default.local_ce_connection_string;
            using (SqlCeConnection con = new SqlCeConnection(local_ce_connection_string))
            {
                con.Open();
                using (SqlCeCommand cmd = con.CreateCommand())
                {
                    cmd.CommandText = sql;
                    cmd.CommandType = CommandType.Text;
                    // ExecuteScalar is used only to run the statement and its result is discarded,
                    // so this suits INSERT, UPDATE, DELETE or DDL text.
                    cmd.ExecuteScalar();
                }
            }
        }

        /// <summary>
        /// Reads one value from the DEFAULT_VALUES name/value table in the local database. The
        /// first row is indexed directly, so a name with no row makes the Rows indexer throw
        /// instead of returning null. A NULL value comes back as an empty string through ToString.
        /// </summary>
        public static string GetLocalSetting(string name)
        {
            string local_ce_connection_string = Settings.Default.local_ce_connection_string;
            string sql = "SELECT [value] FROM DEFAULT_VALUES WHERE [name]=@name";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            // A null name is bound as an empty string, so it matches a row whose name is empty
            // rather than sending a null parameter.
            cmd.Parameters.AddWithValue("@name", name ?? "");
            // The command is built without a connection; DBCe receives the local connection string
            // alongside it.
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd, local_ce_connection_string);
            string value = ds.Tables[0].Rows[0]["value"].ToString();
            return value;
        }

        /// <summary>
        /// Returns one language's code. The DBNull check turns a NULL column into null, and a C#
        /// null result also passes through the string cast as null.
        /// </summary>
        public static string GetLanguageCode(int language_id)
        {
            string sql = "SELECT code FROM LANGUAGES WHERE id = @id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", language_id);
            // This overload takes no connection string, unlike the settings and saved-signature
            // queries, which name the local database explicitly.
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Same pattern as GetLanguageCode, applied to COUNTRIES.
        /// </summary>
        public static string GetCountryCode(int country_id)
        {
            string sql = "SELECT code FROM COUNTRIES WHERE id = @id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", country_id);
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Only updates an existing setting: with no row for the name the UPDATE changes nothing
        /// and adds no row, so GetLocalSetting still throws for that name afterwards.
        /// </summary>
        public static void SetLocalSetting(string name, string value)
        {
            string local_ce_connection_string = Settings.Default.local_ce_connection_string;
            string sql = "UPDATE DEFAULT_VALUES SET value=@value WHERE name=@name ";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            // A null value or name becomes an empty string before binding, matching the null
            // handling in GetLocalSetting.
            cmd.Parameters.AddWithValue("@value", value ?? "");
            cmd.Parameters.AddWithValue("@name", name ?? "");
            Spectrum.DataCe.DBCe.ExecuteCommand(cmd, local_ce_connection_string);
        }

        /// <summary>
        /// Deletes one saved signature by id in the local database; an unknown id deletes nothing
        /// and raises no error here.
        /// </summary>
        public static void bp_saved_signatures_delete(int saved_signature_id)
        {
            String LocalConnectionString = Settings.Default.local_ce_connection_string;
            String sql = "DELETE FROM SAVED_SIGNATURES WHERE id = @id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@id", saved_signature_id);
            Spectrum.DataCe.DBCe.ExecuteCommand(cmd, LocalConnectionString);
        } 

        /// <summary>
        /// Returns a text item's wording in the current language, falls back to its base
        /// description when no translation exists, and returns null when the id has no TEXT_ITEMS
        /// row.
        /// </summary>
        public static String uf_text_item_decode(int text_item_id)
        {
            int language_id = Settings.Default.language_id;
            String sql = "";
            // The LEFT JOIN keeps the TEXT_ITEMS row when no link exists for language_id, giving a
            // NULL translation column instead of dropping the row.
            sql = "SELECT"
                + "       till.description AS translation,"
                + "        ti.description as description"
                + " FROM TEXT_ITEMS ti"
                + " LEFT JOIN TEXT_ITEM_LANGUAGE_LINKS till ON ti.id = till.text_item_id AND language_id=" + language_id
                + "  WHERE ti.id=" + text_item_id;
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            if (ds.Tables[0].Rows.Count == 0)
            {
                return null;
            }
            // A NULL translation becomes an empty string through ToString, which is what the
            // fallback test checks: for example, no link row gives translation "" and the
            // description is used instead.
            string translation = ds.Tables[0].Rows[0]["translation"].ToString();
            if (translation == "")
            {
                translation = ds.Tables[0].Rows[0]["description"].ToString();
            }
            // Sub- and superscript tags are removed but their inner text is kept, so
            // "m<sup>2</sup>" becomes "m2".
            translation = translation.Replace("<sub>", "");
            translation = translation.Replace("<sup>", "");
            translation = translation.Replace("</sub>", "");
            translation = translation.Replace("</sup>", "");
            return translation;
        }

        /// <summary>
        /// Builds a "type, process, thickness" label for one product thickness inside the SQL,
        /// using base descriptions rather than per-language ones. For example, type A, process B
        /// and 6 give "A, B, 6mm".
        /// </summary>
        public static String uf_product_thickness_translation(int product_thickness_id)
        {
            String sql = "";
            // Inner joins require every related row to exist, and + with any NULL part makes the
            // whole label NULL, which the DBNull check returns as null.
            sql = "SELECT pt.description + ', ' + pr.description + ', '+ CAST(th.mm as nvarchar(10)) + 'mm' as description FROM PRODUCT_THICKNESSES pth" +
                                         " JOIN PRODUCTS p on p.id=pth.product_id" +
                                         " JOIN PRODUCT_TYPES pt on pt.id=p.product_type_id" +
                                         " JOIN PROCESSES pr on pr.id=p.process_id" +
                                         " JOIN THICKNESSES th on th.id=pth.thickness_id" +
                                         " WHERE pth.id = @product_thickness_id";

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@product_thickness_id", product_thickness_id);
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Looks up a product type's description for Settings.Default.language_id; a NULL
        /// description comes back as null.
        /// </summary>
        public static String uf_product_type_translation(int product_type_id)
        {
            int language_id = Settings.Default.language_id;
            String sql = "";
            sql = "SELECT description FROM PRODUCT_TYPE_LANGUAGE_LINKS WHERE product_type_id = @product_type_id AND language_id = @language_id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@product_type_id", product_type_id);
            cmd.Parameters.AddWithValue("@language_id", language_id);
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Same lookup as uf_product_type_translation, applied to process descriptions.
        /// </summary>
        public static String uf_process_translation(int process_id)
        {
            int language_id = Settings.Default.language_id;
            String sql = "";
            sql = "SELECT description FROM PROCESS_LANGUAGE_LINKS WHERE process_id = @process_id AND language_id = @language_id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@process_id", process_id);
            cmd.Parameters.AddWithValue("@language_id", language_id);
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Returns a gas description for the current language; unlike get_gas_description, it
        /// returns null for a NULL value instead of an empty string.
        /// </summary>
        public static String uf_gas_translation(int gas_id)
        {
            int language_id = Settings.Default.language_id;
            String sql = "";
            sql = "SELECT description FROM GAS_LANGUAGE_LINKS WHERE gas_id = @gas_id  AND language_id = @language_id";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@gas_id", gas_id);
            cmd.Parameters.AddWithValue("@language_id", language_id);
            object r = Spectrum.DataCe.DBCe.ExecuteScalar(cmd);
            if (r is DBNull)
            {
                return null;
            }
            return (string)r;
        }

        /// <summary>
        /// Stores a signature in the local SAVED_SIGNATURES table with created_on set to the local
        /// clock time. It reports success as a bool instead of throwing: any exception from the
        /// insert becomes false.
        /// </summary>
        public static Boolean bp_saved_signatures_create(String signature, int signature_id)
        {
            String LocalConnectionString = Settings.Default.local_ce_connection_string;
            Boolean r = true;
            string sql = "";
            sql = "INSERT SAVED_SIGNATURES(signature, signature_id, created_on) VALUES (@signature, @signature_id, @today)";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@signature", signature);
            cmd.Parameters.AddWithValue("@signature_id", signature_id);
            cmd.Parameters.AddWithValue("@today", DateTime.Now);
            try
            {
                Spectrum.DataCe.DBCe.ExecuteScalar(cmd, LocalConnectionString);
            }
            catch (Exception)
            {
                r = false;
            }
            return r;
        }

        /// <summary>
        /// Returns the benefit, family, type, process and thickness rows a signature allows at one
        /// position, for the current country and language.
        /// </summary>
        public static DataSet pr_product_hierarchy(int signature_id, int position, bool just_optifloat)
        {
            string sql;
            // With SELECT DISTINCT, every ORDER BY column must be in the select list, which is why
            // the four sort_order columns and th.mm are selected alongside the display columns.
            // Inner joins to each *_LANGUAGE_LINKS table, filtered to
            // Settings.Default.language_id, drop any benefit, family, type or process that has no
            // description in that language. The country link drops thicknesses not offered for
            // Settings.Default.country_id.
            sql = "SELECT DISTINCT bll.description as benefit," +
                                    "    b.id as benefit_id," +
                                    "    b.image as benefit_image," +
                                    "    pfll.description as product_family," +
                                    "    pf.id as product_family_id," +
                                    "    ptll.description as product_type," +
                                    "    pt.id as product_type_id," +
                                    "    pll.description as process," +
                                    "    prc.id as process_id," +
                                    "    cast(mm as nvarchar(20)) +'mm' as thickness," +
                                    "    product_thickness_id," +
                                    "    b.sort_order, " +
                                    "        bpfl.sort_order, " +
                                    "      pfptl.sort_order, " +
                                    "      prc.sort_order, " +
                                    "      th.mm " +
                                    " FROM PRODUCT_THICKNESS_COUNTRY_LINKS PTCL " +
                                    " JOIN PRODUCT_THICKNESSES PTH on PTCL.product_thickness_id = PTH.id " + 
                                    " AND PTCL.country_id=" + Settings.Default.country_id +
                                    " JOIN PRODUCTS PR ON PR.id = PTH.product_id " +
                                    " JOIN PRODUCT_TYPES PT ON PT.id=PR.product_type_id " +
                                    " JOIN PRODUCT_TYPE_LANGUAGE_LINKS ptll ON PT.id=ptll.product_type_id " +
                                    " AND ptll.language_id=" + Settings.Default.language_id +
                                    " JOIN PRODUCT_FAMILY_PRODUCT_TYPE_LINKS pfptl ON pfptl.product_type_id = PT.id  " +
                                    " JOIN PRODUCT_FAMILIES PF on PF.ID=pfptl.product_family_id " +
                                    " JOIN PRODUCT_FAMILY_LANGUAGE_LINKS pfll on pfll.product_family_id=pf.id " +
                                    " AND pfll.language_id=" + Settings.Default.language_id +
                                    " JOIN THICKNESSES th on th.id=pth.thickness_id " +
                                    " JOIN PROCESSES prc on prc.id=pr.process_id " +
                                    " JOIN PROCESS_LANGUAGE_LINKS pll on pll.process_id=prc.id " +
                                    " AND pll.language_id=" + Settings.Default.language_id +
                                    " JOIN BENEFIT_PRODUCT_FAMILY_LINKS bpfl on bpfl.product_family_id=PF.id " +
                                    " JOIN BENEFITS b on b.id=bpfl.benefit_id " +
                                    " JOIN BENEFIT_LANGUAGE_LINKS bll ON bll.benefit_id=b.id " +
                                    " AND bll.language_id=" + Settings.Default.language_id +
                                    " WHERE ";
            // position picks which allowed_in_position_N column is tested, and SUBSTRING takes the
            // single character at 1-based offset signature_id. For example, position 2,
            // signature_id 3 and allowed_in_position_2 = "0120" give '2', so the row is kept.
            switch (position)
            {
                case 1:
                    sql += "        SUBSTRING(allowed_in_position_1," + signature_id + ",1) ";
                    break;
                case 2:
                    sql += "        SUBSTRING(allowed_in_position_2," + signature_id + ",1) ";
                    break;
                case 3:
                    sql += "        SUBSTRING(allowed_in_position_3," + signature_id + ",1) ";
                    break;
                case 4:
                    sql += "        SUBSTRING(allowed_in_position_4," + signature_id + ",1) ";
                    break;
            }
            // Only rows whose selected character is 1 or 2 pass; any other character excludes that
            // thickness for this signature and position.
            sql += "IN (1,2)";
            // just_optifloat narrows the result to the single product family with this fixed id.
            if (just_optifloat)
            {
                sql += "AND pf.id=69 ";
            }
            // Rows are ordered by each level's sort_order with its description as tie-breaker,
            // from benefit down to product type, then by process order and thickness in mm. This
            // keeps the rows of one benefit, then one family, then one type together.
            sql += "ORDER BY"
                                    + "     b.sort_order," 
                                    + "        bll.description,"
                                    + "       bpfl.sort_order,"
                                    + "       pfll.description," 
                                    + "       pfptl.sort_order,"
                                    + "       ptll.description,"
                                    + "     prc.sort_order,"
                                    + "       th.mm";

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Lists every saved signature in the local database, oldest first by created_on.
        /// </summary>
        public static DataSet bp_saved_signatures_list()
        {
            String LocalConnectionString = Settings.Default.local_ce_connection_string;
            String sql = "";
            sql = "SELECT * FROM SAVED_SIGNATURES ORDER BY created_on";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd, LocalConnectionString);
            return ds;
        }

        /// <summary>
        /// Returns all columns of the one country whose id is placed in the SQL text.
        /// </summary>
        public static DataSet bp_get_country(int country_id)
        {
            String sql = "";
            sql = "SELECT * FROM COUNTRIES WHERE id=" + country_id;
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Returns every row of DEFAULT_SETTINGS, a different table from the DEFAULT_VALUES
        /// name/value pairs that GetLocalSetting reads.
        /// </summary>
        public static DataSet get_default_settings(string local_path)
        {
            string sql = "";
            sql = "SELECT * FROM DEFAULT_SETTINGS";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Returns all of CAVITY_THICKNESSES with no filter and no ORDER BY, so row order is
        /// whatever the engine yields.
        /// </summary>
        public static DataSet bp_cavity_thicknesses_list()
        {
            string sql = "";
            sql = "SELECT * FROM CAVITY_THICKNESSES";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Same as bp_cavity_thicknesses_list, applied to SECONDARY_THICKNESSES.
        /// </summary>
        public static DataSet bp_secondary_thicknesses_list()
        {
            string sql = "";
            sql = "SELECT * FROM SECONDARY_THICKNESSES";
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Lists gases marked in_use = 1 in the current language; gas_id is aliased to id, giving
        /// the same id/description column shape as the other list methods.
        /// </summary>
        public static DataSet bp_gasses_list()
        {
            String sql = "";
            sql = "SELECT gas_id as id,"
                                        + "        GLL.description"
                                        + " FROM GAS_LANGUAGE_LINKS GLL "
                                        + " JOIN GASSES G on G.id=GLL.gas_id"
                                        + " WHERE in_use = 1"
                                        + " AND language_id = " + Settings.Default.language_id;

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Same shape as bp_gasses_list but filtered on can_be_secondary instead of in_use, so a
        /// gas can appear in one list and not the other.
        /// </summary>
        public static DataSet bp_secondary_gasses_list()
        {
            string sql = "";
            sql = "SELECT gas_id as id,"
                                        + "        GLL.description"
                                        + " FROM GAS_LANGUAGE_LINKS GLL "
                                        + " JOIN GASSES G on G.id=GLL.gas_id"
                                        + " WHERE can_be_secondary = 1"
                                        + " AND language_id = " + Settings.Default.language_id;
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        public static DataSet up_languages_list(int country_id)
        {
            string sql = "";
            sql = "SELECT language_id AS id, cll.name as description FROM COUNTRY_LANGUAGE_LINKS cll JOIN LANGUAGES l on l.id=cll.language_id WHERE country_id=" + country_id;
            // Lists a country's languages using the link table's translation column as the
            // description; the inner join to LANGUAGES drops links whose language row is missing.
            sql = "SELECT cll.language_id AS id, cll.translation AS description FROM COUNTRY_LANGUAGE_LINKS AS cll INNER JOIN LANGUAGES AS l ON l.id = cll.language_id WHERE     (cll.country_id = " + country_id + ")";

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Lists all countries as id/description, sorted by name.
        /// </summary>
        public static DataSet up_countries_list()
        {
            String sql = "";
            sql = "SELECT id, name AS description FROM COUNTRIES ORDER BY name";

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Returns one product thickness's physical and placement data, only when it is linked to
        /// Settings.Default.country_id. The allowed_in_position_N columns are the strings that
        /// pr_product_hierarchy indexes by signature_id.
        /// </summary>
        public static DataSet pr_product_type_from_product_thickness(int product_thickness_id)
        {
            string sql = "";
            sql = "  SELECT DISTINCT "
                                 + "        resistivity,"
                                 + "        emissivity1,"
                                 + "        emissivity2,"
                                 + "        mm,"
                                 + "        pth.weight_25,"
                                 + "        pth.weight_10,"
                                 + "        pth.weight_07,"
                                 + "        mm_for_weight_calculation,"
                                 + "        flip_spectral_data,"
                                 + "        side_1_coating_id,"
                                 + "        side_2_coating_id,"
                                 + "        product_code_first_pane,"
                                 + "        product_code_other_panes,"
                                 + "        pty.id as product_type_id,"
                                 + "        process_id,"
                                 + "        allowed_in_position_1,"
                                 + "        allowed_in_position_2,"
                                 + "        allowed_in_position_3,"
                                 + "        allowed_in_position_4,"
                                 + "        flip_coating_in_position_1,"
                                 + "        flip_coating_in_position_2,"
                                 + "        flip_coating_in_position_3,"
                                 + "        flip_coating_in_position_4,"
                                 + " pth.weight_25,"
                                 + " pth.weight_10,"   
                                 + " pth.weight_07"
                                 + " FROM PRODUCT_TYPES pty"
                                 + " JOIN PRODUCTS p ON p.product_type_id=pty.id"
                                 + " JOIN PRODUCT_THICKNESSES pth ON pth.product_id=p.id"
                                 + " JOIN THICKNESSES th ON th.id=pth.thickness_id"
                                 + " JOIN PRODUCT_THICKNESS_COUNTRY_LINKS ptcl ON ptcl.product_thickness_id=pth.id " 
                                 + " AND country_id = " + Settings.Default.country_id 
                                 + "WHERE pth.id = "+ product_thickness_id;

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Finds noise-control lookup rows for the current country, adding an equality test for
        /// each of Rw, RwC and RwCtr that is not zero. A zero argument means no filter on that
        /// column, so all three zero return every row for the country.
        /// </summary>
        public static DataSet pr_lookup_noise_control(int Rw, int RwC, int RwCtr)
        {
            string sql = "";
            sql = "SELECT linc.* FROM LOOKUP_IGU_NOISE_CONTROL linc JOIN LOOKUP_IGU_NOISE_CONTROL_COUNTRY_LINKS linccl ON linc.id=linccl.lookup_igu_noise_control_id AND country_id = " + Settings.Default.country_id;
            String where = "";
            if (Rw != 0)
            {
                where = where + " AND rw = " + Rw.ToString();
            }
            if (RwC != 0)
            {
                where = where + " AND rwc = " + RwC.ToString();
            }
            if (RwCtr != 0)
            {
                where = where + " AND rwctr = " + RwCtr.ToString();
            }
            // Each condition starts with " AND", and Substring(4) strips those four characters
            // from the first one. For example, Rw = 30 and RwC = RwCtr = 0 give " AND rw = 30",
            // cut to " rw = 30".
            if (where != "")
            {
                sql = sql + "WHERE " + where.Substring(4);
            }

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            return ds;
        }

        /// <summary>
        /// Returns the signature text for one DEFAULT_SPECTRUM_SIGNATURES id, which is placed in
        /// the SQL text itself; an id with no row makes the Rows indexer throw.
        /// </summary>
        public static string get_signature(int signature_id)
        {
            string sql = "SELECT signature FROM DEFAULT_SPECTRUM_SIGNATURES WHERE id = " + signature_id.ToString();
            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.AddWithValue("@signature_id", signature_id);
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            string s = ds.Tables[0].Rows[0]["signature"].ToString();
            return s;
        }

        /// <summary>
        /// Builds "product type, process, thickness" from the language-specific descriptions; the
        /// column aliased product holds the process description.
        /// </summary>
        public static string get_product_thickness_description(int product_thickness_id)
        {
            string sql;
            sql = "SELECT ptll.description as product_type,"
                                         + "       prll.description as product,"
                                         + "            cast(th.mm as nvarchar(20))+'mm' as mm"
                                         + " FROM PRODUCT_TYPES pt"
                                         + " JOIN PRODUCT_TYPE_LANGUAGE_LINKS ptll on ptll.product_type_id=pt.id AND ptll.language_id=" + Settings.Default.language_id
                                         + " JOIN PRODUCTS p on pt.id=p.product_type_id join PRODUCT_THICKNESSES pth on pth.product_id=p.id"
                                         + " JOIN PROCESSES pr on pr.id=p.process_id"
                                         + " JOIN PROCESS_LANGUAGE_LINKS prll on pr.id=prll.process_id AND prll.language_id=" + Settings.Default.language_id
                                         + " JOIN THICKNESSES th on th.id=pth.thickness_id"
                                         + " WHERE pth.id={0} ";
            // string.Format puts the id into the {0} placeholder, so the WHERE clause is complete
            // before the command is created.
            sql = string.Format(sql, product_thickness_id);

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            // Reads only the first row and throws when there is none, for example when the type or
            // process has no description in the current language. A found row joins as "A, B,
            // 6mm".
            string desc = ds.Tables[0].Rows[0]["product_type"].ToString() + ", " + ds.Tables[0].Rows[0]["product"].ToString() + ", " + ds.Tables[0].Rows[0]["mm"].ToString();
            return desc;
        }

        /// <summary>
        /// Same lookup as uf_gas_translation, but a missing row throws from the Rows indexer
        /// instead of returning null, and a NULL description becomes an empty string.
        /// </summary>
        public static string get_gas_description(int gas_id)
        {
            string sql;
            sql = "SELECT description FROM GAS_LANGUAGE_LINKS WHERE gas_id=" + gas_id + " AND language_id=" + Settings.Default.language_id;

            SqlCeCommand cmd = new SqlCeCommand(sql);
            cmd.CommandType = CommandType.Text;
            DataSet ds = Spectrum.DataCe.DBCe.ExecuteCommand(cmd);
            string desc = ds.Tables[0].Rows[0]["description"].ToString();
            return desc;
        }
    }
}
