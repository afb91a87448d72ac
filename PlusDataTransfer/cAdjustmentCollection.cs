/*
 * Serializable BindingList of cAdjustment rows, so controls bound to it are notified of adds and
 * removals.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAdjustmentCollection : System.ComponentModel.BindingList<cAdjustment>
    {
    }
}
