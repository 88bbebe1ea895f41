/*
 * Checks what Main shows for a given signature. Start stores the signature and builds the form
 * without showing it. The labels are compared against a Values computed directly and against fixed
 * expected text, and the number of cross-section controls is counted.
 */
using System.Windows.Forms;
using SpectrumOffline;
using SpectrumOffline.Properties;
using Xunit;

// The forms share the settings, so the tests run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class MainTests
{
    internal static string Shown(Control form, string name)
    {
        return form.Controls.Find(name, true)[0].Text;
    }

    internal static Main Start(string signature)
    {
        // The constructor reads the setting, so it has to be set before the form is built.
        Settings.Default.signature = signature;
        return new Main();
    }

    [Fact]
    public void ShowsTheValuesAndCrossSectionOfTheUnit()
    {
        Main main = Start("pt1,cs1,ga2,ca16,pt3,cs2");

        Values values = new Values();
        // These assertions hold only while the settings give 1 decimal place and EN410/673.
        values.CalculateValues("pt1,cs1,ga2,ca16,pt3,cs2", 1, "EN410/673", Application.StartupPath);
        Assert.Equal(values.u, Shown(main, "u"));
        Assert.Equal(values.lt, Shown(main, "lt"));
        Assert.Equal(values.g, Shown(main, "g"));
        Assert.Equal("4F-16Ar-4LE", Shown(main, "product_code"));
        Assert.Equal(values.performance_code, Shown(main, "performance_code"));
        Assert.Equal("31 (-1;-4)", Shown(main, "sound_insulation"));
        Assert.Equal("4+4", Shown(main, "load_resistance"));
        Assert.Equal(values.top_left, Shown(main, "top_left"));
        Assert.Equal(values.bot_right, Shown(main, "bot_right"));
        Assert.Equal("24", Shown(main, "thickness"));
        Assert.Equal("20.0", Shown(main, "weight"));

        // Both ends, three pieces for each pane and three for the cavity.
        Assert.Equal(2 + 3 + 3 + 3, main.Controls.Find("container", true)[0].Controls.Count);
        Assert.Equal("", Shown(main, "warning"));
    }

    [Fact]
    public void WarnsOfACoatedFaceOnTheUnusualSide()
    {
        Main main = Start("pt3,cs1,ga2,ca16,pt4,cs1");
        // The expected warning is read from the same text item rather than fixed, and the next
        // check ensures that item is not empty.
        Assert.Equal(DBProxyCe.uf_text_item_decode(9030), Shown(main, "warning"));
        Assert.NotEqual("", Shown(main, "warning"));
    }

    [Fact]
    public void EmptySignatureFallsBackToTheDefaultUnit()
    {
        // Setting back to 1 afterwards matters because DialogTests expects signature_id 1, but the
        // reset is skipped if an assertion fails first.
        Settings.Default.signature_id = 2;
        Main main = Start("");
        Assert.Equal("pt1,cs1,ga2,ca12,pt1,cs1,ga2,ca12,pt3,cs2", Settings.Default.signature);
        Assert.Equal("4F-12Ar-4F-12Ar-4LE", Shown(main, "product_code"));
        Settings.Default.signature_id = 1;
    }
}
