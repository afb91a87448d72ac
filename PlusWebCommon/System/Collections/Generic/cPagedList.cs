namespace System.Collections.Generic
{
	using System;
	using System.Linq;

	/// <summary>
	/// One page of a query: the page's items plus the paging figures. PageIndex counts from 0;
	/// CurrentPage, NextPage and LastPage count from 1.
	/// </summary>
	public class cPagedList<T> : List<T>, IPagedList
	{
		public cPagedList(IQueryable<T> source, int index, int pageSize)
		{
			TotalCount = source.Count();
			PageSize = pageSize;
			PageIndex = index;
			TotalPages = pageSize > 0 ? (int)Math.Ceiling(TotalCount / (double)pageSize) : 0;
			AddRange(source.Skip(index * pageSize).Take(pageSize).ToList());
		}

		public int TotalCount { get; set; }
		public int TotalPages { get; set; }
		public int PageIndex { get; set; }
		public int PageSize { get; set; }

		public int CurrentPage { get { return PageIndex + 1; } }
		public int NextPage { get { return HasNextPage ? CurrentPage + 1 : CurrentPage; } }
		public int LastPage { get { return TotalPages; } }
		public bool HasPreviousPage { get { return PageIndex > 0; } }
		public bool HasNextPage { get { return (PageIndex + 1) * PageSize < TotalCount; } }

		public bool IsCurrentPage(int pageNumber)
		{
			return pageNumber == CurrentPage;
		}
	}
}
