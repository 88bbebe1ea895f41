/*
 * Takes up to three integer targets (Rw, Rw + C, Rw + Ctr) and passes them to
 * DBProxyCe.pr_lookup_noise_control. Each returned record becomes one grid row, with its
 * configuration text built by walking the layers of an IGU made from the record's signature.
 * Select_Click copies the hidden signature_id and signature cells of the chosen row into
 * Properties.Settings.Default and hides the form. Select stays disabled until a search returns at
 * least one row, so a search must run first.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace SpectrumOffline
{
    public partial class NoiseControl : Form
    {
        public NoiseControl()
        {
            InitializeComponent();
            // Overwrites the designer-set texts with values returned by
            // DBProxyCe.uf_text_item_decode.
            NoiseControlInstructions.Text = DBProxyCe.uf_text_item_decode(9701);
            norows.Text = DBProxyCe.uf_text_item_decode(9702);
            norows.Visible = false;
            Search.Text = DBProxyCe.uf_text_item_decode(9822);
            grd.Columns[0].HeaderText = DBProxyCe.uf_text_item_decode(9162);
            grd.Columns[4].HeaderText = DBProxyCe.uf_text_item_decode(9820);
            grd.Columns[5].HeaderText = DBProxyCe.uf_text_item_decode(9821);
            Search.Text = DBProxyCe.uf_text_item_decode(9704);
            Select.Text = DBProxyCe.uf_text_item_decode(9705);
        }

        private void Search_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            // Off while rows are added, so a click during DoEvents cannot start a second search.
            Search.Enabled = false;
            Counter.Text = "";
            norows.Visible = false;
            // Text that int.Parse rejects leaves its value at 0, so a blank or non-numeric field
            // counts as unset.
            int input_rw = 0, input_rwc = 0, input_rwctr = 0;
            try { input_rw = int.Parse(Rw.Text); }
            catch { }
            try { input_rwc = int.Parse(RwC.Text); }
            catch { }
            try { input_rwctr = int.Parse(RwCtr.Text); }
            catch { }
            // Searches only if at least one target is nonzero. Typing "0" acts the same as leaving
            // the field empty.
            if (input_rw == 0 && input_rwc == 0 && input_rwctr == 0)
            {
                MessageBox.Show(this, DBProxyCe.uf_text_item_decode(9700), "Error");
                Rw.Focus();
            }
            else
            {
                DataTable tbl = DBProxyCe.pr_lookup_noise_control(input_rw, input_rwc, input_rwctr).Tables[0];
                grd.Rows.Clear();
                // Repaints the cleared grid before the possibly slow row loop starts.
                Application.DoEvents();
                for (int i = 0; i < tbl.Rows.Count; i++)
                {
                    float total_thickness = 0;
                    string description = "";
                    int nopanes = 0;
                    IGU oIGU = new IGU(tbl.Rows[i]["signature"].ToString());
                    // Glass layers add their description and each counts as one pane. Spacer
                    // layers add their width in mm before their description. Other layer types are
                    // skipped.
                    foreach (object oLayer in oIGU)
                    {
                        if (oLayer is Glass)
                        {
                            Glass g = (Glass)oLayer;
                            total_thickness += g.mm;
                            description += g.Description() + "\r\n";
                            nopanes++;
                        }
                        else if (oLayer is Spacer)
                        {
                            Spacer s = (Spacer)oLayer;
                            total_thickness += s.mm;
                            description += s.mm + " mm ";
                            description += s.Description() + "\r\n";
                        }
                    }
                    // The values are in the designer's column order: thickness, rw, rwc, rwctr,
                    // configuration, panes, then the hidden signature_id and signature. Substring
                    // drops the final "\r\n".
                    grd.Rows.Add(
                        oIGU.Thickness(),
                        tbl.Rows[i]["rw"].ToString(),
                        tbl.Rows[i]["rwc"].ToString(),
                        tbl.Rows[i]["rwctr"].ToString(),
                        description.Substring(0, description.Length - 2),
                        nopanes,
                        tbl.Rows[i]["signature_id"].ToString(),
                        tbl.Rows[i]["signature"].ToString()
                    );
                    Counter.Text = (i + 1).ToString() + " " + DBProxyCe.uf_text_item_decode(9705);
                    Application.DoEvents();
                }
                if (grd.Rows.Count > 0)
                {
                    // Preselects the first row so that Select_Click finds a selected row even if
                    // the user clicks nothing.
                    grd.Rows[0].Selected = true;
                    Select.Enabled = true;
                }
                else
                {
                    Select.Enabled = false;
                    norows.Visible = true;
                }
            }
            Search.Enabled = true;
            this.Cursor = Cursors.Default;
        }

        private void Select_Click(object sender, EventArgs e)
        {
            if (grd.SelectedRows.Count > 0)
            {
                // Looks up the cells by column Name. The hidden columns still hold their values.
                Properties.Settings.Default.signature_id = int.Parse(grd.SelectedRows[0].Cells["signature_id"].Value.ToString());
                Properties.Settings.Default.signature = grd.SelectedRows[0].Cells["signature"].Value.ToString();
                this.Hide();
            }
        }

        private void NoiseControl_DoubleClick(object sender, EventArgs e)
        {
            string widths = "";
            for (int i = 0; i < grd.Columns.Count; i++)
            {
                // Builds a list such as "82, 52, 63". The Substring below trims the trailing ", ".
                widths += grd.Columns[i].Width + ", ";
            }
            widths = widths.Substring(0, widths.Length - 2);
        }
    }
}
