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
            // A grid bound to the list is told once, after the lines are gone, to show the list anew.
            bool bRaise = RaiseListChangedEvents;
            RaiseListChangedEvents = false;
            colRemove.ForEach(x => Remove(x));
            RaiseListChangedEvents = bRaise;
            if (colRemove.Count > 0 && bRaise)
                ResetBindings();
            return colRemove.Count;
        }
    }
}
