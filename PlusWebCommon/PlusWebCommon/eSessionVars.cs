namespace PlusWebCommon
{
	using System;
	using System.Collections.Generic;
	using System.Web;

	/// <summary>
	/// Members after SESSION_Lang number themselves in order from 0, so inserting or reordering one
	/// renumbers all that follow.
	/// </summary>
	public enum eSessionVars // Server-side Session variables
	{
		SESSION_Lang = 0 // lang_lang type
		, SESSION_BaseURL // string (full'ish) like http://localhost:49221/plusWeb/
		, SESSION_SecFuncs // int[]
		, SESSION_SiteMenu // CM.cSiteMenu
		, SESSION_DisplayAlertLevel // int; PlusWebCommon.DisplayAlert
		, SESSION_DisplayAlertMsg // Encoded message // String
		, SESSION_Exception // Exception
		, SESSION_USER_ID // int
		, SESSION_USER_FULL_NAME // String
		, SESSION_USER_NAME // String
		, SESSION_USER_BRANDID // Int32
		, SESSION_USER_DEFAULTPAGE // String
		, SESSION_USER_TYPE // Int32
		, SESSION_USER_LOGIN_FROM // Int32
		, SESSION_USER_DEFAULT_LOC // Int32
		, SESSION_JurisdictionID
		, SESSION_JurisdictionInfo
		, SESSION_LocationID // String
		, SESSION_ClientHeaderID // Int32
		, SESSION_ClientHeaderJurs // List of Jurisdictions
		, SESSION_BUSOBJ // byte[]
		, SESSION_ValidationErrors // Dictionary<string,string>
		, SESSION_INSHELL // Bit
		, SESSION_COUNTRYID // String
	}
}
