/// <summary>
/// Plain holder for three integers, mm, GasID and ID, where each property reads and writes its
/// backing field directly with no checks.
/// </summary>
public class Secondary
{
    int _gas_id;
    int _mm;
    int _id;

    public int mm
    {
        get
        {
            return _mm;
        }

        set
        {

            _mm = value;
        }
    }

    public int GasID
    {
        get
        {
            return _gas_id;
        }

        set
        {
            _gas_id = value;
        }
    }

    public int ID
    {
        get
        {
            return _id;
        }

        set
        {

            _id = value;
        }

    }
}
