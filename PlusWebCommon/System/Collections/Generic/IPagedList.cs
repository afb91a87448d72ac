using System;
using System.Collections;
using System.Collections.Generic;

namespace System.Collections.Generic
{
	#region IPagedList interface
	/// <summary>
	/// Paged List Interface 
	/// </summary>
	public interface IPagedList : IEnumerable
	{
		/// <summary>
		/// Count of total items in List
		/// </summary>
		int TotalCount { get; set; }
		/// <summary>
		/// Current Page in List
		/// </summary>
		int CurrentPage { get; }
		/// <summary>
		/// next Page in List
		/// </summary>
		int NextPage { get; }
		/// <summary>
		/// last Page in List
		/// </summary>
		int LastPage { get; }
		/// <summary>
		/// Total pages
		/// </summary>
		int TotalPages { get; set; }
		/// <summary>
		/// Current Page Index
		/// </summary>
		int PageIndex { get; set; }
		/// <summary>
		/// Chosen Page Size.
		/// </summary>
		int PageSize { get; set; }
		/// <summary>
		/// Checks if there is a previous page.
		/// </summary>
		bool HasPreviousPage { get; }
		/// <summary>
		/// Checks if there is a page after the current page and returns true if there is. 
		/// </summary>
		bool HasNextPage { get; }
		/// <summary>
		/// will return if chosen page is the current page or not
		/// </summary>
		/// <param name="pageNumber">current page</param>
		/// <returns></returns>
		bool IsCurrentPage(int pageNumber);
	}
	#endregion
}
