using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml.Serialization;

//------------------------------------------------------------------------------
// Class used for Serializing and Deserializing the configuration and Rules
// its type is defined as System.Serializable, meaning that it can be stored into a stream
// Each field of the class is also serilizable.
//------------------------------------------------------------------------------
[Serializable]
public class Configuration
{
    private List<MarginRule> _marginRules = new List<MarginRule>();
    private float _minFragilePadding;
    private float _marginX;
    private float _marginY;
    private float _marginZ;
    private float _minOverLap;
    private float _tapeWidth;
    private int _materialImageIndex;

    //------------------------------------------------------------------------------
    // Float property: MinFragilePadding (Exposes the Private field: _minFragilePadding )
    //
    // used to retrieve and set values for the _minFragilePadding field.
    //
    // public float MinFragilePadding
    //
    // returns
    // ---------
    // out : Return the value set to the _minFragilePadding field
    //
    // parameters
    // ---------
    // in : Sets the value for the _minFragilePadding field
    //------------------------------------------------------------------------------
    public float MinFragilePadding
    {
        get { return _minFragilePadding; }
        set { _minFragilePadding = value; }
    }
    //------------------------------------------------------------------------------
    // Float property: MarginX (Exposes the Private field: _marginX )
    //
    // used to retrieve and set values for the _marginX field.
    //
    // public float MarginX
    //
    // returns
    // ---------
    // out : Return the value set to the _marginX field
    //
    // parameters
    // ---------
    // in : Sets the value for the _marginX field
    //------------------------------------------------------------------------------
    public float MarginX
    {
        get { return _marginX; }
        set { _marginX = value; }
    }
    //------------------------------------------------------------------------------
    // Float property: MarginY (Exposes the Private field: _marginY )
    //
    // used to retrieve and set values for the _marginY field.
    //
    // public float MarginY
    //
    // returns
    // ---------
    // out : Return the value set to the _marginY field
    //
    // parameters
    // ---------
    // in : Sets the value for the _marginY field
    //------------------------------------------------------------------------------
    public float MarginY
    {
        get { return _marginY; }
        set { _marginY = value; }
    }
    //------------------------------------------------------------------------------
    // Float property: MarginZ (Exposes the Private field: _marginZ )
    //
    // used to retrieve and set value the _marginZ field.
    //
    // public float MarginZ
    //
    // returns
    // ---------
    // out : Return the value set to the _marginZ field
    //
    // parameters
    // ---------
    // in : Sets the value for the _marginZ field
    //------------------------------------------------------------------------------
    public float MarginZ
    {
        get { return _marginZ; }
        set { _marginZ = value; }
    }
    //------------------------------------------------------------------------------
    // Float property: MinOverLap (Exposes the Private field: _minOverLap )
    //
    // used to retrieve and set values for the _minOverLap field.
    //
    // public float MinOverLap
    //
    // returns
    // ---------
    // out : Return the value set to the _minOverLap field
    //
    // parameters
    // ---------
    // in : Sets the value for the _minOverLap field
    //------------------------------------------------------------------------------
    public float MinOverLap
    {
        get { return _minOverLap; }
        set { _minOverLap = value; }
    }
    //------------------------------------------------------------------------------
    // List<MarginRule> property: MarginRules (Exposes the Private field: _marginRules)
    //
    // used to retrieve and set values for the _marginRules field
    //
    // public List<MarginRule> MarginRules
    //
    // returns
    // ---------
    // out : Return the value set to the _marginRules field
    //
    // parameters
    // ---------
    // in : Sets the value for the _marginRules field
    //------------------------------------------------------------------------------
    public List<MarginRule> MarginRules
    {
        get { return _marginRules; }
        set { _marginRules = value; }
    }
    //------------------------------------------------------------------------------
    // float property: TapeWidth (Exposes the Private field: _tapeWidth)
    //
    // used to retrieve and set value the _tapeWidth field
    //
    // public float TapeWidth
    //
    // returns
    // ---------
    // out : Return the value set to the _tapeWidth field
    //
    // parameters
    // ---------
    // in : Sets the value for the _tapeWidth field
    //------------------------------------------------------------------------------
    public float TapeWidth
    {
        get { return _tapeWidth; }
        set { _tapeWidth = value; }
    }
    //------------------------------------------------------------------------------
    // int property: MaterialImageIndex (Exposes the Private field: _materialImageIndex )
    //
    // used to retrieve and set values for the _materialImageIndex field
    //
    // public int MaterialImageIndex
    //
    // returns
    // ---------
    // out : Return the value of set in the _materialImageIndex field
    //
    // parameters
    // ---------
    // in : Sets the value for the _materialImageIndex field
    //------------------------------------------------------------------------------
    public int MaterialImageIndex
    {
        get { return _materialImageIndex; }
        set { _materialImageIndex = value; }
    }

    //------------------------------------------------------------------------------
    // Object Compare (to compare the second argument with the understand value the first argument)
    //
    // used to compare the 2 arguments.
    //
    // public static bool Compare(string op, T x, T y)
    //
    // returns
    // ---------
    // out : Return the respective value (True/False) to reveal weather the understand value(first argument) holds the condition good for second argument.
    //
    // parameters
    // ---------
    // in : Understand the value based on the condition of operand for the second argument.
    //------------------------------------------------------------------------------
    public static bool Compare<T>(string op, T x, T y) where T: IComparable
    {

        // Returns true for an unknown or null operator, so a blank criterion on a rule never
        // filters anything out.
        switch (op)
        {
            case "=":
                return x.CompareTo(y)==0;
            case "<>":
                return x.CompareTo(y)!=0;
            case ">":
                return x.CompareTo(y)>0;
            case ">=":
                return x.CompareTo(y)>=0;
            case "<":
                return x.CompareTo(y)<0;
            case "<=":
                return x.CompareTo(y)<=0;
        }

        // Unknown operators pass, so a rule with only Criteria set acts as a single-sided test.
        return true;
    }
    //------------------------------------------------------------------------------
    // Method CalculateMargins
    //
    // used to assign _marginX ,_marginY and _marginZ field values with the respective margin values based on the Maximum dimension among l,w,h.
    //
    // public void CalculateMargins(float fLength, float fWidth, float fHeight)
    //
    // parameters
    // ---------
    // in : Dimension value for the fLength,fWidth and fHeight
    //------------------------------------------------------------------------------
    public void CalculateMargins(float fLength, float fWidth, float fHeight)
    {
        // Only the largest side is tested against the rules. The other two sides have no effect on
        // the margin.
        string Largestside = getLargestSide(fLength, fWidth, fHeight);

        // Every rule is checked and each match overwrites the last one, so the last matching rule
        // in the list wins. If no rule matches, the margins keep their earlier values and are not
        // reset.
        foreach (MarginRule m in _marginRules) {
            if (Largestside == "Length") {
                // The float side is compared with m.Dimension through CompareTo. This assumes
                // Dimension is a float, because Single.CompareTo throws for an object of another
                // type.
                if (Compare(m.Criteria, fLength, m.Dimension) && Compare(m.Andcriteria, fLength, m.Dimension2)) {
                    // All three margins are always set equal, whichever side is largest.
                    _marginX = m.Margin;
                    _marginZ = _marginX;
                    _marginY = _marginX;
                }
            }

            if (Largestside == "Width") {
                if (Compare(m.Criteria, fWidth, m.Dimension) && Compare(m.Andcriteria, fWidth, m.Dimension2)) {
                    _marginZ = m.Margin;
                    _marginX = _marginZ;
                    _marginY = _marginX;
                }
            }

            if (Largestside == "Height") {
                if (Compare(m.Criteria, fHeight, m.Dimension) && Compare(m.Andcriteria, fHeight, m.Dimension2)) {
                    _marginY = m.Margin;
                    _marginZ = _marginY;
                    _marginX = _marginY;
                }
            }
        }
    }

    //------------------------------------------------------------------------------
    // Method getLargestSide
    //
    // used to calculate the largest side among the dimension of l,w,h.
    //
    // public string getLargestSide(float fLength, float fWidth, float fHeight)
    //------------------------------------------------------------------------------
    public string getLargestSide(float fLength, float fWidth, float fHeight)
    {
        // A side wins only when it is strictly larger than the other two. Ties, such as 10 x 10 x
        // 5 or a cube, fall back to "Length".
        if (fLength > fWidth && fLength > fHeight) {
            return "Length";
        } else if (fWidth > fLength && fWidth > fHeight) {
            return "Width";
        } else if (fHeight > fLength && fHeight > fWidth) {
            return "Height";
        } else {
            return "Length";
        }
    }
    //------------------------------------------------------------------------------
    // method Serialize (saves the value of class type Config to .Config file)
    //
    // used to store the class object (configuration value for Boxflow) in the .Config for future use 
    //
    // parameters
    // ---------
    // in : File path along with file name , configuration value for Boxflow (stored in class type Config)
    //------------------------------------------------------------------------------
    public static void Serialize(string file, Configuration c)
    {
        // XmlSerializer writes only public read/write properties, so the private fields are saved
        // through their properties.
        XmlSerializer ser = new XmlSerializer(c.GetType());
        // CreateText overwrites any file that already exists. The writer is closed even if
        // Serialize throws.
        using (StreamWriter writer = File.CreateText(file))
        {
            ser.Serialize(writer, c);
            writer.Flush();
            writer.Close();
        }
    }

    //------------------------------------------------------------------------------
    // method Deserialize (Retrieves the values from .Config , loaded to the class of type Config)
    //
    // used to retrieve the values in type class Config from the .Config file.
    //  (if file not found , load the new object of type Config)
    //
    // public static Configuration Deserialize(string file)
    //
    // returns
    // ---------
    // out : object of tyoe class Config
    //
    // parameters
    // ---------
    // in : File path along with file name
    //------------------------------------------------------------------------------
    public static Configuration Deserialize(string file)
    {
        XmlSerializer ser = new XmlSerializer(typeof(Configuration));
        // A missing file gives default settings: zero margins and an empty rule list. A file that
        // exists but is malformed throws instead.
        if (File.Exists(file))
        {
            // The reader is closed even if Deserialize throws.
            using (StreamReader reader = File.OpenText(file))
            {
                Configuration c = (Configuration)ser.Deserialize(reader);
                reader.Close();
                return c;
            }
        }
        else
        {
            return new Configuration();
        }
    }
}
