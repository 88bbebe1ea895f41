/*
 * Holds one glass sheet's product data, loaded from the database when ProductThicknessID is set.
 * The setter runs one lookup by the thickness id and copies the first returned row into private
 * fields. After that, the read-only properties, Weight, AllowedInPosition and FlipCoating only
 * read those fields. ID and CoatingSide are set on their own and the lookup never touches them.
 * Until ProductThicknessID is set, the numeric properties read 0 and the rule strings are null.
 */
using System;
using System.Data;

namespace SpectrumOffline
{
    public class Glass
    { 
        //Properties for internal use
        int _product_thickness_id;

        /// <summary>
        /// Setting this property is what loads the sheet: every assignment, even of the same value,
        /// runs a new query and overwrites the derived fields. If the query returns no row, Rows[0]
        /// throws after the new id is already stored, so the id changes while the other fields keep
        /// the previous sheet's values.
        /// </summary>
        public int ProductThicknessID
        {
            get { return _product_thickness_id; }
            set 
            {
                _product_thickness_id = value;
                DataSet ds = DBProxyCe.pr_product_type_from_product_thickness(_product_thickness_id);
                // These four columns have no fallback: an empty or non-numeric cell makes Parse
                // throw, and the setter stops with every later field unchanged.
                _mm = float.Parse(ds.Tables[0].Rows[0]["mm"].ToString());
                _product_type_id = int.Parse(ds.Tables[0].Rows[0]["product_type_id"].ToString());
                _process_id = int.Parse(ds.Tables[0].Rows[0]["process_id"].ToString());
                _mm_for_weight_calculation = float.Parse(ds.Tables[0].Rows[0]["mm_for_weight_calculation"].ToString());

                // A weight cell may be empty; it then becomes 0, which Weight reads as no weight
                // at that factor.
                if (ds.Tables[0].Rows[0]["weight_25"].ToString() != "")
                {
                    _weight_25 = float.Parse(ds.Tables[0].Rows[0]["weight_25"].ToString());
                }
                else
                {
                    _weight_25 = 0;
                }

                if (ds.Tables[0].Rows[0]["weight_10"].ToString() != "")
                {
                    _weight_10 = float.Parse(ds.Tables[0].Rows[0]["weight_10"].ToString());
                }
                else
                {
                    _weight_10 = 0;
                }

                if (ds.Tables[0].Rows[0]["weight_07"].ToString() != "")
                {
                    _weight_07 = float.Parse(ds.Tables[0].Rows[0]["weight_07"].ToString());
                }
                else
                {
                    _weight_07 = 0;
                }

                // Coating ids use try/catch rather than an empty-string test, so any cell that
                // int.Parse rejects, empty or not, becomes 0.
                try
                {
                    _side_1_coating_id = int.Parse(ds.Tables[0].Rows[0]["side_1_coating_id"].ToString());
                }
                catch
                {
                    _side_1_coating_id = 0;
                }

                try
                {
                    _side_2_coating_id = int.Parse(ds.Tables[0].Rows[0]["side_2_coating_id"].ToString());
                }
                catch
                {
                    _side_2_coating_id = 0;
                }

                //Rules that determine which glass sheet is eligible for which position.
                _allowed_in_position_1 = ds.Tables[0].Rows[0]["allowed_in_position_1"].ToString();
                _allowed_in_position_2 = ds.Tables[0].Rows[0]["allowed_in_position_2"].ToString();
                _allowed_in_position_3 = ds.Tables[0].Rows[0]["allowed_in_position_3"].ToString();
                _allowed_in_position_4 = ds.Tables[0].Rows[0]["allowed_in_position_4"].ToString();

                //Rules that determine which glass sheet is flipped in each position
                _flip_coating_in_position_1 = ds.Tables[0].Rows[0]["flip_coating_in_position_1"].ToString();
                _flip_coating_in_position_2 = ds.Tables[0].Rows[0]["flip_coating_in_position_2"].ToString();
                _flip_coating_in_position_3 = ds.Tables[0].Rows[0]["flip_coating_in_position_3"].ToString();
                _flip_coating_in_position_4 = ds.Tables[0].Rows[0]["flip_coating_in_position_4"].ToString();
            }
        }

        private float _mm;

        public float mm
        {
            get { return _mm; }
        }

        private float _mm_for_weight_calculation;

        private float _weight_25;

        public float Weight25
        {
            get { return _weight_25; }
        }

        private float _weight_10;

        public float Weight10
        {
            get { return _weight_10; }
        }

        private float _weight_07;

        public float Weight07
        {
            get { return _weight_07; }
        }

        /// <summary>
        /// Scales each weight column by its factor and adds them, e.g. Weight25 6 with the others 0
        /// gives 6 × 2.5 = 15. Only when the whole sum is 0 does it fall back to the thickness: mm
        /// 4 gives 4 × 2.5 = 10.
        /// </summary>
        public float Weight
        {
            get
            {
                //Returns the weight of the current glass according
                //to the thickness and density chosen
                float result = 0;
                result = (_weight_25 * 2.5F) + (_weight_10 * 1.0F) + (_weight_07 * 0.7F);

                if (result == 0)
                {
                    //no density specified so default to 2.5kg
                    result = _mm * 2.5F;
                }
                return result;
            }
        }

        public float mm_for_weight_calculation
        {
            get { return _mm_for_weight_calculation; }
        }

        private int _process_id;

        public int ProcessID
        {
            get { return _process_id; }
        }

        private int _side_1_coating_id;

        public int Side1CoatingID
        {
            get { return _side_1_coating_id; }
        }

        private int _side_2_coating_id;

        public int Side2CoatingID
        {
            get { return _side_2_coating_id; }
        }

        //IG sequence
        private int _id;

        public int ID
        {
            get { return _id; }
            set { _id = value; }
        }

        private int _product_type_id;

        public int ProductTypeID
        {
            get { return _product_type_id; }
        }

        private string _coating_side;

        public string CoatingSide
        {
            get { return _coating_side; }
            set { _coating_side = value; }
        }

        //Rules that determine which glass sheet is eligible for which position.

        private string _allowed_in_position_1;
        private string _allowed_in_position_2;
        private string _allowed_in_position_3;
        private string _allowed_in_position_4;

        /// <summary>
        /// Returns the single character at zero-based index signature_id of the chosen position's
        /// rule string, so signature_id 0 reads the first character. A position outside 1 to 4
        /// leaves the empty string, and Substring then throws ArgumentOutOfRangeException, as it
        /// does for an index past the end. Before ProductThicknessID is set, the rule field is
        /// null.
        /// </summary>
        public string AllowedInPosition(int signature_id, int position)
        {
            string result = "";

            switch (position)
            {
                case 1:
                    result = _allowed_in_position_1; break;
                case 2:
                    result = _allowed_in_position_2; break;
                case 3:
                    result = _allowed_in_position_3; break;
                case 4:
                    result = _allowed_in_position_4; break;
            }
            return result.Substring(signature_id, 1);
        }

        //Rules that determine which glass sheet is flipped in each position

        private string _flip_coating_in_position_1;
        private string _flip_coating_in_position_2;
        private string _flip_coating_in_position_3;
        private string _flip_coating_in_position_4;

        /// <summary>
        /// Reads the rule string like AllowedInPosition but at index signature_id - 1, so
        /// signature_id 1 reads the first character. Returns true only for the character "1";
        /// out-of-range positions or indexes throw as there.
        /// </summary>
        public bool FlipCoating(int signature_id, int position)
        {

            string result = "";

            switch (position)
            {
                case 1:
                    result = _flip_coating_in_position_1; break;
                case 2:
                    result = _flip_coating_in_position_2; break;
                case 3:
                    result = _flip_coating_in_position_3; break;
                case 4:
                    result = _flip_coating_in_position_4; break;
            }

            return (result.Substring(signature_id - 1, 1) == "1");
        }

        /// <summary>
        /// Queries the description again on each call for the stored thickness id, then removes
        /// every occurrence of the two fixed prefixes. Replace is case-sensitive, so other
        /// spellings remain.
        /// </summary>
        public string Description()
        {
            string result = DBProxyCe.get_product_thickness_description(_product_thickness_id);

            result = result.Replace("Fire resistant glass 1, ", "");
            result = result.Replace("Fire resistant glass 2, ", "");

            return result;
        }
    }
}
