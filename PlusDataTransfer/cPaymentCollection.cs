/*
 * BindingList of cPayment, raising ListChanged as payments are added or removed.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cPaymentCollection : System.ComponentModel.BindingList<cPayment>
    {
    }
}
