/*
 * Drives Main's buttons end to end with the real dialogs and database. ShowDialog blocks inside
 * its own message loop on the test thread. So WhenOpen starts a forms timer before the click, and
 * its Tick runs inside that loop. It finds the visible dialog and fills and clicks it until a
 * button closes it, which lets the click on Main return. Values seen inside the dialog are copied
 * to locals and asserted after it has closed.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using BlackBox.Net;
using SpectrumOffline;
using SpectrumOffline.Properties;
using Xunit;

public class DialogTests
{
    /// <summary>
    /// Runs drive on the dialog of type T once Main has opened it, inside its modal loop.
    /// </summary>
    static void WhenOpen<T>(Action<T> drive) where T : Form
    {
        // Polls every 50 ms, because the dialog does not exist until the button on Main is
        // clicked.
        Timer timer = new Timer { Interval = 50 };
        timer.Tick += (sender, e) =>
        {
            T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
            if (dialog == null) return;
            // Stopping before drive makes it run only once, for the first visible dialog found.
            timer.Stop();
            drive(dialog);
        };
        timer.Start();
    }

    static void Click(Control form, string name)
    {
        ((Button)form.Controls.Find(name, true)[0]).PerformClick();
    }

    static DataGridView Grid(Control form)
    {
        return (DataGridView)form.Controls.Find("grd", true)[0];
    }

    static Main Show(string signature)
    {
        Main main = MainTests.Start(signature);
        // Unlike MainTests.Start alone, the form is made visible, since these tests click its
        // buttons.
        main.Show();
        return main;
    }

    [Fact]
    public void NoiseControlSelectsAUnitForMain()
    {
        Main main = Show("pt1,cs1,ga2,ca16,pt3,cs2");
        string[] found = null;
        WhenOpen<NoiseControl>(dialog =>
        {
            dialog.Controls.Find("Rw", true)[0].Text = "35";
            Click(dialog, "Search");
            // Each row is recorded as column 0, column 4 and the signature, before Select closes
            // the dialog and its grid.
            found = Grid(dialog).Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "|" + r.Cells[4].Value + "|" + r.Cells["signature"].Value).ToArray();
            Click(dialog, "Select");
        });
        // This returns only after the Select click inside the dialog has closed it.
        Click(main, "btn_noise_control");
        Assert.True(main.Enabled);

        Assert.Equal(2, found.Length);
        Assert.Equal("26|Clear float, Annealed, 4mm\r\n16 mm Argon\r\nClear float, Annealed, 6mm|pt1,cs1,ga2,ca16,pt2,cs1", found[0]);
        Assert.EndsWith("|pt2,cs1,ga1,ca12,pt3,cs1", found[1]);
        // The selected unit is the first listed row, and it replaces the starting signature in the
        // settings.
        Assert.Equal("pt1,cs1,ga2,ca16,pt2,cs1", Settings.Default.signature);
        Assert.Equal(1, Settings.Default.signature_id);
        Assert.Equal("4F-16Ar-6F", MainTests.Shown(main, "product_code"));
        main.Close();
    }

    [Fact]
    public void SavedUnitsAreListedDeletedAndLoaded()
    {
        // Emptying the table makes the grid list exactly the two units saved below, in save order.
        DBProxyCe.LocalExecuteSQL("DELETE FROM SAVED_SIGNATURES");
        Main main = Show("pt1,cs1,ga2,ca16,pt1,cs1");
        Click(main, "btn_save");
        Settings.Default.signature = "pt1,cs1,ga2,ca16,pt3,cs2";
        Click(main, "btn_save");
        // The setting is put back to the first unit, so loading the second one later shows a
        // visible change.
        Settings.Default.signature = "pt1,cs1,ga2,ca16,pt1,cs1";

        string[] listed = null;
        int left = 0;
        WhenOpen<SavedSignatures>(dialog =>
        {
            DataGridView grid = Grid(dialog);
            listed = grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["signature"].Value + "|" + r.Cells["u_value"].Value + "|" + r.Cells["lt"].Value + "|" + r.Cells["g"].Value).ToArray();
            grid.Rows[0].Selected = true;
            Click(dialog, "btn_delete");
            // One row is left after deleting the first, and loading it must switch Main to the
            // second unit.
            left = grid.Rows.Count;
            grid.Rows[0].Selected = true;
            Click(dialog, "btn_load");
        });
        Click(main, "btn_saved_signatures");

        // Expected rows are computed independently with the same database and standard. The grid
        // must round the same way: 0.0, 0 and 0.00.
        Assert.Equal(new[] { Listed("pt1,cs1,ga2,ca16,pt1,cs1"), Listed("pt1,cs1,ga2,ca16,pt3,cs2") }, listed);
        Assert.Equal(1, left);
        Assert.Equal(1, DBProxyCe.bp_saved_signatures_list().Tables[0].Rows.Count);
        Assert.Equal("pt1,cs1,ga2,ca16,pt3,cs2", Settings.Default.signature);
        Assert.Equal("4F-16Ar-4LE", MainTests.Shown(main, "product_code"));
        main.Close();
    }

    static string Listed(string signature)
    {
        string error = "", warning = "", standard = "EN410/673";
        string connection = "Data Source = " + Application.StartupPath + "\\spectrum.sdf";
        // The signature is passed by reference, so the row uses whatever signature the call leaves
        // behind.
        CIGU igu = new CCEMarkingImport().CalculateOptical(ref signature, ref error, ref warning, ref connection, ref standard);
        return signature + "|" + igu.u.ToString("0.0") + "|" + igu.LT.ToString("0") + "|" + igu.g.ToString("0.00");
    }

    [Fact]
    public void CommentIsShownOnOKAndKeptOnCancel()
    {
        Main main = Show("pt1,cs1,ga2,ca16,pt3,cs2");
        WhenOpen<InputBox>(dialog =>
        {
            dialog.Controls.Find("txt_comment", true)[0].Text = "Front door";
            Click(dialog, "btn_ok");
        });
        Click(main, "btn_comment");
        Assert.Equal("Front door", MainTests.Shown(main, "comment"));
        Assert.True(main.Enabled);

        WhenOpen<InputBox>(dialog =>
        {
            dialog.Controls.Find("txt_comment", true)[0].Text = "Back door";
            Click(dialog, "btn_cancel");
        });
        Click(main, "btn_comment");
        // Cancel must leave the comment from the first dialog.
        Assert.Equal("Front door", MainTests.Shown(main, "comment"));
        Assert.True(main.Enabled);
        main.Close();
    }
}
