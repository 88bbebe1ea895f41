/*
 * Shows one glazing unit, identified by the signature string in the shared settings, and lets its
 * modal dialogs change that unit. The constructor fills the labels from numbered text items. If no
 * signature is stored, it asks the database for the one behind signature_id, then draws the unit.
 * ShowUnit reads the setting again on every call. It copies the text fields of a computed Values
 * object into same-named labels, takes thickness and weight from an IGU built from the same
 * signature, and lets Program draw the cross-section. The button handlers rely on the dialogs
 * writing a new signature into the settings before ShowUnit runs again.
 */
using System;
using System.Windows.Forms;
using SpectrumOffline.Properties;

namespace SpectrumOffline
{
    /// <summary>
    /// Shows the current unit (the signature setting): its values, its non-optical values, its
    /// thickness and weight, and its cross-section.
    /// </summary>
    public partial class Main : Form
    {
        public Main()
        {
            InitializeComponent();
            // Each label's caption comes from the database by item number, so the text is not
            // fixed in the form.
            lbl_u.Text = DBProxyCe.uf_text_item_decode(9130);
            lbl_lt.Text = DBProxyCe.uf_text_item_decode(9142);
            lbl_g.Text = DBProxyCe.uf_text_item_decode(9148);
            lbl_thickness.Text = DBProxyCe.uf_text_item_decode(9162);
            // With no unit chosen yet, the default unit of the signature_id setting is shown.
            if (Settings.Default.signature == "")
                Settings.Default.signature = DBProxyCe.get_signature(Settings.Default.signature_id);
            // This must come after the fallback above, because ShowUnit reads the signature
            // setting and would otherwise compute from an empty string.
            ShowUnit();
        }

        /// <summary>
        /// Calculates and shows the unit of the signature setting.
        /// </summary>
        public void ShowUnit()
        {
            string signature = Settings.Default.signature;
            Values values = new Values();
            // CalculateValues fills all the string fields copied below. The decimal places and the
            // calculation standard are read from the settings on each call, so changing them takes
            // effect at the next ShowUnit.
            values.CalculateValues(signature, Settings.Default.u_value_decimal_places, Settings.Default.calculation_standard, Application.StartupPath);

            u.Text = values.u;
            uv.Text = values.uv;
            lt.Text = values.lt;
            lr_out.Text = values.lr_out;
            lr_in.Text = values.lr_in;
            et.Text = values.et;
            er.Text = values.er;
            ea.Text = values.ea;
            g.Text = values.g;
            t_sc.Text = values.t_sc;
            s_sc.Text = values.s_sc;
            rs.Text = values.rs;
            product_code.Text = values.product_code;
            performance_code.Text = values.performance_code;

            sound_insulation.Text = values.sound_insulation;
            bullet_resistance.Text = values.bullet_resistance;
            burglar_resistance.Text = values.burglar_resistance;
            explosion_resistance.Text = values.explosion_resistance;
            external_fire_performance.Text = values.external_fire_performance;
            load_resistance.Text = values.load_resistance;
            pendulum_body_impact_resistance.Text = values.pendulum_body_impact_resistance;
            reaction_to_fire.Text = values.reaction_to_fire;
            resistance_to_fire.Text = values.resistance_to_fire;
            temperature_change_differential_resistance.Text = values.temperature_change_differential_resistance;

            // Thickness and weight are computed separately from the signature, not taken from
            // Values. Weight gets one decimal, so 20 is shown as "20.0", while thickness uses the
            // default number format.
            IGU igu = new IGU(signature);
            thickness.Text = igu.Thickness().ToString();
            weight.Text = igu.Weight().ToString("0.0");

            top_left.Text = values.top_left;
            bot_left.Text = values.bot_left;
            top_right.Text = values.top_right;
            bot_right.Text = values.bot_right;
            // DrawLargeImage fills container with the cross-section pieces and returns the warning
            // text, which is empty for an ordinary unit.
            warning.Text = Program.DrawLargeImage(container, outer);
        }

        private void btn_noise_control_Click(object sender, EventArgs e)
        {
            // Select puts the chosen unit into the settings.
            NoiseControl noise_control = new NoiseControl();
            noise_control.ShowDialog(this);
            // The form is set enabled again once the modal dialog returns, whatever state the
            // dialog left it in.
            Enabled = true;
            // The unit is redrawn even if no unit was selected; it then just shows the unchanged
            // setting again.
            ShowUnit();
        }

        private void btn_saved_signatures_Click(object sender, EventArgs e)
        {
            SavedSignatures saved_signatures = new SavedSignatures();
            saved_signatures.ShowDialog(this);
            // The unit is redrawn only when the dialog reports OK; otherwise the form is left as
            // it was.
            if (saved_signatures.OK)
                ShowUnit();
        }

        private void btn_save_Click(object sender, EventArgs e)
        {
            // A false return only shows a message; the displayed unit and the settings stay
            // unchanged.
            if (!DBProxyCe.bp_saved_signatures_create(Settings.Default.signature, Settings.Default.signature_id))
                MessageBox.Show(this, "The unit could not be saved.", "Error");
        }

        private void btn_comment_Click(object sender, EventArgs e)
        {
            InputBox input_box = new InputBox();
            input_box.ShowDialog(this);
            Enabled = true;
            // On cancel the previous comment stays in place.
            if (input_box.OK)
                comment.Text = input_box.Text;
        }
    }
}
