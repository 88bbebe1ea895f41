/*
 * Starts the Windows Forms application with the Main form and provides static helpers, chiefly
 * DrawLargeImage, which rebuilds a row of PictureBox strips inside a container panel from the
 * items of an IGU built from the saved signature setting. It walks those items left to right with
 * a running pixel offset, so each strip starts where the previous one ended. For each glass it
 * picks edge images from a database row. It then centres the panel in the outer panel and places
 * six labels around it. The SwapCoatingSides overloads exchange a glass's edge image names and
 * widths together, so each image keeps its width.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Drawing;

namespace SpectrumOffline
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Both rendering settings must be applied before the first window is created;
            // SetCompatibleTextRenderingDefault throws if any window already exists.
            Application.EnableVisualStyles( );
            Application.SetCompatibleTextRenderingDefault( false );
            Application.Run( new Main()  );
        }

        /// <summary>
        /// Returns the larger argument; when they are equal, number2 is returned, which is the same
        /// value.
        /// </summary>
        public static int Maximum( int number1, int number2 )
        {
            if ( number1 > number2 ) return number1;
            return number2;
        }


        /// <summary>
        /// The outer panel must contain controls named top_left, bot_left, arrow_light,
        /// arrow_energy, top_right and bot_right, because indexing an empty Find result with [0]
        /// throws.
        /// </summary>
        public static string DrawLargeImage( Panel container, Panel outer )
        {
            IGU igu = new IGU( Properties.Settings.Default.signature );
            Spacer sp;
            Glass gl;
            Secondary sc;
            bool h1, h2;
            Label topLeftLabel = ( Label ) outer.Controls.Find("top_left", true)[0];
            Label botLeftLabel = ( Label ) outer.Controls.Find("bot_left", true)[0];
            Label arrowLightLabel = ( Label ) outer.Controls.Find("arrow_light", true)[0];
            Label arrowEnergyLabel = ( Label ) outer.Controls.Find("arrow_energy", true)[0];
            Label topRightLabel = ( Label ) outer.Controls.Find("top_right", true)[0];
            Label botRightLabel = ( Label ) outer.Controls.Find("bot_right", true)[0];

            // Clears the previous drawing and hides the labels, so a failure partway through the
            // build leaves them hidden rather than next to a half-built panel.
            container.Width = 0;
            container.Controls.Clear();

            topLeftLabel.Visible = false;
            botLeftLabel.Visible = false;
            arrowEnergyLabel.Visible = false;
            arrowLightLabel.Visible = false;
            topRightLabel.Visible = false;
            botRightLabel.Visible = false;

            int offset = 0;
            PictureBox pb = new PictureBox();
            pb.Image = Properties.Resources.left;
            pb.Width = Properties.Resources.left.Width;
            pb.Left = offset;
            pb.Height = 200;
            container.Controls.Add( pb );
            offset += pb.Width;

            bool oneGlassHasHCoating = false;
            bool greaterCoatingIsOnTheLeft = false;

            // Items that are not Glass, Spacer or Secondary are skipped and add no width.
            foreach ( object p in igu )
            {
                if ( p is Glass )
                {
                    gl = ( Glass ) p;
                    DataSet ds = DBProxyCe.pr_product_type_from_product_thickness( gl.ProductThicknessID );
                    h1 = ds.Tables[0].Rows[0][ "side_1_coating_id" ].ToString() != "";
                    h2 = ds.Tables[0].Rows[0][ "side_2_coating_id" ].ToString() != "";
                    bool.Parse( ds.Tables[0].Rows[0][ "flip_spectral_data" ].ToString() );
                    string l, r;
                    int lThick = 0, rThick = 0;

                    // A side-1 coating on this glass sets the flag if the glass just before it
                    // left oneGlassHasHCoating true; once set, the flag is never cleared.
                    if ( h1 )
                    {
                        if ( oneGlassHasHCoating )
                            greaterCoatingIsOnTheLeft = true;
                    }

                    if ( h1 )
                    {
                        l = "l_glass_coating_h";
                        lThick = 2;
                    }
                    else
                    {
                        l = "l_glass_edge";
                        lThick = 1;
                    }

                    // oneGlassHasHCoating records whether this glass ends with a coating, so the
                    // next glass can check it.
                    if ( h2 )
                    {
                        r = "l_glass_coating_h";
                        rThick = 2;
                        oneGlassHasHCoating = true;
                    }
                    else
                    {
                        r = "l_glass_edge";
                        rThick = 1;
                        oneGlassHasHCoating = false;
                    }

                    // For a glass with its coating on side 2, the edge images and widths are
                    // exchanged, and the carried flag becomes h1, which is now the right-hand
                    // side.
                    if ( gl.CoatingSide != "1" ) // glass has the H coating in side 2
                    {
                        SwapCoatingSides( ref l, ref r );
                        SwapCoatingSides( ref lThick, ref rThick );
                        oneGlassHasHCoating = h1;
                    }

                    pb = new PictureBox();
                    pb.Image = ( Bitmap ) Properties.Resources.ResourceManager.GetObject( l );
                    // Edge strips are 2 px per thickness unit, so a coated edge is 4 px and a
                    // plain edge is 2 px.
                    pb.Width = lThick * 2;
                    pb.Height = 200;
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;

                    // Draw glass
                    pb = new PictureBox();
                    pb.Image = Properties.Resources.l_glass;
                    pb.Height = 200;
                    // Glass is drawn at 2 px per millimetre from the "mm" column, e.g. 6 mm gives
                    // 12 px; a value that is not a number makes float.Parse throw.
                    pb.Width = ( int ) ( 2f * float.Parse( ds.Tables[0].Rows[0][ "mm" ].ToString() ) );
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;

                    pb = new PictureBox();
                    pb.Width = rThick * 2;
                    pb.Height = 200;
                    pb.Image = ( Bitmap ) Properties.Resources.ResourceManager.GetObject( r );
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;
                }
                else if ( p is Spacer )
                {
                    sp = ( Spacer ) p;
                    // Spacer start
                    pb = new PictureBox();
                    pb.Image = Properties.Resources.l_spacer;
                    pb.Height = 200;
                    pb.Width = 6;
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;
                    // Spacer
                    pb = new PictureBox();
                    pb.Image = Properties.Resources.spacer;
                    pb.Height = 200;
                    // The two 6 px end caps take 12 px, so the whole spacer spans 2 * mm, e.g. 12
                    // mm gives 6 + 12 + 6 = 24 px.
                    pb.Width = 2 * sp.mm - 12;
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;
                    // Spacer end
                    pb = new PictureBox();
                    pb.Image = Properties.Resources.r_spacer;
                    pb.Height = 200;
                    pb.Width = 6;
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;
                }
                else if ( p is Secondary )
                {
                    sc = ( Secondary ) p;
                    pb = new PictureBox();
                    pb.Height = 200;
                    // Widths are 2 px per mm below 200 mm. From 200 mm on they grow by a quarter
                    // pixel per mm, with integer division, e.g. 600 gives 400 + 100 = 500 and 203
                    // gives 400. Exactly 1000 is fixed at 500 px.
                    if ( sc.mm < 200 )
                        pb.Width = 2 * sc.mm;
                    else if ( sc.mm == 1000 )
                        pb.Width = 500;
                    else
                        pb.Width = 400 + ( sc.mm - 200 ) / 4;

                    pb.Image = Properties.Resources.l_secondary;
                    pb.Left = offset;
                    container.Controls.Add( pb );
                    offset += pb.Width;
                }
            }

            // No width is set for the closing image here, so it adds the PictureBox's existing
            // width to the offset.
            pb = new PictureBox();
            pb.Image = Properties.Resources.right;
            pb.Height = 200;
            pb.Left = offset;
            container.Controls.Add( pb );
            offset += pb.Width;

            container.Width = offset;
            // Centres the drawing horizontally, e.g. an 800 px outer panel and a 500 px drawing
            // give Left = 150; a drawing wider than the panel gets a negative Left.
            container.Left = ( outer.Width - offset ) / 2;

            // The top and bottom left labels sit 20 px left of the drawing. The arrows touch its
            // left edge. The right labels start exactly at its right edge.
            topLeftLabel.Left = container.Left - topLeftLabel.Width - 20;
            botLeftLabel.Left = container.Left - botLeftLabel.Width - 20;
            arrowEnergyLabel.Left = container.Left - arrowEnergyLabel.Width;
            arrowLightLabel.Left = container.Left - arrowLightLabel.Width;
            topRightLabel.Left = container.Left + offset;
            botRightLabel.Left = container.Left + offset;
            topLeftLabel.Visible = true;
            botLeftLabel.Visible = true;
            arrowEnergyLabel.Visible = true;
            arrowLightLabel.Visible = true;
            topRightLabel.Visible = true;
            botRightLabel.Visible = true;

            string to_return = "";
            // Returns an empty string unless a glass with a side-1 coating followed a glass with a
            // coating on its right side.
            if ( greaterCoatingIsOnTheLeft )
            {
                to_return = DBProxyCe.uf_text_item_decode( 9030 );
            }

            return to_return;
        }

        /// <summary>
        /// Used together with the int overload so an edge image name and its width are swapped as a
        /// pair.
        /// </summary>
        public static void SwapCoatingSides( ref string side_1_coating_image, ref string side_2_coating_image )
        {
            string tmp = side_1_coating_image;
            side_1_coating_image = side_2_coating_image;
            side_2_coating_image = tmp;
        }

        public static void SwapCoatingSides( ref int side_1_coating_thickness, ref int side_2_coating_thickness )
        {
            int tmp = side_1_coating_thickness;
            side_1_coating_thickness = side_2_coating_thickness;
            side_2_coating_thickness = tmp;
        }
    }
}
