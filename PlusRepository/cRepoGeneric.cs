using System;
using System.Linq;
using System.Linq.Expressions;

namespace PlusRepository
{
    /// <summary>
    /// Small queries over any set, run by the set's own provider (the database for an EF set).
    /// </summary>
    public static class cRepoGeneric
    {
        /// <summary>The one row matching; null when none, an exception when more than one.</summary>
        public static T GetUnique<T>(IQueryable<T> oSet, Expression<Func<T, bool>> fWhere) where T : class
        {
            return oSet.Where(fWhere).SingleOrDefault();
        }

        public static bool GetAny<T>(IQueryable<T> oSet, Expression<Func<T, bool>> fWhere) where T : class
        {
            return oSet.Any(fWhere);
        }

        /// <summary>The selected value of the first row, or the type's default when there is none.</summary>
        public static TResult GetFirstOrDefault<T, TResult>(IQueryable<T> oSet, Expression<Func<T, TResult>> fSelect) where T : class
        {
            return oSet.Select(fSelect).FirstOrDefault();
        }
    }
}
