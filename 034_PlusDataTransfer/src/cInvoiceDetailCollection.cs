using System;
using System.Collections.Generic;
using System.Linq;

namespace PlusDataTransfer
{
    /// <summary>The lines of an invoice; a binding list, so that a grid bound to it shows the lines added later.</summary>
    [Serializable]
    public class cInvoiceDetailCollection : System.ComponentModel.BindingList<cInvoiceDetail>
    {
        public int RemoveAll(Predicate<cInvoiceDetail> match)
        {
            List<cInvoiceDetail> colRemove = this.Where(x => match(x)).ToList();
            colRemove.ForEach(x => Remove(x));
            return colRemove.Count;
        }
    }
}
