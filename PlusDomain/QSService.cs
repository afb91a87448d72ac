/*
 * Adds a Service reference and a QSService_ServiceStep collection, which the constructor starts
 * empty, to the service fields.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class QSService: QSServiceDO
	{
		public QSService()
		{
			QSService_ServiceStep = new List<QSService_ServiceStep>();
		}

		public virtual ICollection<QSService_ServiceStep> QSService_ServiceStep { get; set; }
		public virtual Service Service { get; set; }
	}
}
