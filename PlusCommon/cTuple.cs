using System;
using System.ComponentModel;

namespace PlusCommon
{
    /// <summary>A pair of ids, e.g. a temporary id and the id it was saved under.</summary>
    [Serializable]
    public class cTuple<T1, T2>
    {
        public T1 ID { get; set; }
        public T2 ID2 { get; set; }

        public cTuple()
        {
        }

        public cTuple(T1 oID, T2 oID2)
        {
            ID = oID;
            ID2 = oID2;
        }
    }

    [Serializable]
    public class cTupleID2 : cTuple<int, int>
    {
        public cTupleID2()
        {
        }

        public cTupleID2(int iID, int iID2) : base(iID, iID2)
        {
        }
    }

    /// <summary>An id with its text, as lists and combo boxes show them (DisplayMember "Description", ValueMember "ID").</summary>
    [Serializable]
    public class cTupleID
    {
        /// <summary>Property names for data binding (ValueMember, DisplayMember).</summary>
        public const string NameOfID = nameof(ID);
        public const string NameOfDescription = nameof(Description);

        public int ID { get; set; }
        public string Description { get; set; }

        public cTupleID()
        {
        }

        /// <summary>An enum value: its number, and its Description attribute or else its name.</summary>
        public cTupleID(Enum eValue) : this(eValue, EnumDescription(eValue))
        {
        }

        /// <summary>oID is a number or an enum value.</summary>
        public cTupleID(object oID, string sDescription)
        {
            ID = Convert.ToInt32(oID);
            Description = sDescription;
        }

        public cTupleID(int iID, string sDescription)
        {
            ID = iID;
            Description = sDescription;
        }

        public override string ToString()
        {
            return Description;
        }

        internal static string EnumDescription(Enum eValue)
        {
            string sName = eValue.ToString();
            var oField = eValue.GetType().GetField(sName);
            var oAttr = oField == null ? null : (DescriptionAttribute)Attribute.GetCustomAttribute(oField, typeof(DescriptionAttribute));
            return oAttr?.Description ?? sName;
        }
    }

    [Serializable]
    public class cTupleLong
    {
        public long ID { get; set; }
        public string Description { get; set; }

        public cTupleLong()
        {
        }

        public cTupleLong(long lID, string sDescription)
        {
            ID = lID;
            Description = sDescription;
        }

        public override string ToString()
        {
            return Description;
        }
    }

    [Serializable]
    public class cTupleString
    {
        public string ID { get; set; }
        public string Description { get; set; }

        public cTupleString()
        {
        }

        public cTupleString(string sID, string sDescription)
        {
            ID = sID;
            Description = sDescription;
        }

        public override string ToString()
        {
            return Description;
        }
    }
}
