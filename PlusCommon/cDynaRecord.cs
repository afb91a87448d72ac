using System;
using System.Collections.Generic;

namespace PlusCommon
{
    /// <summary>One named value of a record whose fields are chosen at run time (e.g. a document's merge fields).</summary>
    public class cDynaField
    {
        public string Name { get; set; }
        public object Value { get; set; }
        public Type DataType { get; set; }

        public cDynaField(string sName, object oValue, Type tDataType)
        {
            Name = sName;
            Value = oValue;
            DataType = tDataType;
        }
    }

    /// <summary>A record made of cDynaFields.</summary>
    public class cDynaRecord : List<cDynaField>
    {
    }
}
