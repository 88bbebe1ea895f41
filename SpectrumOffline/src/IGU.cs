/*
 * Holds an ordered list of Glass, Spacer and Secondary layers parsed from a comma-separated
 * signature string, and derives totals from that list. The constructor calls Load, which reads the
 * signature two tokens at a time into _col, and Signature writes the list back out in the same
 * token-pair form. Thickness, GlassThickness, GlassThicknessForWeightCalculation, GlassCount and
 * Weight each walk _col in order and total fields of the matching layer types, so their results
 * reflect whatever Load put in the list.
 */
using System;
using System.Collections;
using SpectrumOffline;


public class IGU
{
    /// <summary>
    /// Layers in signature order; only Load adds to it, and every other method and the enumerator
    /// read it.
    /// </summary>
    ArrayList _col = new ArrayList();

    public IGU(string signature)
    {
        this.Load(signature);
    }

    public System.Collections.IEnumerator GetEnumerator()
    {
        return _col.GetEnumerator();
    }

    public int NumberOfGlasses()
    {
        // Assumes glasses and gaps alternate, starting and ending with glass: three entries
        // (glass, gap, glass) give (3+1)/2 = 2, and five give 6/2 = 3.
        return (_col.Count + 1) / 2;
    }

    /// <summary>Calculates the thickness of all glass and spacers</summary>
    public float Thickness()
    {
        float total = 0.0f;
        // Objects of any other type add nothing, so only the three layer types count toward the
        // total.
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                total += ((Glass)obj).mm; continue;
            }
            if (obj is Spacer)
            {
                total += ((Spacer)obj).mm; continue;
            }
            if (obj is Secondary)
            {
                total += ((Secondary)obj).mm; continue;
            }
        }
        return total;
    }

    public String Signature()
    {
        Glass g; Spacer s; Secondary sc;
        bool first = true;

        // Each layer appends two tokens and a trailing comma, so a glass adds "pt" + id + ",cs" +
        // side + ","; the last comma is cut on return so the text splits back into pairs the way
        // Load reads it.
        String signature = "";
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                g = (Glass)obj;
                signature += "pt" + g.ProductThicknessID;
                if (first)
                {
                    signature += ",cs";
                }
                else
                {
                    signature += ",cs";
                }
                signature += g.CoatingSide + ",";
            }
            else if (obj is Spacer)
            {
                s = (Spacer)obj;
                signature += "ga" + s.GasID + ",ca" + s.mm + ",";
            }
            else if (obj is Secondary)
            {
                sc = (Secondary)obj;
                signature += "se" + sc.GasID + ",ca" + sc.mm + ",";
            }
            first = false;
        }
        return signature.Substring(0, signature.Length - 1);
    }

    public float GlassThickness()
    {
        float total = 0.0f;
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                total += ((Glass)obj).mm;
                continue;
            }
        }
        return total;
    }

    public float GlassThicknessForWeightCalculation()
    {
        float total = 0.0f;
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                total += ((Glass)obj).mm_for_weight_calculation;
                continue;
            }
        }
        return total;
    }

    public int GlassCount()
    {
        int total = 0;
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                total++;
                continue;
            }
        }
        return total;
    }

    public float Weight()
    {
        float total = 0.0f;
        foreach (Object obj in _col)
        {
            if (obj is Glass)
            {
                total += ((Glass)obj).Weight;
                continue;
            }
        }
        return total;
    }

    public String Description()
    {
        return "wobble";
    }

    // Internal Methods
    void Load(String signature)
    {
        String[] layers = signature.Split(',');

        int IDGlass = 0, IDSpacer = 0, i;
        Glass g;
        Spacer s;
        Secondary sec;

        // Tokens are read in pairs: the first holds the layer type prefix and a number after its
        // first two characters, and the second holds a value after its own two-character prefix. A
        // pair whose first token has none of the three prefixes is passed over without adding
        // anything.
        for (i = 0; i < layers.Length; i += 2)
        {
            if (layers[i].StartsWith("pt"))
            {
                IDGlass++;
                g = new Glass();
                g.ProductThicknessID = Int32.Parse(layers[i].Substring(2));
                // The coating side is kept as text, exactly as it follows the two-character
                // prefix.
                g.CoatingSide = layers[i + 1].Substring(2);
                g.ID = IDGlass;
                _col.Add(g);
                continue;
            }
            if (layers[i].StartsWith("ga"))
            {
                // Spacers and secondaries share one counter, so their IDs run 1, 2, 3 across both
                // kinds, while glasses are numbered on their own.
                IDSpacer++;
                s = new Spacer();
                s.GasID = Int32.Parse(layers[i].Substring(2));
                // The gap width comes from the second token after its prefix, and Int32.Parse
                // throws if that text is not an integer.
                s.mm = Int32.Parse(layers[i + 1].Substring(2));
                s.ID = IDSpacer;
                _col.Add(s);
                continue;
            }
            if (layers[i].StartsWith("se"))
            {
                IDSpacer++;
                sec = new Secondary();
                sec.GasID = Int32.Parse(layers[i].Substring(2));
                sec.mm = Int32.Parse(layers[i + 1].Substring(2));
                sec.ID = IDSpacer;
                _col.Add(sec);
                continue;
            }
        }
    }
}
