using System;
using System.Globalization;
using System.Reflection;
using Omu.ValueInjecter;

namespace PlusBusiCommon
{
    /// <summary>
    /// The InjectFrom convention: each readable source property goes to the writable target property
    /// of the same name, converted to the target's type where the types differ (int to byte, number to
    /// enum, long to long? ...). A null is not put into a property that cannot hold one, and a value
    /// that does not convert leaves the target property as it was.
    /// </summary>
    public class cObjectInjection : IValueInjection
    {
        public object Map(object source, object target)
        {
            if (source == null || target == null) return target;
            foreach (PropertyInfo oFrom in source.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                PropertyInfo oTo = target.GetType().GetProperty(oFrom.Name, BindingFlags.Public | BindingFlags.Instance);
                if (oTo == null || !oFrom.CanRead || !oTo.CanWrite || oFrom.GetIndexParameters().Length > 0 || oTo.GetIndexParameters().Length > 0)
                    continue;
                object oValue;
                if (TryConvert(oFrom.GetValue(source, null), oTo.PropertyType, out oValue))
                    oTo.SetValue(target, oValue, null);
            }
            return target;
        }

        private static bool TryConvert(object oValue, Type tTo, out object oResult)
        {
            oResult = oValue;
            Type tBase = Nullable.GetUnderlyingType(tTo) ?? tTo;
            if (oValue == null) return !tTo.IsValueType || tBase != tTo;
            if (tTo.IsInstanceOfType(oValue)) return true;
            if (!(oValue is IConvertible)) return false;
            try
            {
                oResult = tBase.IsEnum
                    ? Enum.ToObject(tBase, Convert.ChangeType(oValue, Enum.GetUnderlyingType(tBase), CultureInfo.InvariantCulture))
                    : Convert.ChangeType(oValue, tBase, CultureInfo.InvariantCulture);
                return true;
            }
            catch (Exception ex) when (ex is InvalidCastException || ex is FormatException || ex is OverflowException)
            {
                return false;
            }
        }
    }
}
