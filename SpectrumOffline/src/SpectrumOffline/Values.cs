/*
 * Runs the optical and non-optical calculations for a glass build through CCEMarkingImport and
 * keeps the results for display. CalculateValues is the only method that fills anything. It stores
 * the raw optical figures as floats, then formats them into strings, or sets the optical strings
 * to "NPD" when output or warnings came back. Last it copies the non-optical text results. Each
 * property returns what the last CalculateValues call stored, so reading before the first call
 * gives null strings and zero floats.
 */
using System;
using BlackBox.Net;

namespace SpectrumOffline
{
    public class Values
    {
        /// <summary>
        /// Display strings for the optical results. When the calculation reports a problem, all of
        /// them except _product_code become "NPD"; _product_code then keeps its earlier value.
        /// </summary>
        private string _u;
        private string _uv;
        private string _lt;
        private string _lr_out;
        private string _lr_in;
        private string _et;
        private string _er;
        private string _ea;
        private string _g;
        private string _t_sc;
        private string _s_sc;
        private string _performance_code;
        private string _ra;
        private string _product_code;
        private string _top_left;
        private string _top_right;
        private string _bot_left;
        private string _bot_right;

        private string _sound_insulation;
        private string _bullet_resistance;
        private string _burglar_resistance;
        private string _explosion_resistance;
        private string _external_fire_performance;
        private string _load_resistance;
        private string _pendulum_body_impact_resistance;
        private string _reaction_to_fire;
        private string _resistance_to_fire;
        private string _temperature_change_differential_resistance;

        //Properties returned for internal use
        private float _value_lt;
        private float _value_lr1;
        private float _value_lr2;
        private float _value_te;
        private float _value_r1e;
        private float _value_r2e;
        private float _value_g;
        private float _value_u;

        /// <summary>
        /// u_value_decimal_places of 1 gives one decimal in the U string, and any other value gives
        /// two. calculation_standard is passed to the calculation and also switches U to its
        /// reciprocal for "GOST". application_path is the folder that must hold spectrum.sdf.
        /// </summary>
        public void CalculateValues(string sig, int u_value_decimal_places, string calculation_standard, string application_path)
        {
            CIGU cigu = new CIGU();
            CNonOptical nonOptical = new CNonOptical();
            CCEMarkingImport cce = new CCEMarkingImport();

            string output = "";
            string warnings = "";

            // Every "se" in the signature becomes "ga". Only this copy is passed by ref, so the
            // calls can change eu_sig but never sig.
            string eu_sig = sig.Replace("se", "ga");

            string connString = "Data Source = " + application_path + "\\spectrum.sdf";

            // output and warnings start empty and both calculations receive output by ref, so the
            // check below sees text written by either one.
            cigu = cce.CalculateOptical(ref eu_sig, ref output, ref warnings, ref connString, ref calculation_standard);
            nonOptical = cce.CalculateNonOptical(ref eu_sig, ref output, ref connString);

            // The raw floats are stored before the output/warnings check, so they hold the
            // calculation's numbers even when the strings read "NPD".
            _value_lt = cigu.LT;
            _value_lr1 = cigu.LR1;
            _value_lr2 = cigu.LR2;
            _value_te = cigu.TE;
            _value_r1e = cigu.R1E;
            _value_r2e = cigu.R2E;
            _value_g = cigu.g;
            
            // Under GOST the stored U is the reciprocal of the returned u, e.g. 0.5 gives 2.
            if (calculation_standard == "GOST")
            {
                _value_u = 1 / cigu.u;
            }
            else
            {
                _value_u = cigu.u;
            }

            //only return values if no errors were returned from the Dynamic-link library
            if (output == "" && warnings == "")
            {
                _product_code = cigu.ProductCode.ToString();

                // e.g. U 1.234 becomes "1.2" with one decimal place and "1.23" otherwise.
                if (u_value_decimal_places == 1)
                {
                    _u = _value_u.ToString("0.0");
                }
                else
                {
                    _u = _value_u.ToString("0.00");
                }
                
                // UV, TE and R1E are multiplied by 100 before formatting, while LT, LR1, LR2 and
                // CRI are formatted as they are. e.g. TE 0.42 gives "42"; the "0" format rounds to
                // a whole number.
                _uv = (cigu.UV * 100).ToString("0");
                _lt = cigu.LT.ToString("0");
                _lr_out = cigu.LR1.ToString("0");
                _lr_in = cigu.LR2.ToString("0");
                _et = (cigu.TE * 100).ToString("0");
                _er = (cigu.R1E * 100).ToString("0");
                // Absorptance is what remains of 100 after the two rounded strings: et "42" and er
                // "33" give "25".
                _ea = (100 - int.Parse(_et) - int.Parse(_er)).ToString("0");
                _g = cigu.g.ToString("0.00");
                // Both coefficients divide by 0.87, e.g. g 0.60 gives 0.6897, shown as "0.69".
                _t_sc = (cigu.g / 0.87).ToString("0.00");
                _s_sc = (cigu.TE / 0.87).ToString("0.00"); //Value 0.87f = 100%T of IPLUS
                _ra = cigu.CRI.ToString("0");

                // Joins the formatted U and LT strings with g as a whole percentage. For example,
                // "1.1", "71" and g "0.50" give "1.1 / 71 / 50". g is rounded to two decimals
                // before it is scaled.
                _performance_code = _u + " / " + _lt + " / " + (float.Parse(_g) * 100).ToString();
                // The "0%" format multiplies by 100, so LR1 and LT are divided by 100 first, while
                // R1E and g are formatted as they are: LR1 18 gives "18%" and R1E 0.33 gives
                // "33%".
                _top_left = (cigu.LR1 / 100).ToString("0%");
                _bot_left = cigu.R1E.ToString("0%");
                _top_right = (cigu.LT / 100).ToString("0%");
                _bot_right = cigu.g.ToString("0%");
            }
            else
            {
                //the glass is inappropriate, return NPD for all values
                _u = "NPD";
                _uv = "NPD";
                _lt = "NPD";
                _lr_out = "NPD";
                _lr_in = "NPD";
                _et = "NPD";
                _er = "NPD";
                _ea = "NPD";
                _g = "NPD";
                _t_sc = "NPD";
                _s_sc = "NPD";
                _ra = "NPD";
                _performance_code = "NPD";
                _top_left = "NPD";
                _bot_left = "NPD";
                _top_right = "NPD";
                _bot_right = "NPD";
            }

            //Now calculate the other values

            nonOptical = cce.CalculateNonOptical(ref eu_sig, ref output, ref connString);
            // These come from a further CalculateNonOptical call made after the optical check, and
            // are copied whether or not the optical strings became "NPD".
            _sound_insulation = nonOptical.SoundInsulation;
            _bullet_resistance = nonOptical.BulletResistanceValueDecode;
            _burglar_resistance = nonOptical.BurglarResistanceValueDecode;
            _explosion_resistance = nonOptical.ExplosionResistanceValueDecode;
            _external_fire_performance = nonOptical.ExternalFirePerformanceValueDecode;
            _load_resistance = nonOptical.LoadResistance;
            _pendulum_body_impact_resistance = nonOptical.PendulumBodyImpactResistanceValueDecode;
            _reaction_to_fire = nonOptical.ReactionToFireValueDecode;
            _resistance_to_fire = nonOptical.ResistanceToFire;
            _temperature_change_differential_resistance = nonOptical.TemperatureChangeDifferentialResistanceValueDecode;
        }

        public string u
        {
            get { return _u; }
        }
        public string uv
        {
            get { return _uv; }
        }
        public string lt
        {
            get { return _lt; }
        }
        public string lr_out
        {
            get { return _lr_out; }
        }
        public string lr_in
        {
            get { return _lr_in; }
        }
        public string et
        {
            get { return _et; }
        }
        public string er
        {
            get { return _er; }
        }
        public string ea
        {
            get { return _ea; }
        }
        public string g
        {
            get { return _g; }
        }
        public string t_sc
        {
            get { return _t_sc; }
        }
        public string s_sc
        {
            get { return _s_sc; }
        }
        public string performance_code
        {
            get { return _performance_code; }
        }
        /// <summary>
        /// rs returns the colour rendering value stored in _ra.
        /// </summary>
        public string rs
        {
            get { return _ra; }
        }
        public string product_code
        {
            get { return _product_code; }
        }
        public string top_left
        {
            get { return _top_left; }
        }
        public string top_right
        {
            get { return _top_right; }
        }
        public string bot_left
        {
            get { return _bot_left; }
        }
        public string bot_right
        {
            get { return _bot_right; }
        }

        public string sound_insulation
        {
            get { return _sound_insulation; }
        }
        public string bullet_resistance
        {
            get { return _bullet_resistance; }
        }
        public string burglar_resistance
        {
            get { return _burglar_resistance; }
        }
        public string explosion_resistance
        {
            get { return _explosion_resistance; }
        }
        public string external_fire_performance
        {
            get { return _external_fire_performance; }
        }
        public string load_resistance
        {
            get { return _load_resistance; }
        }
        public string pendulum_body_impact_resistance
        {
            get { return _pendulum_body_impact_resistance; }
        }
        public string reaction_to_fire
        {
            get { return _reaction_to_fire; }
        }
        public string resistance_to_fire
        {
            get { return _resistance_to_fire; }
        }
        public string temperature_change_differential_resistance
        {
            get { return _temperature_change_differential_resistance; }
        }

        /// <summary>
        /// Unformatted optical results; value_u already holds the reciprocal when the standard was
        /// GOST.
        /// </summary>
        public float value_lt
        {
            get { return _value_lt; }
        }
        public float value_lr1
        {
            get { return _value_lr1; }
        }
        public float value_lr2
        {
            get { return _value_lr2; }
        }
        public float value_te
        {
            get { return _value_te; }
        }
        public float value_r1e
        {
            get { return _value_r1e; }
        }
        public float value_r2e
        {
            get { return _value_r2e; }
        }
        public float value_g
        {
            get { return _value_g; }
        }
        public float value_u
        {
            get { return _value_u; }
        }
    }
}
