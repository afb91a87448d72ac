using System;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Xml.Serialization;
using PRA = PlusCommon.cGlobals;
using BRIDEVEL = PlusCommon.cGlobals;
using BRIDEVEL_BUSI = PlusBusi.cGlobals;
using PlusBusiCommon;
using PlusAdmin;
using SharedCsDLL;
using PlusBusi;


namespace BRASADEX
{
	/// <summary>
	/// cClient: same as the PlusBusi version, except for the following:
	///   + Sex is a required field.
	/// </summary>
	[XmlTypeAttribute(TypeName = "BRASADEX.cClient")]
	[Serializable()]
	public class cClient : PlusBusi.cClient
	{
		#region Constructors

		/// <summary>
		/// Parameterless constructor kept for XML serialization, which needs one to rebuild the
		/// object.
		/// </summary>
		public cClient() : base()
		{ }

		public cClient(cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo = null) : base ( oJurInfo, oConfigInfo )
		{ }

		#endregion

		#region Interface Methods


		public override void LoadRequiredClientFields()
		{
			base.LoadRequiredClientFields();
			// Runs after the base call so the base list is loaded first and this setting is
			// applied last; placed before it, the base load could reset Sex to optional.
			SetRequiredField("Sex", true);     // Sex is required for Contact Tracing & PSN lookup
		}

		#endregion
	}


	/// <summary>
	/// cClientEnroll: same as the PlusBusi version, except for the following:
	///   + Required field logic is more specific.
	/// </summary> 
	[XmlTypeAttribute(TypeName = "BRASADEX.cClientEnroll")]
	[Serializable()]
	public class cClientEnroll : PlusBusi.cClientEnroll
	{
		#region Constructors

		/// <summary>
		/// Parameterless constructor kept so XmlSerializer can create this type.
		/// </summary>
		public cClientEnroll() : base ()
		{ }

		public cClientEnroll(cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo = null) : base ( oJurInfo, oConfigInfo )
		{ }

		#endregion

		#region Interface Methods


		public override void LoadRequiredClientEnrollFields()
		{
			base.LoadRequiredClientEnrollFields();
			// Same order as in cClient: the base list loads first, then Sex is marked required, so
			// both records enforce the rule alike.
			SetRequiredField("Sex", true);     // Sex is required for Contact Tracing & PSN lookup
		}

		#endregion
	}
}
