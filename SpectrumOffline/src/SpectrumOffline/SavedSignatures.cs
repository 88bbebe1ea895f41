/*
 * Lists saved signatures in a grid where the user can delete one or pick one to load. On Load,
 * each saved row is parsed into an IGU whose glass and cavity items fill the descriptive columns,
 * while CalculateOptical recomputes the u, lt and g values. Hidden columns keep the raw signature
 * and both ids, which the delete and load handlers read back from the selected row. Load copies
 * the signature and its id into the application settings and sets OK, which callers check after
 * the form closes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using BlackBox.Net;

namespace SpectrumOffline
{
	public partial class SavedSignatures : System.Windows.Forms.Form
	{
		/// <summary>
		/// Becomes true only when load is clicked with a row selected; cancel, closing the window,
		/// or load with nothing selected leave it false.
		/// </summary>
		private bool _ok;
		public bool OK
		{
			get
			{
				return _ok;
			}
		}
		public SavedSignatures()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
		}

		/// <summary>
		/// Buttons and visible headers get their text from uf_text_item_decode by numeric id;
		/// columns not listed keep their designer headers.
		/// </summary>
		private void SavedSignatures_Load(object sender, System.EventArgs e)
		{
                    btn_delete.Text = DBProxyCe.uf_text_item_decode(10102);
                    btn_load.Text = DBProxyCe.uf_text_item_decode(10101);
                    btn_cancel.Text = DBProxyCe.uf_text_item_decode(10106);
                    grd.Columns["panes"].HeaderText = DBProxyCe.uf_text_item_decode(10100);
                    grd.Columns["u_value"].HeaderText = DBProxyCe.uf_text_item_decode(9130);
                    grd.Columns["lt"].HeaderText = DBProxyCe.uf_text_item_decode(9142);
                    grd.Columns["g"].HeaderText = DBProxyCe.uf_text_item_decode(9148);
                    grd.Columns["glass_1"].HeaderText = DBProxyCe.uf_text_item_decode(9101);
                    grd.Columns["glass_2"].HeaderText = DBProxyCe.uf_text_item_decode(9102);
                    grd.Columns["glass_3"].HeaderText = DBProxyCe.uf_text_item_decode(9103);
                    grd.Columns["glass_4"].HeaderText = DBProxyCe.uf_text_item_decode(9104);
                    grd.Columns["gas_1"].HeaderText = DBProxyCe.uf_text_item_decode(9111);
                    grd.Columns["gas_2"].HeaderText = DBProxyCe.uf_text_item_decode(9112);
                    grd.Columns["gas_3"].HeaderText = DBProxyCe.uf_text_item_decode(9113);
                    grd.Columns["cavity_1"].HeaderText = DBProxyCe.uf_text_item_decode(9121);
                    grd.Columns["cavity_2"].HeaderText = DBProxyCe.uf_text_item_decode(9122);
                    grd.Columns["cavity_3"].HeaderText = DBProxyCe.uf_text_item_decode(9123);
                    DataSet ds = DBProxyCe.bp_saved_signatures_list();
                    CIGU igu = new CIGU();
                    CCEMarkingImport importer = new CCEMarkingImport();
                    string calculation_standard = Properties.Settings.Default.calculation_standard;
                    string connection_string = "Data Source = " + Application.StartupPath + "\\spectrum.sdf";
                    string error_message = "";
                    string warning_message = "";
                    for (int i = 0; i < ds.Tables[0].Rows.Count; i++)
                    {
                        // k is the next glass slot and m the next cavity slot, which Spacer and
                        // Secondary share: glass, spacer, glass, secondary, glass fills
                        // glasses[0..2] and cavities[0..1], leaving glass 4 empty.
                        int k = 0;
                        int m = 0;
                        string input_signature = ds.Tables[0].Rows[i]["signature"].ToString();
                        string input_signature_id = ds.Tables[0].Rows[i]["signature_id"].ToString();
                        // id is the saved record's own key, used later by delete; an empty or
                        // non-numeric value makes int.Parse throw a FormatException.
                        int saved_signature_id = int.Parse(ds.Tables[0].Rows[i]["id"].ToString());

                        IGU in_check_igu = new IGU(input_signature);
                        // Fixed sizes allow four glasses and three cavities; one more would throw
                        // IndexOutOfRangeException, and unused slots stay null and show as empty
                        // cells.
                        string[] glasses = new string[4];
                        string[] gasses = new string[3];
                        string[] cavities = new string[3];
                        foreach (object item in in_check_igu)
                        {
                            if (item is Glass)
                            {
                                Glass gls = (Glass)item;
                                string ch_thickness = DBProxyCe.uf_product_thickness_translation(gls.ProductThicknessID);
                                // One part per line suits the glass columns, which wrap text while
                                // rows auto-size to all cells.
                                ch_thickness = ch_thickness.Replace(", ", "\r\n");
                                glasses[k] = ch_thickness;
                                k++;
                            }
                            else if (item is Spacer)
                            {
                                Spacer spr = (Spacer)item;
                                string gas_desc = DBProxyCe.uf_gas_translation(spr.GasID);
                                gasses[m] = gas_desc;
                                cavities[m] = spr.mm.ToString();
                                m++;
                            }
                            else if (item is Secondary)
                            {
                                Secondary scndr = (Secondary)item;
                                string gas_desc = DBProxyCe.uf_gas_translation(scndr.GasID);
                                gasses[m] = gas_desc;
                                cavities[m] = scndr.mm.ToString();
                                m++;
                            }
                        }
                        // The calculation gets a copy with every "se" replaced by "ga"; the hidden
                        // signature column keeps the unmodified input_signature that load later
                        // stores.
                        string optical_signature = input_signature.Replace("se", "ga");
                        // Values are recalculated for every row each time the form loads. The error
                        // and warning messages are passed by ref and may carry over from one row to
                        // the next.
                        igu = importer.CalculateOptical(ref optical_signature, ref error_message, ref warning_message, ref connection_string, ref calculation_standard);

                        string s_u_value;
                        // A setting of exactly 1 gives one decimal, any other value two: u = 1.146
                        // shows as 1.1 or 1.15. lt rounds to a whole number (78.6 gives 79).
                        if (Properties.Settings.Default.u_value_decimal_places == 1)
                        {
                            s_u_value = igu.u.ToString("0.0");
                        }
                        else
                        {
                            s_u_value = igu.u.ToString("0.00");
                        }
                        string s_g_value = igu.g.ToString("0.00");
                        string s_lt_value = igu.LT.ToString("0");

                        // User-added rows are disabled, so the grid has no placeholder row and the
                        // last row is the new one. Cell indices follow the designer's column order
                        // (2 panes to 18 saved_signature_id), leaving cells 0 and 1 empty;
                        // reordering the columns would misplace these values.
                        grd.Rows.Add();
                        grd.Rows[grd.Rows.Count - 1].Cells[2].Value = in_check_igu.NumberOfGlasses();
                        grd.Rows[grd.Rows.Count - 1].Cells[3].Value = s_u_value;
                        grd.Rows[grd.Rows.Count - 1].Cells[4].Value = s_lt_value;
                        grd.Rows[grd.Rows.Count - 1].Cells[5].Value = s_g_value;
                        grd.Rows[grd.Rows.Count - 1].Cells[6].Value = glasses[0];
                        grd.Rows[grd.Rows.Count - 1].Cells[7].Value = glasses[1];
                        grd.Rows[grd.Rows.Count - 1].Cells[8].Value = glasses[2];
                        grd.Rows[grd.Rows.Count - 1].Cells[9].Value = glasses[3];
                        grd.Rows[grd.Rows.Count - 1].Cells[10].Value = gasses[0];
                        grd.Rows[grd.Rows.Count - 1].Cells[11].Value = gasses[1];
                        grd.Rows[grd.Rows.Count - 1].Cells[12].Value = gasses[2];
                        grd.Rows[grd.Rows.Count - 1].Cells[13].Value = cavities[0];
                        grd.Rows[grd.Rows.Count - 1].Cells[14].Value = cavities[1];
                        grd.Rows[grd.Rows.Count - 1].Cells[15].Value = cavities[2];                        
                        grd.Rows[grd.Rows.Count - 1].Cells[16].Value = input_signature;
                        grd.Rows[grd.Rows.Count - 1].Cells[17].Value = input_signature_id;
                        grd.Rows[grd.Rows.Count - 1].Cells[18].Value = saved_signature_id;

                    }                    
		}

		private void SavedSignatures_ResizeEnd(object sender, System.EventArgs e)
		{
		    grd.Width = this.Width - 16;
		    grd.Height = this.Height - 32;
		}

		private void button1_Click(object sender, System.EventArgs e)
		{
			string list = "";
			for (int i = 0; i < grd.Columns.Count; i++)
			{
			    list = list + grd.Columns[i].Width + ", ";
			}
			MessageBox.Show(list);
		}

	    private void btn_delete_Click(object sender, EventArgs e)
	    {
	        // MultiSelect is off, so SelectedRows[0] is the only selected row; the record is
	        // deleted before the grid row, so if that call throws the row stays listed.
	        if (grd.SelectedRows.Count > 0)
	        {
	            int saved_signature_id = int.Parse(grd.SelectedRows[0].Cells["saved_signature_id"].Value.ToString());
                DBProxyCe.bp_saved_signatures_delete(saved_signature_id);
                grd.Rows.Remove(grd.SelectedRows[0]);
	        }
	    }

	    private void btn_load_Click(object sender, EventArgs e)
	    {
	        if (grd.SelectedRows.Count > 0)
	        {
	            // Only the hidden signature and signature_id cells are handed on; the displayed
	            // values are not.
	            Properties.Settings.Default.signature = grd.SelectedRows[0].Cells["signature"].Value.ToString();
	            Properties.Settings.Default.signature_id = int.Parse(grd.SelectedRows[0].Cells["signature_id"].Value.ToString());
	            _ok = true;
	        }
	        // Closes whether or not a row was selected; OK tells the caller which case happened.
	        this.Close();
	    }

	    private void btn_cancel_Click(object sender, EventArgs e)
	    {
	        this.Close();
	    }

	    /// <summary>
	    /// Both buttons start disabled and are enabled on any selection change but never disabled
	    /// again, so the SelectedRows.Count checks in their handlers cover the no-selection case.
	    /// </summary>
	    private void grd_SelectionChanged(object sender, EventArgs e)
	    {
	        btn_load.Enabled = true;
	        btn_delete.Enabled = true;
	    }
	}
}
