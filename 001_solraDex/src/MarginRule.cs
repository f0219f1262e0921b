/// <summary>
/// Holds one margin rule as plain data: a criteria string with a dimension, an optional second
/// criteria string with its own dimension, and the margin value. Both strings start empty and the
/// floats start at zero.
/// </summary>
public class MarginRule
{
    private string _Criteria = "";
    private float _Dimension;
    private string _Andcriteria = "";
    private float _Dimension2;
    private float _Margin;
    public string Criteria
    {
        get { return _Criteria; }
        set { _Criteria = value; }
    }
    public float Dimension
    {
        get { return _Dimension; }
        set { _Dimension = value; }
    }
    public string Andcriteria
    {
        get { return _Andcriteria; }
        set { _Andcriteria = value; }
    }
    public float Dimension2
    {
        get { return _Dimension2; }
        set { _Dimension2 = value; }
    }
    public float Margin
    {
        get { return _Margin; }
        set { _Margin = value; }
    }
}
