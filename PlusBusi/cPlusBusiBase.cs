/*
 * Builds business objects and gives them the jurisdiction's databases, texts and a set of
 * form-field checks. Create<T> resolves the concrete type through GetJurType, then builds it
 * either with the (jurisdiction, config) constructor or with a parameterless one followed by
 * SetJurInfo. RepoJur and RepoBase open their database contexts on first use and keep them for the
 * object's lifetime. The shown and required lists are plain name lists. The Validate helpers read
 * the required list through IsEmptyValue to decide whether an empty value is an error, and
 * ValidateFieldsAs chooses a helper from the property types of a stored type. CopyFields copies
 * same-named plain properties by reflection, as GetOfflineSnapshot does for a client and then its
 * vehicle.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Configuration;
using System.Globalization;
using System.Linq;
using System.Reflection;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;
using PlusResource;

namespace PlusBusi
{
    /// <summary>
    /// Base of the business classes: the factory that picks the jurisdiction's subclass, the
    /// jurisdiction's database, texts, and the shown/required field lists the Validate helpers
    /// check against.
    /// </summary>
    [Serializable]
    public class cPlusBusiBase : cBusiObjBase
    {
        /// <summary>
        /// Only names listed here produce an "is required" error when their value is empty. Any
        /// other empty field makes a Validate helper return false without recording an error.
        /// </summary>
        protected List<string> m_aRequiredFields = new List<string>();
        /// <summary>
        /// Read only through IsShowField. Names are matched exactly and case-sensitively by
        /// List.Contains.
        /// </summary>
        protected List<string> m_aShowFields = new List<string>();
        protected List<string> m_aDisableEditFields = new List<string>();

        /// <summary>
        /// Marked NonSerialized, so a deserialized object starts with no context, and RepoJur then
        /// opens a new one on its next call.
        /// </summary>
        [NonSerialized]
        private IRepositoryJur m_oRepoJur;
        [NonSerialized]
        private IRepositoryBase m_oRepoBase;

        public cPlusBusiBase()
        {
        }

        public cPlusBusiBase(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #region Factory

        /// <summary>An object of T, or of the jurisdiction's own subclass of T where its part has one.</summary>
        public static T Create<T>(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) where T : cPlusBusiBase
        {
            // Both the constructor path and the Activator path cast to T, so the type GetJurType
            // returns must be T or a subclass of T, or the cast throws.
            Type tType = GetJurType(typeof(T), oJurInfo);
            // GetConstructor with exact parameter types finds only a public constructor taking
            // exactly (cJurisdictionInfo, cConfigInfo). A subclass without one falls through to
            // the parameterless path below.
            ConstructorInfo oCtor = tType.GetConstructor(new[] { typeof(cJurisdictionInfo), typeof(cConfigInfo) });
            if (oCtor != null)
                return (T)oCtor.Invoke(new object[] { oJurInfo, oConfigInfo });
            // Needs a public parameterless constructor. The jurisdiction and settings are attached
            // after construction, so that constructor must not use them.
            T oObj = (T)Activator.CreateInstance(tType);
            oObj.SetJurInfo(oJurInfo, oConfigInfo);
            return oObj;
        }

        /// <summary>Create for this object's jurisdiction and settings.</summary>
        public T Create<T>() where T : cPlusBusiBase
        {
            // Passes the same jurisdiction and config references, so the new object works against
            // the same jurisdiction and settings as this one.
            return Create<T>(JurInfo(), ConfigInfo());
        }

        #endregion

        #region Jurisdiction, database, texts

        public JurisdictionID GetJurisdictionID()
        {
            // Objects built with the parameterless constructor and never given a jurisdiction
            // report NONE instead of throwing.
            return JurInfo() == null ? JurisdictionID.NONE : JurInfo().JurisdictionID;
        }

        public int GetLanguage()
        {
            // Falls back to English when no jurisdiction is set.
            return JurInfo() == null ? (int)LanguageID.English : (int)JurInfo().LanguageDefault;
        }

        /// <summary>The jurisdiction's database: connection string PlusJurDb_(jurisdiction), else PlusJurDb.</summary>
        public string GetConnectionStringJur()
        {
            ConnectionStringSettingsCollection oConns = ConfigInfo().Config.ConnectionStrings.ConnectionStrings;
            // The jurisdiction enum's name forms the key, so with no jurisdiction the lookup is
            // "PlusJurDb_NONE". If that key is missing, the shared PlusJurDb entry is used.
            // ConfigInfo() is dereferenced without a null check, so settings must be present.
            ConnectionStringSettings oConn = oConns["PlusJurDb_" + GetJurisdictionID()] ?? oConns["PlusJurDb"];
            return oConn == null ? null : oConn.ConnectionString;
        }

        public IRepositoryJur RepoJur()
        {
            // The connection string is read only on this first call. Later changes to the config
            // do not move an existing context, and every query from this object shares one
            // context.
            if (m_oRepoJur == null)
                m_oRepoJur = new JurContext(GetConnectionStringJur());
            return m_oRepoJur;
        }

        public IRepositoryBase RepoBase()
        {
            // Created lazily and kept, just like RepoJur, but from the base connection string in
            // the settings.
            if (m_oRepoBase == null)
                m_oRepoBase = new BaseContext(ConfigInfo().ConnectionStringBase);
            return m_oRepoBase;
        }

        public cResource LangResource(string sCountryIso3)
        {
            // The language comes from GetLanguage, so an object without a jurisdiction gets
            // English texts for the given country.
            return new cResource((LanguageID)GetLanguage(), sCountryIso3);
        }

        /// <summary>Copies the values of the properties oFrom and oTo share by name (plain values only).</summary>
        protected static void CopyFields(object oFrom, object oTo)
        {
            // A null source copies nothing and leaves the target unchanged. GetOfflineSnapshot
            // relies on this when a vehicle's client is not found.
            if (oFrom == null) return;
            PropertyInfo[] aFrom = oFrom.GetType().GetProperties();
            foreach (PropertyInfo oTo1 in oTo.GetType().GetProperties())
            {
                // Unwraps Nullable so an int? target is handled as int in the type checks below.
                Type tTo = Nullable.GetUnderlyingType(oTo1.PropertyType) ?? oTo1.PropertyType;
                PropertyInfo oFrom1 = aFrom.FirstOrDefault(p => p.Name == oTo1.Name && p.CanRead && p.GetIndexParameters().Length == 0);
                // Skips a target that has no readable, non-indexed source of the same name, that
                // cannot be written, that is indexed, or whose type is not a value type, string or
                // object. Nested objects and collections are therefore never copied.
                if (oFrom1 == null || !oTo1.CanWrite || oTo1.GetIndexParameters().Length > 0 || !(tTo.IsValueType || tTo == typeof(string) || tTo == typeof(object)))
                    continue;
                object oValue = oFrom1.GetValue(oFrom, null);
                // A null source value is not written into a non-nullable value-type target, which
                // keeps its current value. An int? target does receive the null.
                if (oValue == null && tTo.IsValueType && tTo == oTo1.PropertyType)
                    continue;
                // Converts only when the types differ. For example, an int 3 into an enum target
                // goes through Enum.ToObject, and a long 5 into an int target goes through
                // Convert.ChangeType with the invariant culture. A string that cannot convert
                // makes ChangeType throw, and the exception escapes the copy.
                if (oValue != null && tTo != typeof(object) && !tTo.IsInstanceOfType(oValue))
                    oValue = tTo.IsEnum ? Enum.ToObject(tTo, oValue) : Convert.ChangeType(oValue, tTo, CultureInfo.InvariantCulture);
                // Properties are written in target order, so copying client then vehicle into one
                // row lets the vehicle's values win on any shared name.
                oTo1.SetValue(oTo, oValue, null);
            }
        }

        #endregion

        #region Shown and required fields

        public void SetShowField(string sField, bool bShow)
        {
            // SetField removes before adding, so each name appears at most once and a false flag
            // only removes it.
            SetField(m_aShowFields, sField, bShow);
        }

        public void SetShowFieldNot(string sField)
        {
            // Has the same effect as SetShowField(sField, false).
            m_aShowFields.Remove(sField);
        }

        public void ClearShowFields()
        {
            m_aShowFields.Clear();
        }

        public bool IsShowField(string sField)
        {
            return m_aShowFields.Contains(sField);
        }

        public void SetRequiredField(string sField, bool bRequired)
        {
            SetField(m_aRequiredFields, sField, bRequired);
        }

        public void SetRequiredFieldNot(string sField)
        {
            m_aRequiredFields.Remove(sField);
        }

        public void ClearRequiredFields()
        {
            m_aRequiredFields.Clear();
        }

        public bool IsRequiredField(string sField)
        {
            return m_aRequiredFields.Contains(sField);
        }

        private static void SetField(List<string> aFields, string sField, bool bOn)
        {
            aFields.Remove(sField);
            if (bOn) aFields.Add(sField);
        }

        #endregion

        #region Validation

        public void ValidateFail(List<cValidationError> oValErrCol, string sField, string sMessage)
        {
            oValErrCol.Add(new cValidationError(sField, sMessage));
        }

        /// <summary>
        /// False when the value is empty (an error only for a required field) or fails the check
        /// (an error), true when there is a valid value to go on with.
        /// </summary>
        private bool IsEmptyValue(object oValue, string sField, List<cValidationError> oValErrCol, string sDesc)
        {
            // The return value is inverted: false means there is a non-blank value to check.
            // Whitespace-only text counts as empty.
            if (!cNull.IsNullVal(oValue) && oValue.ToString().Trim().Length > 0)
                return false;
            // An empty field that is not required returns true with no error, so callers report
            // false with an unchanged error list.
            if (IsRequiredField(sField))
                ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " is required");
            return true;
        }

        private static string Label(string sField, string sDesc)
        {
            return string.IsNullOrEmpty(sDesc) ? sField : sDesc;
        }

        public bool ValidateString(object oValue, string sField, List<cValidationError> oValErrCol, int iMinLen, int iMaxLen, string sDesc = "")
        {
            if (IsEmptyValue(oValue, sField, oValErrCol, sDesc))
                return false;
            // Length is measured on the untrimmed text, although emptiness was judged on trimmed
            // text. With limits 2 to 4, " ab " passes at length 4 and "abcde" fails.
            int iLen = oValue.ToString().Length;
            if (iLen >= iMinLen && iLen <= iMaxLen)
                return true;
            ValidateFail(oValErrCol, sField, string.Format("{0} must be {1} to {2} characters", Label(sField, sDesc), iMinLen, iMaxLen));
            return false;
        }

        public bool ValidateInteger(object oValue, string sField, List<cValidationError> oValErrCol, long? lMin = null, long? lMax = null, string sDesc = "")
        {
            if (IsEmptyValue(oValue, sField, oValErrCol, sDesc))
                return false;
            long lValue;
            // Enums become their numeric value first, because an enum's ToString gives its name,
            // which would not parse.
            if (oValue is Enum)
                oValue = Convert.ToInt64(oValue);
            // NumberStyles.Integer allows surrounding spaces and a leading sign only. Text such as
            // "1,000" or "2.5" is rejected as not a whole number.
            if (!long.TryParse(oValue.ToString().Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out lValue))
            {
                ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " must be a whole number");
                return false;
            }
            if ((lMin == null || lValue >= lMin) && (lMax == null || lValue <= lMax))
                return true;
            // A null bound prints as empty text. With lMin 0 and no lMax, the message reads "Age
            // must be from 0 to ".
            ValidateFail(oValErrCol, sField, string.Format("{0} must be from {1} to {2}", Label(sField, sDesc), lMin, lMax));
            return false;
        }

        /// <summary>True for a whole number from lMin to lMax (or for no value when not bRequired); sVal gets the text.</summary>
        public bool ValidateInteger(object oValue, string sField, bool bRequired, ref string sVal, long lMin, long lMax)
        {
            // This overload records no errors and ignores sField. sVal receives the trimmed text
            // whatever the result.
            sVal = cNull.ToSysString(oValue).Trim();
            long lValue;
            if (sVal.Length == 0)
                return !bRequired;
            return long.TryParse(sVal, NumberStyles.Integer, CultureInfo.InvariantCulture, out lValue) && lValue >= lMin && lValue <= lMax;
        }

        public bool ValidateDecimal(object oValue, string sField, List<cValidationError> oValErrCol, string sDesc = "")
        {
            if (IsEmptyValue(oValue, sField, oValErrCol, sDesc))
                return false;
            decimal nValue;
            // decimal.TryParse is given no culture, so it parses with the current culture, unlike
            // the invariant parsing used for integers.
            if (oValue is decimal || decimal.TryParse(oValue.ToString().Trim(), out nValue))
                return true;
            ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " must be a number");
            return false;
        }

        /// <summary>dMin/dMax left at their default set no bound.</summary>
        public bool ValidateDate(object oValue, string sField, List<cValidationError> oValErrCol, DateTime dMin = default(DateTime), DateTime dMax = default(DateTime), string sDesc = "")
        {
            if (IsEmptyValue(oValue, sField, oValErrCol, sDesc))
                return false;
            DateTime dValue;
            // A DateTime is used as is. Any other value is parsed with the current culture.
            if (oValue is DateTime)
                dValue = (DateTime)oValue;
            else if (!DateTime.TryParse(oValue.ToString().Trim(), out dValue))
            {
                ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " must be a date");
                return false;
            }
            // default(DateTime) equals DateTime.MinValue, so a bound left unset is open, and
            // passing only dMax checks the upper end alone.
            if ((dMin == DateTime.MinValue || dValue >= dMin) && (dMax == DateTime.MinValue || dValue <= dMax))
                return true;
            ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " is out of range");
            return false;
        }

        public bool ValidateBoolean(object oValue, string sField, List<cValidationError> oValErrCol, string sDesc = "")
        {
            if (IsEmptyValue(oValue, sField, oValErrCol, sDesc))
                return false;
            bool bValue;
            // bool.TryParse accepts "true" or "false" in any letter case, but not "1" or "yes".
            if (oValue is bool || bool.TryParse(oValue.ToString().Trim(), out bValue))
                return true;
            ValidateFail(oValErrCol, sField, Label(sField, sDesc) + " must be true or false");
            return false;
        }

        /// <summary>
        /// Checks the named fields of this object by the kind of the stored column of that name in
        /// tDO: strings for the column's length, dates, numbers and yes/no values for their kind.
        /// </summary>
        protected void ValidateFieldsAs(Type tDO, IEnumerable<string> aFields, List<cValidationError> oValErrCol)
        {
            // Maximum string lengths come from StringLength on the metadata class named by tDO's
            // MetadataType attribute, not from tDO itself.
            MetadataTypeAttribute oMeta = tDO.GetCustomAttribute<MetadataTypeAttribute>();
            foreach (string sField in aFields)
            {
                // Reads the value from this object. First throws when this object has no public
                // property named sField.
                object oValue = GetType().GetProperties().First(p => p.Name == sField).GetValue(this, null);
                PropertyInfo oDO = tDO.GetProperty(sField);
                // A field that tDO lacks is checked as a string, and Nullable column types are
                // unwrapped before the choice.
                Type tValue = oDO == null ? typeof(string) : Nullable.GetUnderlyingType(oDO.PropertyType) ?? oDO.PropertyType;
                // Columns that are not string, DateTime, bool or decimal, such as int, long or
                // enum columns, fall to ValidateInteger with no bounds.
                if (tValue == typeof(string))
                {
                    PropertyInfo oMetaProp = oMeta == null ? null : oMeta.MetadataClassType.GetProperty(sField);
                    StringLengthAttribute oLen = oMetaProp == null ? null : oMetaProp.GetCustomAttribute<StringLengthAttribute>();
                    // The minimum length is 0, and a missing StringLength sets no upper limit, so
                    // such a field fails only when it is required and empty.
                    ValidateString(oValue, sField, oValErrCol, 0, oLen == null ? int.MaxValue : oLen.MaximumLength);
                }
                else if (tValue == typeof(DateTime))
                    ValidateDate(oValue, sField, oValErrCol);
                else if (tValue == typeof(bool))
                    ValidateBoolean(oValue, sField, oValErrCol);
                else if (tValue == typeof(decimal))
                    ValidateDecimal(oValue, sField, oValErrCol);
                else
                    ValidateInteger(oValue, sField, oValErrCol);
            }
        }

        #endregion
    }
}
