using System.Collections.Generic;
using System.Linq;
using Microsoft.EntityFrameworkCore;

namespace PlusDomain
{
    /// <summary>
    /// Maps a model onto the database's naming: tables and columns in lower case, as database/*.sql creates
    /// them unquoted. A table without a [Table] name is named after its class.
    /// </summary>
    public static class cContextNaming
    {
        public static void LowerCaseNames(ModelBuilder oModelBuilder)
        {
            foreach (var oEntity in oModelBuilder.Model.GetEntityTypes())
            {
                string sTable = oEntity.ClrType.GetCustomAttributes(typeof(System.ComponentModel.DataAnnotations.Schema.TableAttribute), true).Any()
                    ? oEntity.GetTableName() : oEntity.ClrType.Name;
                oEntity.SetTableName(sTable.ToLowerInvariant());
                foreach (var oProperty in oEntity.GetProperties())
                    oProperty.SetColumnName(oProperty.GetColumnName().ToLowerInvariant());
            }
        }

        /// <summary>
        /// Keeps only the navigations named ("Type.Navigation"): from the context's sets, each navigation kept
        /// brings its target type into the model, every other one is ignored. The model then holds just the
        /// relationships the callers query, and the types they reach.
        /// </summary>
        public static void KeepNavigations(ModelBuilder oModelBuilder, DbContext oContext, ICollection<string> colKeep)
        {
            var colTypes = new List<System.Type>(oContext.GetType().GetProperties()
                .Where(p => p.PropertyType.IsGenericType && p.PropertyType.GetGenericTypeDefinition() == typeof(DbSet<>))
                .Select(p => p.PropertyType.GetGenericArguments()[0]).Distinct());
            for (int i = 0; i < colTypes.Count; i++)
            {
                var oEntity = oModelBuilder.Entity(colTypes[i]);
                foreach (var oProperty in colTypes[i].GetProperties())
                {
                    System.Type oTarget = TargetOf(oProperty.PropertyType);
                    if (oTarget == null) continue;
                    if (!colKeep.Contains(colTypes[i].Name + "." + oProperty.Name))
                        oEntity.Ignore(oProperty.Name);
                    else if (!colTypes.Contains(oTarget))
                        colTypes.Add(oTarget);
                }
            }
            // Types found by convention through the other side of a relationship leave the model too.
            foreach (var oType in oModelBuilder.Model.GetEntityTypes().Select(e => e.ClrType).Where(t => !colTypes.Contains(t)).ToList())
                oModelBuilder.Ignore(oType);
        }

        /// <summary>
        /// Gives a type without a key by convention its first ID column, or the column named like the type (the
        /// tables' first column is their key); views (vw_*, uvw_*) are read without a key.
        /// </summary>
        public static void DefaultKeys(ModelBuilder oModelBuilder)
        {
            foreach (var oEntity in oModelBuilder.Model.GetEntityTypes().Where(e => e.FindPrimaryKey() == null && e.BaseType == null).ToList())
            {
                if (oEntity.ClrType.Name.StartsWith("vw_") || oEntity.ClrType.Name.StartsWith("uvw_"))
                {
                    oModelBuilder.Entity(oEntity.ClrType).HasNoKey();
                    continue;
                }
                var colHierarchy = new List<System.Type>();
                for (var t = oEntity.ClrType; t != null && t != typeof(object); t = t.BaseType) colHierarchy.Insert(0, t);
                var oKey = colHierarchy.SelectMany(t => t.GetProperties(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.DeclaredOnly))
                    .FirstOrDefault(p => p.PropertyType.IsValueType && p.Name.EndsWith("ID", System.StringComparison.OrdinalIgnoreCase)
                        || p.Name == oEntity.ClrType.Name);
                if (oKey != null) oModelBuilder.Entity(oEntity.ClrType).HasKey(oKey.Name);
            }
        }

        /// <summary>The entity type a property refers to (itself or as a collection's element); null for a column.</summary>
        private static System.Type TargetOf(System.Type oType)
        {
            if (oType.IsValueType || oType == typeof(string) || oType == typeof(byte[])) return null;
            var oEnumerable = oType.GetInterfaces().Concat(new[] { oType })
                .FirstOrDefault(t => t.IsGenericType && t.GetGenericTypeDefinition() == typeof(IEnumerable<>));
            if (oEnumerable == null) return oType;
            return oEnumerable.GetGenericArguments()[0];
        }
    }
}
