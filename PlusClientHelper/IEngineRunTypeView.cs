/*
 * View contract for editing an FC250 run type and minimum tach, with a save event.
 */
using PlusDeviceHandler;
using System;

namespace PlusClientHelper
{
    public interface IEngineRunTypeView
    {
        FC250.eEngineRunType EngineRunType { get; set; }
        int MinTach { get; set; }
        void DataBind();
        void ShowView();

        event EventHandler OnSave;
    }
}
