// Stand-in for the ValueInjecter library (namespace Omu.ValueInjecter), which no registry here serves:
// only the members the project calls. The injection (what is copied) is the caller's IValueInjection.
namespace Omu.ValueInjecter
{
    public interface IValueInjection
    {
        object Map(object source, object target);
    }

    public static class StaticValueInjecter
    {
        public static object InjectFrom<T>(this object target, object source) where T : IValueInjection, new()
        {
            return new T().Map(source, target);
        }
    }
}
