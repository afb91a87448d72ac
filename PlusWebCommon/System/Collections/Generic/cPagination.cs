namespace System.Collections.Generic
{
	using System;
	using System.Linq;
	using System.Linq.Expressions;

	public static class cPagination
	{
		/// <summary>
		/// Generates paged list
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="source"></param>
		/// <param name="index"></param>
		/// <param name="pageSize"></param>
		/// <returns></returns>
		public static cPagedList<T> ToPagedList<T>(this IQueryable<T> source, int index, int pageSize)
		{
			return new cPagedList<T>(source, index, pageSize);
		}

		/// <summary>
		/// Generates paged list using default page size (10)
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="source"></param>
		/// <param name="index"></param>
		/// <returns></returns>
		public static cPagedList<T> ToPagedList<T>(this IQueryable<T> source, int index)
		{
			return new cPagedList<T>(source, index, 10);
		}

		private static IOrderedQueryable<T> OrderingHelper<T>(IQueryable<T> source, string propertyName, bool bSortAscending, bool anotherLevel)
		{
			// The parameter name is empty because only the parameter object binds the lambda; the
			// name never reaches the query provider.
			ParameterExpression param = Expression.Parameter(typeof(T), string.Empty); // parameter x
			// PropertyOrField throws ArgumentException when T has no member with this name, so an
			// unchecked sort field fails here, not at query time.
			MemberExpression property = Expression.PropertyOrField(param, propertyName);			// x.Id or x.CompanyId
			LambdaExpression sort = Expression.Lambda(property, param);		//	x => x.CompanyId

			Type genericType = typeof(Queryable);
			// Builds one of OrderBy, OrderByDescending, ThenBy or ThenByDescending; these names
			// must match the Queryable methods exactly or Expression.Call throws.
			String OrderByMethod = (anotherLevel ? "ThenBy" : "OrderBy") + (bSortAscending ? "" : "Descending");

			// Type arguments are T and the member type, so a member of type int selects
			// Queryable.OrderBy<T, int>.
			MethodCallExpression call = Expression.Call(
				genericType,
				OrderByMethod,
				new Type[] { typeof(T), property.Type },
				source.Expression,
				Expression.Quote(sort)
			);
			// Goes through the source provider so the ordering stays part of the query, for
			// example translated to ORDER BY, instead of sorting in memory.
			IOrderedQueryable<T> ret = (IOrderedQueryable<T>)source.Provider.CreateQuery<T>(call); 
			return (ret);
		}

		/// <summary>
		/// Order a query dynamically
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="source"></param>
		/// <param name="propertyName"></param>
		/// <returns></returns>
		public static IOrderedQueryable<T> OrderByX<T>(this IQueryable<T> source, string propertyName, bool bSortAscending)
		{
			return OrderingHelper<T>(source, propertyName, bSortAscending, false);
		}

		public static IOrderedQueryable<T> OrderByX<T>(this IQueryable<T> source, string propertyName, string sSortOrder)
		{
			// Only the exact lowercase "asc" sorts ascending; "ASC", null or any other text sorts
			// descending.
			return OrderingHelper<T>(source, propertyName, sSortOrder == "asc", false);
		}

		/// <summary>
		/// Secondary order for a dynamic query
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="source"></param>
		/// <param name="propertyName"></param>
		/// <returns></returns>
		public static IOrderedQueryable<T> ThenByX<T>(this IOrderedQueryable<T> source, string propertyName, bool bSortAscending)
		{
			return OrderingHelper<T>(source, propertyName, bSortAscending, true);
		}

		public static IOrderedQueryable<T> ThenByX<T>(this IOrderedQueryable<T> source, string propertyName, string sSortOrder)
		{
			// Same rule as OrderByX: anything but exactly "asc" sorts descending.
			return OrderingHelper<T>(source, propertyName, sSortOrder == "asc", true);
		}

	}
}
