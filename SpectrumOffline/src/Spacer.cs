/// <summary>
/// Stores an mm value, a gas id and an id behind plain properties; Description fetches the gas's
/// text from DBProxyCe.get_gas_description using the stored gas id.
/// </summary>
public class Spacer
{
    private int _gas_id;
    private int _mm;
    private int _id;

    public int mm
    {
        get { return _mm; }
        set { _mm = value; }
    }

    public int GasID
    {
        get { return _gas_id; }
        set { _gas_id = value; }
    }

    public int ID
    {
        get { return _id; }
        set { _id = value; }
    }
	
	public string Description()
	{
		string description = SpectrumOffline.DBProxyCe.get_gas_description(_gas_id);
		return description;
	}
}
